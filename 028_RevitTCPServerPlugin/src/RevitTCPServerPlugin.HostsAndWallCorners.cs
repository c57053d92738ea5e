/*
 * Collects Revit model data through stateless static helpers on the plugin class. One group finds
 * the family instances inserted in walls, roofs and floors and turns them into id maps:
 * GetElementsPerHostDict runs GetHostedElements on every host object, and GetHostsPerElementDict
 * inverts that map. Another group works on wall corners. GetQuadAtWallCorner uses the docking
 * vectors to build a rectangular ring at a wall end. Candidate points from GetPointsFromFaces and
 * GetUniquePoints are then passed to GetPointOfWallEdge, which keeps the farthest point inside the
 * outer ring, then the inner ring, before falling back to a default. Formatting, joined-wall and
 * curtain-grid helpers complete the set.
 */
namespace RevitTCPServerPlugin
{
	#region Using directives

	using System;
	using System.Collections.Generic;
	using System.Linq;
	using System.Drawing;

	using Autodesk.Revit.Attributes;
	using Autodesk.Revit.DB;
	using Autodesk.Revit.DB.Structure;
	using Autodesk.Revit.UI;
	using Autodesk.Revit.UI.Events;
	#endregion

	#region Revit Macro generated code 1
	public partial class RevitTCPServerPlugin : IExternalApplication
	{
		/// <summary>
		/// Compares integer ids, so it only checks the instance's immediate host. An instance with
		/// no host returns false and therefore counts as not directly hosted.
		/// </summary>
		public static bool IsDirectLyHosted(FamilyInstance famInst, int hostId)
		{
			// Host is checked for null first, so the short-circuit stops Host.Id from being read
			// on an unhosted instance.
			return (famInst.Host != null) && (famInst.Host.Id.IntegerValue == hostId);
		}		

		/// <summary>
		/// The flags add to each other. The direct and indirect tests are mutually exclusive, so
		/// one instance is never added twice by them. addAtAll then adds every remaining insert
		/// that the list does not yet hold. Example: with addDirectlyHosted true, addIndirectHosted
		/// false and addAtAll true, every insert ends up in the list exactly once.
		/// </summary>
		public static List<FamilyInstance> GetHostedElements(HostObject hostObject, bool addDirectlyHosted, bool addIndirectHosted, bool addAtAll)
		{
			List<FamilyInstance> elements = new List<FamilyInstance>();
			Document doc = hostObject.Document;
			// Tolerance in model units for comparing the wall's orientation with an insert's
			// facing direction.
			double tolerance = 0.01;
			// Finds inserts of all kinds, including shared embedded ones. The branches below then
			// pick instances out of these ids.
			ICollection<ElementId> insertIds = hostObject.FindInserts(true, true, true, true);
			

			//Wall
			Wall wall = hostObject as Wall;
			// Inserts in walls count only when their facing is parallel to the wall orientation,
			// in either sense. Inserts turned sideways to the wall are skipped.
			if (wall != null)
			{
				// An exception here is only logged. The method goes on to the roof and floor
				// checks and returns whatever was collected before the failure.
				try
				{
					XYZ wallOrientation = wall.Orientation;
					XYZ wallNegatedOrientation = wall.Orientation.Negate();
					foreach (ElementId eId in insertIds)
					{
						FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
						if (fI != null)
						{
							XYZ famInstFacingOrient = fI.FacingOrientation;
							if (isAlmostEqualIn3D(wallOrientation, famInstFacingOrient, tolerance) || isAlmostEqualIn3D(wallNegatedOrientation, famInstFacingOrient, tolerance))
							{
								if (addDirectlyHosted && IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
								{
									elements.Add(fI);
								}
								if (addIndirectHosted && !IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
								{
									elements.Add(fI);
								}
                                if (addAtAll && !elements.Contains(fI))
                                {
									elements.Add(fI);
                                }
							}

						}
					}
				}
				catch (Exception ex)
				{
					Log("Error", ex);
				}
			}


			//Roof
			RoofBase roof = hostObject as RoofBase;
			// Roof and floor inserts are not filtered by orientation and are not wrapped in a try,
			// so an exception there reaches the caller.
			if (roof != null)
			{
				foreach (ElementId eId in insertIds)
				{
					FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
					if (fI != null)
					{
						if (addDirectlyHosted && IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
						{
							elements.Add(fI);
						}
						if (addIndirectHosted && !IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
						{
							elements.Add(fI);
						}
                        if (addAtAll && !elements.Contains(fI))
                        {
                            elements.Add(fI);
                        }
                    }
				}
			}

			//Floor
			Floor floor = hostObject as Floor;
			if (floor != null)
			{
				foreach (ElementId eId in insertIds)
				{
					FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
					if (fI != null)
					{
						if (addDirectlyHosted && IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
						{
							elements.Add(fI);
						}
						if (addIndirectHosted && !IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
						{
							elements.Add(fI);
						}
                        if (addAtAll && !elements.Contains(fI))
                        {
                            elements.Add(fI);
                        }
                    }
				}
			}


			return elements;
		}

		/// <summary>
		/// Unlike the other overload, these flags are alternatives. onlyDirectlyHosted wins if both
		/// are true, and both false returns every qualifying insert.
		/// </summary>
		public static List<FamilyInstance> GetHostedElements(HostObject hostObject, bool onlyDirectlyHosted, bool onlyIndirectHosted)
		{
			List<FamilyInstance> elements = new List<FamilyInstance>();
			Document doc = hostObject.Document;
			double tolerance = 0.01;
			ICollection<ElementId> insertIds = hostObject.FindInserts(true, true, true, true);
			

			//Wall
			Wall wall = hostObject as Wall;
			if (wall != null)
			{
				try
				{
					XYZ wallOrientation = wall.Orientation;
					XYZ wallNegatedOrientation = wall.Orientation.Negate();
					foreach (ElementId eId in insertIds)
					{
						FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
						if (fI != null)
						{
							XYZ famInstFacingOrient = fI.FacingOrientation;
							// Applies the same parallel-facing filter as the other overload, using
							// the wall orientation or its negation within 0.01.
							if (isAlmostEqualIn3D(wallOrientation, famInstFacingOrient, tolerance) || isAlmostEqualIn3D(wallNegatedOrientation, famInstFacingOrient, tolerance))
							{
								// The flag order matters: direct is tested before indirect, so
								// passing true for both behaves like direct only.
								if (onlyDirectlyHosted)
								{
									if (IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
									{
										elements.Add(fI);
									}
								}
								else if (onlyIndirectHosted)
								{
									if (!IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
									{
										elements.Add(fI);
									}
								}
								else
								{
									elements.Add(fI);
								}
							}

						}
					}
				}
				catch (Exception ex)
				{
					Log("Error", ex);
				}
			}





			//Roof
			RoofBase roof = hostObject as RoofBase;
			// Roofs and floors take every family-instance insert, with no facing test.
			if (roof != null)
			{
				foreach (ElementId eId in insertIds)
				{
					FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
					if (fI != null)
					{
						if (onlyDirectlyHosted)
						{
							if (IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
							{
								elements.Add(fI);
							}
						}
						else if (onlyIndirectHosted)
						{
							if (!IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
							{
								elements.Add(fI);
							}
						}
						else
						{
							elements.Add(fI);
						}
					}
				}
			}


			//Floor
			Floor floor = hostObject as Floor;
			if (floor != null)
			{
				foreach (ElementId eId in insertIds)
				{
					FamilyInstance fI = GetElement(doc, eId) as FamilyInstance;
					if (fI != null)
					{
						if (onlyDirectlyHosted)
						{
							if (IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
							{
								elements.Add(fI);
							}
						}
						else if (onlyIndirectHosted)
						{
							if (!IsDirectLyHosted(fI, hostObject.Id.IntegerValue))
							{
								elements.Add(fI);
							}
						}
						else
						{
							elements.Add(fI);
						}
					}
				}
			}


			return elements;
		}

		/// <summary>
		/// Maps each host object's integer id to the distinct integer ids of its hosted instances.
		/// Hosts with no matches get no key at all, so a missing key means nothing qualified.
		/// </summary>
		public static Dictionary<int, List<int>> GetElementsPerHostDict(UIApplication app, Document doc, bool addDirectlyHosted, bool addIndirectHosted, bool addAtAll)
		{
			Dictionary<int, List<int>> dict = new Dictionary<int, List<int>>();

			// Hosts come from GetElements with true. Every one of them is checked in turn.
			List<HostObject> hostObjects = GetElements<HostObject>(app, doc, true);
			foreach (HostObject ho in hostObjects)
			{
				var ret = GetHostedElements(ho, addDirectlyHosted, addIndirectHosted, addAtAll);
				if (ret.Count > 0)
				{
					int key = ho.Id.IntegerValue;
					if (!dict.ContainsKey(key)) { dict.Add(key, new List<int>()); }
					foreach (FamilyInstance fi in ret)
					{
						int val = fi.Id.IntegerValue;
                        // IndexOf guards against repeated instance ids, so each list holds
                        // distinct values.
                        if (dict[key].IndexOf(val) == -1)
                        {
							dict[key].Add(val);
                        }
					}
				}
			}
			return dict;
		}

		/// <summary>
		/// Inverts the host map into instance id to host ids. An instance found under two hosts
		/// gets both host ids, each listed once. Example: {10:[5,6], 11:[5]} becomes {5:[10,11],
		/// 6:[10]}.
		/// </summary>
		public static Dictionary<int, List<int>> GetHostsPerElementDict(UIApplication app, Document doc, bool addDirectlyHosted, bool addIndirectHosted, bool addAtAll)
		{
			Dictionary<int, List<int>> dict = new Dictionary<int, List<int>>();
			Dictionary<int, List<int>> elementsPerHostDict = GetElementsPerHostDict(app, doc, addDirectlyHosted, addIndirectHosted, addAtAll);
			foreach (var kv in elementsPerHostDict)
			{
				foreach(var id in kv.Value)
				{
					if (!dict.ContainsKey(id)) { dict.Add(id, new List<int>()); }
					if (dict[id].IndexOf(kv.Key) == -1)
					{ dict[id].Add(kv.Key); }
				}
			}
			return dict;
		}

		/// <summary>
		/// Same map as the other overload, but the selection follows the either/or flags of the
		/// three-argument GetHostedElements.
		/// </summary>
		public static Dictionary<int, List<int>> GetElementsPerHostDict(UIApplication app, Document doc, bool onlyDirectlyHosted, bool onlyIndirectHosted)
		{
			Dictionary<int, List<int>> dict = new Dictionary<int, List<int>>();

			List<HostObject> hostObjects = GetElements<HostObject>(app, doc, true);
			foreach (HostObject ho in hostObjects)
			{
				var ret = GetHostedElements(ho, onlyDirectlyHosted, onlyIndirectHosted);
				if (ret.Count > 0)
				{
					int key = ho.Id.IntegerValue;
					if (!dict.ContainsKey(key)) { dict.Add(key, new List<int>()); }
					foreach (FamilyInstance fi in ret)
					{
						int val = fi.Id.IntegerValue;
                        if (dict[key].IndexOf(val) == -1)
                        {
							dict[key].Add(val);
                        }
					}
				}
			}
			return dict;
		}


		/// <summary>
		/// Inverts the either/or host map in the same way, giving each instance id the distinct ids
		/// of its hosts.
		/// </summary>
		public static Dictionary<int, List<int>> GetHostsPerElementDict(UIApplication app, Document doc, bool onlyDirectlyHosted, bool onlyIndirectHosted)
		{
			Dictionary<int, List<int>> dict = new Dictionary<int, List<int>>();
			Dictionary<int, List<int>> elementsPerHostDict = GetElementsPerHostDict(app, doc,  onlyDirectlyHosted, onlyIndirectHosted);
			foreach (var kv in elementsPerHostDict)
			{
				foreach (var id in kv.Value)
				{
					if (!dict.ContainsKey(id)) { dict.Add(id, new List<int>()); }
					if (dict[id].IndexOf(kv.Key) == -1)
					{ dict[id].Add(kv.Key); }
				}
			}
			return dict;
		}

		/// <summary>
		/// Takes the midpoint on each axis separately. Example: Min (0,0,0) and Max (4,2,10) give
		/// (2,1,5).
		/// </summary>
		public static XYZ GetCenterOfBox(UIApplication app, BoundingBoxXYZ bBox)
		{
			XYZ center = app.Application.Create.NewXYZ(bBox.Min.X + ((bBox.Max.X-bBox.Min.X) / 2.0), bBox.Min.Y + ((bBox.Max.Y - bBox.Min.Y) / 2.0), bBox.Min.Z + ((bBox.Max.Z - bBox.Min.Z) / 2.0));
			return center;
		}

		/// <summary>
		/// Copies a compound layer's material function into LayerFunction. Any value not listed in
		/// the switch stays LayerFunction.None.
		/// </summary>
		public static LayerFunction GetLayerFunctionFromLayer(CompoundStructureLayer layer)
		{
			LayerFunction layerFunction = LayerFunction.None;
			switch (layer.Function)
			{
				case Autodesk.Revit.DB.MaterialFunctionAssignment.None:
					layerFunction = LayerFunction.None;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Finish1:
					layerFunction = LayerFunction.Finish1;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Finish2:
					layerFunction = LayerFunction.Finish1;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Insulation:
					layerFunction = LayerFunction.Insulation;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Membrane:
					layerFunction = LayerFunction.Membrane;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.StructuralDeck:
					layerFunction = LayerFunction.StructuralDeck;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Structure:
					layerFunction = LayerFunction.Structure;
					break;
				case Autodesk.Revit.DB.MaterialFunctionAssignment.Substrate:
					layerFunction = LayerFunction.Substrate;
					break;
			}
			return layerFunction;
		}

		/// <summary>
		/// Returns ids of joined walls that follow the same line or arc as this wall. Straight
		/// walls need straight joined walls that isParallel accepts. Arc walls need joined arcs
		/// whose centres match in plan within 0.01. The wall and each joined wall must have a
		/// LocationCurve, otherwise the cast yields null and reading Curve throws.
		/// </summary>
		public static List<int> GetCoWalls(UIApplication app, Wall wall)
		{
			List<int> retVals = new List<int>();
			Autodesk.Revit.DB.Curve wallCurve = (wall.Location as LocationCurve).Curve;
			Autodesk.Revit.DB.Document doc = wall.Document;
			bool isLine = wallCurve is Line;
			Arc wallArc = wallCurve as Arc;
			ICollection<ElementId> joinedElIds = JoinGeometryUtils.GetJoinedElements(doc, wall);
			foreach (ElementId eId in joinedElIds)
			{
				// GetJoinedElements is filtered against the wall's own id so that the wall never
				// lists itself.
				if (wall.Id.IntegerValue != eId.IntegerValue)
				{
					Wall joinedWall = doc.GetElement(eId) as Wall;
					if (joinedWall != null)
					{
						Autodesk.Revit.DB.Curve joinedWallCurve = (joinedWall.Location as LocationCurve).Curve;
						// A curve that is neither Line nor Arc leaves wallArc null, so no co-walls
						// are found for it.
						if (isLine)
						{
							if ((joinedWallCurve is Line) && isParallel(app, wallCurve, joinedWallCurve))
							{
								retVals.Add(eId.IntegerValue);
							}
						}
						else
						{
							Arc joinedArc = joinedWallCurve as Arc;
							if (joinedArc != null && wallArc != null)
							{
								if(isAlmostEqualIn2D(wallArc.Center, joinedArc.Center, 0.01))
								{
									retVals.Add(eId.IntegerValue);
								}
							}
						}
					}
				}
			}
			return retVals;
		}

		/// <summary>
		/// Turns GetCoWalls' id list into a string through GetList.
		/// </summary>
		public static string GetCoWallList(UIApplication app,Wall wall)
		{
			List<int> coWalls = GetCoWalls(app, wall);
			return GetList(ref coWalls);
		}


		/// <summary>
		/// Replaces whichever arc end is nearer to point with point and keeps the old midpoint as
		/// the third point for CreateArc. Example: if point lies 1 from the start and 7 from the
		/// end, the result runs from point to the old end. Ties replace the end.
		/// </summary>
		public static Autodesk.Revit.DB.Arc GetAdjustedArc(UIApplication app, Arc arc, XYZ point)
		{
			// The true flag makes 0, 0.5 and 1 normalized parameters, so these are the start,
			// middle and end of the arc.
			XYZ startPoint = arc.Evaluate(0, true);
			XYZ midPoint = arc.Evaluate(0.5, true);
			XYZ endPoint = arc.Evaluate(1.0, true);
			double distToStartPoint = startPoint.DistanceTo(point);
			double distToEndPoint = endPoint.DistanceTo(point);
			if(distToStartPoint < distToEndPoint)
			{
				return CreateArc(app, point, endPoint, midPoint);
			}
			return CreateArc(app, startPoint, point, midPoint);
		}

		/// <summary>
		/// Returns the unit tangent at the chosen end. At index 0 it is the start tangent. For any
		/// other index it is the end tangent negated, so at both ends it points from the endpoint
		/// into the curve.
		/// </summary>
		public static XYZ GetDockingXVector(UIApplication app, Autodesk.Revit.DB.Curve c, int index)
		{
			XYZ dockingVector = null;
			if (index == 0)
			{
				Transform t = c.ComputeDerivatives(0.0, true);
				dockingVector = app.Application.Create.NewXYZ(t.BasisX.Normalize());
			}
			else
			{
				Transform t = c.ComputeDerivatives(1.0, true);
				dockingVector = app.Application.Create.NewXYZ(t.BasisX.Negate().Normalize());
			}
			return dockingVector;
		}		
		/// <summary>
		/// For a line, the vector is perpendicular to the line and to the Z axis, and it is the
		/// same at both ends. For other curves it uses the normalized second derivative, BasisY, at
		/// the start, or its negation at the end.
		/// </summary>
		public static XYZ GetDockingYVector(UIApplication app, Autodesk.Revit.DB.Curve c, int index)
		{
			XYZ dockingVector = null;
			Line line = c as Line;
			if (line != null)
			{
				XYZ p1 = GetEndPoint(c, 0);
				XYZ p2 = GetEndPoint(c, 1);
				
				XYZ vecNormal = app.Application.Create.NewXYZ((c.get_EndPoint(1)- c.get_EndPoint(0)).Normalize());
				XYZ vecNormalNegated = app.Application.Create.NewXYZ(vecNormal.Negate());

				// The plane is spanned by the line direction and the Z axis, so its normal lies
				// level and across the line.
				Plane plane = app.Application.Create.NewPlane(vecNormal, XYZ.BasisZ, c.get_EndPoint(0));
				XYZ direction = app.Application.Create.NewXYZ(plane.Normal.Multiply(-1.0));

				XYZ pLineStart_1 = p1.Add(direction);
				XYZ pLineStart_2 = p1.Subtract(direction);

				XYZ pLineEnd_1 = p2.Add(direction);
				XYZ pLineEnd_2 = p2.Subtract(direction);

				if(index == 0)
				{
					dockingVector = app.Application.Create.NewXYZ(pLineStart_2.Subtract(p1).Normalize());
				}
                else
                {
					dockingVector = app.Application.Create.NewXYZ(pLineEnd_2.Subtract(p2).Normalize());
				}
			}
			else
			{
				// For a non-line curve such as an arc, ComputeDerivatives' BasisY is the second
				// derivative, which points toward the centre of curvature.
				if (index == 0)
				{
					Transform t = c.ComputeDerivatives(0.0, true);
					dockingVector = app.Application.Create.NewXYZ(t.BasisY.Normalize());
				}
				else
				{
					Transform t = c.ComputeDerivatives(1.0, true);
					dockingVector = app.Application.Create.NewXYZ(t.BasisY.Negate().Normalize());
				}
			}
			return dockingVector;
		}

		/// <summary>
		/// Builds four lines forming a closed rectangle at one end of a curve. The curve is first
		/// lifted so that its midpoint sits at elevation. X runs outward beyond the end, and Y runs
		/// across the curve, flipped when negateY is set. The base point is moved by offset along
		/// Y. Example: a line starting at (0,0) heading +X, index 0, distX 2, distY 1 and offset 0
		/// gives corners base, base+Y, (-2,0)+Y and (-2,0).
		/// </summary>
		public static List<Line> GetQuadAtWallCorner(UIApplication app, Autodesk.Revit.DB.Curve cRaw, int index, double distX, double distY, bool negateY, double elevation, double offset)
		{
			List<Line> lines = new List<Line>();

			double midPointZ = cRaw.Evaluate(0.5, true).Z;
			// Translates only in Z, by the gap between the requested elevation and the curve's
			// midpoint height.
			XYZ toZero = app.Application.Create.NewXYZ(0, 0, elevation-midPointZ);
			Transform tr = PXTransform.get_Translation(toZero);
			Autodesk.Revit.DB.Curve c = cRaw.get_Transformed(tr);
			
			XYZ pBase = GetEndPoint(c, index);

			// The docking X vector points into the curve, so negating it makes the rectangle
			// extend past the wall end instead of along the wall.
			XYZ dockingVectorX = GetDockingXVector(app, c, index).Negate();
			XYZ dockingVectorY = GetDockingYVector(app, c, index);

			Arc arc = c as Arc;
			bool isArc = (arc != null);

            if (negateY)
            {
				dockingVectorY = dockingVectorY.Negate();
            }
			// The offset is applied before the corners are derived, so the whole rectangle moves
			// sideways, not just one edge.
			pBase = app.Application.Create.NewXYZ(pBase.Add(dockingVectorY.Multiply(offset)));

			XYZ pX =  app.Application.Create.NewXYZ(pBase.Add(dockingVectorX.Multiply(distX)));
			XYZ pY =  app.Application.Create.NewXYZ(pBase.Add(dockingVectorY.Multiply(distY)));
			XYZ pXY = app.Application.Create.NewXYZ(pX.Add(dockingVectorY.Multiply(distY)));

			// The lines are added in order pBase→pY→pXY→pX→pBase, so each line starts where the
			// previous one ended and the loop closes.
			lines.Add(CreateLine(app, pBase, pY));
			lines.Add(CreateLine(app, pY, pXY));
			lines.Add(CreateLine(app, pXY, pX));
			lines.Add(CreateLine(app, pX, pBase));

			return lines;
		}

		/// <summary>
		/// Copies the lines into a CurveArray and defers the inside test to IsInsideEx, so the
		/// lines must form the closed loop that IsInsideEx expects.
		/// </summary>
		public static bool IsInside(UIApplication app, XYZ point, ref List<Line> curves)
		{
			CurveArray array = new CurveArray();
			foreach (Line el in curves)
			{
				array.Append(el);
			}
			return IsInsideEx(app, point, ref array);
		}

		/// <summary>
		/// Keeps the points that IsInside places within ring and returns the one farthest from
		/// basePoint. It returns null when none are inside. The remaining line, flag, bound and
		/// length arguments are not read here.
		/// </summary>
		public static XYZ GetOutermostPoint(UIApplication app, ref List<XYZ> points, ref List<Line> ring, Line yLine, Line xLine, bool switchSides, double offset, XYZ basePoint, XYZ min, XYZ max, double wallLength)
		{
			List<XYZ> pts = new List<XYZ>();
			foreach (XYZ p in points)
			{
				if (IsInside(app, p, ref ring))
				{
					pts.Add(p);
				}
			}
			if (pts.Count > 0)
			{
				// The comparer compares p2's distance with p1's, which sorts in descending order.
				// Example: distances 1, 5 and 3 put the point at 5 first.
				pts.Sort((XYZ p1, XYZ p2) => {
					double distPoint1 = p1.DistanceTo(basePoint);
					return p2.DistanceTo(basePoint).CompareTo(distPoint1);
				});
				return pts[0];
			}
			return null;
		}

		/// <summary>
		/// Tries the outer ring first, then the inner ring, and falls back to defaultEdgePoint only
		/// when neither ring contains any of the points.
		/// </summary>
		public static XYZ GetPointOfWallEdge(UIApplication app, ref List<XYZ> points, ref List<Line> ringOuter, ref List<Line> ringInner, Line commonYLine, Line commonXLine, XYZ defaultEdgePoint, bool switchSides, double offset, XYZ basePoint, double wallLength)
		{
			// min and max stay null and are passed through as they are.
			XYZ min = null;
			XYZ max = null;

			XYZ p = GetOutermostPoint(app, ref points, ref ringOuter, commonYLine, commonXLine, switchSides, offset, basePoint, min, max, wallLength);
			if (p != null) { return p; }
            XYZ p2 = GetOutermostPoint(app, ref points, ref ringInner, commonYLine, commonXLine, switchSides, offset, basePoint, min, max, wallLength);
			if (p2 != null) { return p2; }
			return defaultEdgePoint;
		}

		/// <summary>
		/// Each edge contributes both endpoints, so a vertex shared by several edges appears
		/// several times. GetUniquePoints can merge these.
		/// </summary>
		public static List<XYZ> GetPointsFromFaces(UIApplication app, List<Face> faces)
		{
			List<XYZ> points = new List<XYZ>();
			foreach (Face f in faces)
			{
				foreach(EdgeArray ea in f.EdgeLoops)
				{
					for (int i = 0; i < ea.Size; i++)
					{
						Autodesk.Revit.DB.Curve c = null;
						c = ea[i].AsCurve();
						points.Add(GetEndPoint(c, 0));
						points.Add(GetEndPoint(c, 1));
					}
				}
			}
			return points;
		}

		public static string Show(XYZ point)
		{
			return Show(point, 4);
		}


		/// <summary>
		/// Gives "(x / y / z)" with each coordinate formatted by the double overload, for example
		/// "(1.2346 / 0 / -2.0000)" for (1.23456, 0, -2) at 4 digits.
		/// </summary>
		public static string Show(XYZ point, int digits)
		{
			return "(" + Show(point.X, digits) + " / " + Show(point.Y, digits) + " / " + Show(point.Z, digits) + ")";
		}

		public static string Show(double d, int digits)
		{
			String str = "";
			// Values within 1E-8 of zero print as a bare "0", so tiny negative noise never shows
			// as "-0.0000".
			if (Math.Abs(d) < 1E-8)
			{
				d = 0;
				str = String.Format("{0:0}", d);
			}
			else
			{
				if(digits == 2)
				{
					str = String.Format("{0:0.00}", d);
				}
				if(digits == 4)
				{
					str = String.Format("{0:0.0000}", d);
				}
				if (digits == 6)
				{
					str = String.Format("{0:0.000000}", d);
				}
				// Commas are replaced with dots so that a culture using a decimal comma still
				// gives dot-separated numbers.
				str = str.Replace(",", ".");
			}
			return str;
		}

		/// <summary>
		/// Merges points whose two-decimal text is equal, keeping the first point seen for each
		/// key. Example: (1.001,2,0) and (1.004,2,0) both become "(1.00 / 2.00 / 0)", so only the
		/// first is kept. With use2DOnly, Z is replaced by elevation before comparing, so points
		/// stacked vertically merge.
		/// </summary>
		public static List<XYZ> GetUniquePoints(List<XYZ> inputPoints, bool use2DOnly, double elevation = 0.0)
		{
			List<XYZ> uniquePoints = new List<XYZ>();
			int digitCount = 2;
			Dictionary<string, XYZ> pts = new Dictionary<string, XYZ>();
			foreach (XYZ p in inputPoints)
			{
				if (use2DOnly)
				{
					XYZ flatP = new XYZ(p.X, p.Y, elevation);

					string pString = Show(flatP, digitCount);
					if (!pts.ContainsKey(pString))
					{
						pts.Add(pString, flatP);
					}
				}
				else
				{
					string pString = Show(p, digitCount);
					if (!pts.ContainsKey(pString))
					{
						pts.Add(pString, p);
					}
				}
			}
			foreach(var kv in pts)
			{
				uniquePoints.Add(kv.Value);
			}

			return uniquePoints;
		}

		public static void GetFaces(Mesh mesh, Autodesk.Revit.DB.Options options, ref List<Face> allFaces)
        {

        }

		/// <summary>
		/// Appends all faces of a solid to the caller's list. A null solid, or one with no faces or
		/// edges, adds nothing.
		/// </summary>
		public static void GetFaces(Solid solid, Autodesk.Revit.DB.Options options, ref List<Face> allFaces)
		{
			if (null != solid)
			{
				if (solid.Faces.Size != 0 && solid.Edges.Size != 0)
				{
					FaceArray faces = solid.Faces;
					foreach (Face f in faces)
					{
						allFaces.Add(f);
					}
				}
			}
		}

		/// <summary>
		/// Resolves each sub-component id to its element and skips ids for which GetElement returns
		/// null. An instance with no sub-components gives an empty list.
		/// </summary>
		public static List<Autodesk.Revit.DB.Element> GetSubComponents(FamilyInstance famInst)
		{
			List<Autodesk.Revit.DB.Element> subComponents = new List<Autodesk.Revit.DB.Element>();
			Document doc = famInst.Document;
			ICollection<ElementId> subIds = famInst.GetSubComponentIds();
			if (subIds != null)
			{
				foreach (ElementId eId in subIds)
				{
					Autodesk.Revit.DB.Element subComp = GetElement(doc, eId);
					if (subComp != null)
					{
						subComponents.Add(subComp);
					}
				}
			}
			return subComponents;
		}

		/// <summary>
		/// Builds a curve loop from the wall with 0.0 as the third argument and measures it with
		/// GetAreaFromLoop.
		/// </summary>
		public static double GetWallGroundArea(UIApplication app, Wall wall)
		{
			double calcArea = 0.0;

			calcArea = GetAreaFromLoop(app, GetCurveLoopFromWall(app, wall, 0.0));
			return calcArea;
		}

		/// <summary>
		/// Checks every curve of every cell loop and keeps the one whose midpoint is lowest. With
		/// strict less-than, the first curve found wins a tie. The result is null when the grid has
		/// no cells or no midpoint lies below the 1000000 start value.
		/// </summary>
		public static Autodesk.Revit.DB.Curve GetBottomMostCurtainGridBaseLine(CurtainGrid grid)
		{
			ICollection<CurtainCell> cells = grid.GetCurtainCells();
			Autodesk.Revit.DB.Curve bottomBaseCurve = null;
            double lowestZ = 1000000.0;
			foreach (CurtainCell c in cells)
			{
				foreach(CurveArray ca in c.CurveLoops)
                {
					foreach (Autodesk.Revit.DB.Curve curve in ca)
					{
						XYZ middlePoint = curve.Evaluate(0.5, true);
						if(middlePoint.Z < lowestZ)
                        {
							lowestZ = middlePoint.Z;
							bottomBaseCurve = curve;
                        }
                    }
                }
			}
			return bottomBaseCurve;
		}
    }

	#endregion
}
