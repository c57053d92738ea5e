/*
 * Provides static geometry helpers for the Revit plugin: finding the solid elements that bound a
 * room, turning the compound-structure layers of walls, floors, roofs, ceilings and building pads
 * into cumulative offset ranges, collecting planar faces and their edge loops, flattening face
 * curves into the XY plane, and measuring triangle extents. All methods are static and keep no
 * state between calls, so they can be called in any order. Face work runs GetRegions into
 * GetFacesFromElement, and curve flattening runs GetCurvesFromPlanarFace into
 * GetTransformedCurves, which combines GetTransformToZ with a spin about Z. The helpers also lean
 * on other members of the class such as GetEndPoint, CreateLine, GetCenter, GetRotation,
 * GetTransformed and Log.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI.Selection;
using Document = Autodesk.Revit.DB.Document;
using View = Autodesk.Revit.DB.View;
using Autodesk.Revit.ApplicationServices;
using System.Windows.Forms;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.Creation;
using System.Net.Sockets;

namespace RevitTCPServerPlugin
{
	public partial class RevitTCPServerPlugin : IExternalApplication
	{
		/// <summary>
		/// Reads the room's boundary at the finish faces, with free boundary faces stored. Each
		/// segment is resolved to its element through GetBoundElement and kept only when
		/// IsSolidBoundary accepts it. An element bounding several segments is added once. The
		/// result is an empty list when the room reports no boundary.
		/// </summary>
		public static List<Element> GetTouchingElementsFromRoom(Autodesk.Revit.UI.UIApplication app, Room room)
		{
			List<Element> ceilingsTouching = new List<Element>();
			SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
			options.SpatialElementBoundaryLocation =
			SpatialElementBoundaryLocation.Finish;
			options.StoreFreeBoundaryFaces = true;
			// The result is checked for null below before it is walked.
			IList<IList<BoundarySegment>> boundarySegmentsList = room.GetBoundarySegments(options);
			if (boundarySegmentsList != null)
			{
				foreach (IList<BoundarySegment> bsl in boundarySegmentsList)
				{
					foreach (BoundarySegment bs in bsl)
					{
						Element boundElement = GetBoundElement(room.Document, bs);
						if (boundElement != null)
						{
							if (IsSolidBoundary(boundElement))
							{
								// Elements are compared by Id, since the same element may be
								// fetched as two different wrapper objects.
								if (!ceilingsTouching.Any(e => e.Id.Equals(boundElement.Id)))
								{
									ceilingsTouching.Add(boundElement);
								}
							}
						}
					}
				}
			}
			return ceilingsTouching;
		}

		/// <summary>
		/// Returns a new point equal to pointToMove plus vector; neither input is changed.
		/// </summary>
		public static XYZ GetMovedPoint(Autodesk.Revit.UI.UIApplication app, XYZ pointToMove, XYZ vector)
		{
			XYZ voidpwr = app.Application.Create.NewXYZ(pointToMove.Add(vector));
			return voidpwr;
		}

		/// <summary>
		/// Scales the unit of movement first: direction (1,0,0) with amount 2 applied to point
		/// (1,1,0) gives (3,1,0).
		/// </summary>
		public static XYZ GetMovedPoint(Autodesk.Revit.UI.UIApplication app, XYZ pointToMove, XYZ direction, double amount)
		{
			XYZ PointToMove = app.Application.Create.NewXYZ(direction.Multiply(amount));
			XYZ voidpwr = GetMovedPoint(app, pointToMove, PointToMove);
			return voidpwr;
		}

		/// <summary>
		/// Resolves the pad's type through its type id and builds the layer list from that type.
		/// </summary>
		public static List<WallLayer> GetBuildingPadLayersFromBuildingPad(Autodesk.Revit.UI.UIApplication app, BuildingPad buildingPad)
		{
			ElementId floorTypeId = buildingPad.GetTypeId();
			BuildingPadType buildingPadType = buildingPad.Document.GetElement(floorTypeId) as BuildingPadType;
			return GetBuildingPadLayersFromBuildingPad(app, buildingPadType);
		}

		/// <summary>
		/// Produces one WallLayer per compound layer, in the order GetLayers returns them. Each
		/// layer gets a UV range (start, end) measured from the first layer's face. Layer widths
		/// 0.1 and 0.3 give (0, 0.1) and (0.1, 0.4). A type without a compound structure or layers
		/// yields an empty list.
		/// </summary>
		public static List<WallLayer> GetBuildingPadLayersFromBuildingPad(Autodesk.Revit.UI.UIApplication app, BuildingPadType buildingPadType)
		{
			List<WallLayer> voidpwr = new List<WallLayer>();
			double prevWidth = 0;
			CompoundStructure
					   compoundStructure
					   = buildingPadType
				.GetCompoundStructure();
			// An inherited method from HostObjAttributes
			if (null
				!= compoundStructure)
			{
				IList<Autodesk.Revit.DB.CompoundStructureLayer> layers
					= compoundStructure.GetLayers();
				if (null != layers)
				{
					// A wall type may well have no
					// layers defined at all
					// Loop from inside (exterior of
					// structure) to outside
					// (interior of structure)
					foreach (Autodesk.Revit.DB.CompoundStructureLayer cmpStrLyr in layers)
					{
						UV uV = app.Application.Create.NewUV(prevWidth, prevWidth + cmpStrLyr.Width);
						voidpwr.Add(new WallLayer(uV, cmpStrLyr));
						// Running total, so the next layer starts where this one ends.
						prevWidth = prevWidth + cmpStrLyr.Width;
					}
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// Looks up the ceiling's type by id and delegates to the type overload.
		/// </summary>
		public static List<WallLayer> GetCeilingLayersFromCeiling(Autodesk.Revit.UI.UIApplication app, Ceiling ceiling)
		{
			ElementId floorTypeId = ceiling.GetTypeId();
			CeilingType ceilingType = ceiling.Document.GetElement(floorTypeId) as CeilingType;
			return GetCeilingLayersFromCeiling(app, ceilingType);
		}

		/// <summary>
		/// Same cumulative layer ranges as the building pad version, read from the ceiling type's
		/// compound structure. The result is empty when there is no structure.
		/// </summary>
		public static List<WallLayer> GetCeilingLayersFromCeiling(Autodesk.Revit.UI.UIApplication app, CeilingType floorType)
		{
			List<WallLayer> voidpwr = new List<WallLayer>();
			double prevWidth = 0;
			CompoundStructure
					   compoundStructure
					   = floorType
				.GetCompoundStructure();
			// An inherited method from HostObjAttributes
			if (null
				!= compoundStructure)
			{
				IList<Autodesk.Revit.DB.CompoundStructureLayer> layers
					= compoundStructure.GetLayers();
				if (null != layers)
				{
					// A wall type may well have no
					// layers defined at all
					// Loop from inside (exterior of
					// structure) to outside
					// (interior of structure)
					foreach (Autodesk.Revit.DB.CompoundStructureLayer cmpStrLyr in layers)
					{
						UV uV = app.Application.Create.NewUV(prevWidth, prevWidth + cmpStrLyr.Width);
						voidpwr.Add(new WallLayer(uV, cmpStrLyr));
						// Carries the end offset forward as the next layer's start.
						prevWidth = prevWidth + cmpStrLyr.Width;
					}
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// Uses the roof's RoofType directly rather than a lookup by type id.
		/// </summary>
		public static List<WallLayer> GetRoofLayersFromRoof(Autodesk.Revit.UI.UIApplication app, RoofBase roof)
		{
			return GetRoofLayersFromRoof(app, roof.RoofType);
		}

		/// <summary>
		/// Layer ranges for a roof type, built by the same running-width loop. The result is empty
		/// if the type has no compound structure.
		/// </summary>
		public static List<WallLayer> GetRoofLayersFromRoof(Autodesk.Revit.UI.UIApplication app, RoofType roofType)
		{
			List<WallLayer> voidpwr = new List<WallLayer>();
			double prevWidth = 0;
			CompoundStructure
					   compoundStructure
					   = roofType
				.GetCompoundStructure();
			// An inherited method from HostObjAttributes
			if (null
				!= compoundStructure)
			{
				IList<Autodesk.Revit.DB.CompoundStructureLayer> layers
					= compoundStructure.GetLayers();
				if (null != layers)
				{
					// A wall type may well have no
					// layers defined at all
					// Loop from inside (exterior of
					// structure) to outside
					// (interior of structure)
					foreach (Autodesk.Revit.DB.CompoundStructureLayer cmpStrLyr in layers)
					{
						UV uV = app.Application.Create.NewUV(prevWidth, prevWidth + cmpStrLyr.Width);
						voidpwr.Add(new WallLayer(uV, cmpStrLyr));
						// Accumulated thickness so far, which becomes the next layer's lower
						// bound.
						prevWidth = prevWidth + cmpStrLyr.Width;
					}
				}
			}

			return voidpwr;
		}

		/// <summary>
		/// Delegates with the floor's FloorType.
		/// </summary>
		public static List<WallLayer> GetFloorLayersFromFloor(Autodesk.Revit.UI.UIApplication app, Floor floor)
		{
			return GetFloorLayersFromFloor(app, floor.FloorType);
		}

		/// <summary>
		/// Builds cumulative (start, end) layer ranges from the floor type. For example, layers
		/// 0.05 and 0.2 wide give (0, 0.05) and (0.05, 0.25).
		/// </summary>
		public static List<WallLayer> GetFloorLayersFromFloor(Autodesk.Revit.UI.UIApplication app, FloorType floorType)
		{
			List<WallLayer> voidpwr = new List<WallLayer>();
			double prevWidth = 0;
			CompoundStructure
					   compoundStructure
					   = floorType
				.GetCompoundStructure();
			// An inherited method from HostObjAttributes
			if (null
				!= compoundStructure)
			{
				IList<Autodesk.Revit.DB.CompoundStructureLayer> layers
					= compoundStructure.GetLayers();
				if (null != layers)
				{
					// A wall type may well have no
					// layers defined at all
					// Loop from inside (exterior of
					// structure) to outside
					// (interior of structure)
					foreach (Autodesk.Revit.DB.CompoundStructureLayer cmpStrLyr in layers)
					{
						UV uV = app.Application.Create.NewUV(prevWidth, prevWidth + cmpStrLyr.Width);
						voidpwr.Add(new WallLayer(uV, cmpStrLyr));
						prevWidth = prevWidth + cmpStrLyr.Width;
					}
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// Delegates with the wall's WallType.
		/// </summary>
		public static List<WallLayer> GetWallLayersFromWall(Autodesk.Revit.UI.UIApplication app, Wall wall)
		{
			return GetWallLayersFromWall(app, wall.WallType);
		}

		/// <summary>
		/// Wall type version of the layer-range builder. The last range's end equals the summed
		/// width of all layers.
		/// </summary>
		public static List<WallLayer> GetWallLayersFromWall(Autodesk.Revit.UI.UIApplication app, WallType wallType)
		{
			List<WallLayer> voidpwr = new List<WallLayer>();
			double prevWidth = 0;
			CompoundStructure
					   compoundStructure
					   = wallType
				.GetCompoundStructure();
			// An inherited method from HostObjAttributes
			if (null
				!= compoundStructure)
			{
				IList<Autodesk.Revit.DB.CompoundStructureLayer> layers
					= compoundStructure.GetLayers();
				if (null != layers)
				{
					// A wall type may well have no
					// layers defined at all
					// Loop from inside (exterior of
					// structure) to outside
					// (interior of structure)
					foreach (Autodesk.Revit.DB.CompoundStructureLayer cmpStrLyr in layers)
					{
						UV uV = app.Application.Create.NewUV(prevWidth, prevWidth + cmpStrLyr.Width);
						voidpwr.Add(new WallLayer(uV, cmpStrLyr));
						prevWidth = prevWidth + cmpStrLyr.Width;
					}
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// When the wall has been divided into parts, faces are taken from each part; otherwise
		/// they are taken from the wall itself. A face split into regions contributes its planar
		/// regions in its place. Non-planar regions are dropped. This method defaults
		/// useOnlyDirection to false, while GetFacesFromElement defaults it to true, so callers get
		/// all planar faces unless they ask for filtering.
		/// </summary>
		public static List<PlanarFace> GetRegions(Autodesk.Revit.UI.UIApplication app, Wall wall, XYZ direction, bool useOnlyDirection = false, bool onlyOuterFaces = false)
		{
			Document doc = wall.Document;
			List<PlanarFace> regions = new List<PlanarFace>();
			if (Autodesk.Revit.DB.PartUtils.HasAssociatedParts(doc, wall.Id))
			{
				// The part query includes parts derived from parts and excludes parts that were
				// divided again, so subdivided parts are gathered as
				// well.
				var ids = Autodesk.Revit.DB.PartUtils.GetAssociatedParts(doc, wall.Id, false, true);
				foreach (ElementId id in ids)
				{
					// Each part is fetched as its own element so its own geometry is read.
					Element element = GetElement(doc, id);
					var faces = GetFacesFromElement(app, element, direction, useOnlyDirection);
					foreach (Face f in faces)
					{
						// A face with regions is replaced by its sub-faces, so regions painted or
						// split on the face are returned separately.
						if (f.HasRegions)
						{
							var faceRegions = f.GetRegions();
							foreach (Face faceRegion in faceRegions)
							{
								if (faceRegion is PlanarFace)
								{
									regions.Add(faceRegion as PlanarFace);
								}
							}
						}
						else
						{
							if (f is PlanarFace)
							{
								regions.Add(f as PlanarFace);
							}
						}
					}

				}
			}
			else
			{
				// Wall without parts: its own solid geometry is used.
				var faces = GetFacesFromElement(app, wall, direction, useOnlyDirection);
				foreach (Face f in faces)
				{
					if (f.HasRegions)
					{
						var faceRegions = f.GetRegions();
						foreach (Face faceRegion in faceRegions)
						{
							if (faceRegion is PlanarFace)
							{
								regions.Add(faceRegion as PlanarFace);
							}
						}
					}
					else
					{
						if (f is PlanarFace)
						{
							regions.Add(f as PlanarFace);
						}
					}
				}
			}
			return regions;
		}

		/// <summary>
		/// Reads the element's geometry with default options and looks only at Solid objects at the
		/// top level of the GeometryElement. Solids with no faces or no edges are skipped. Every
		/// planar face is returned, or with useOnlyDirection only those whose normal matches
		/// direction.
		/// </summary>
		public static List<PlanarFace> GetFacesFromElement(Autodesk.Revit.UI.UIApplication app, Element elem, XYZ direction, bool useOnlyDirection = true)
		{
			List<PlanarFace> voidpwr = new List<PlanarFace>();
			Autodesk.Revit.DB.Options opt = app.Application.Create.NewGeometryOptions();
			GeometryElement geomElement = elem.get_Geometry(opt);

			if (null != geomElement)
			{
				var enumAcces = geomElement.GetEnumerator();
				if (null != enumAcces)
				{
					while (enumAcces.MoveNext())
					{
						object geomObj = enumAcces.Current;

						// Solid is a general form, but extrusions are simple solids.      
						Autodesk.Revit.DB.Solid solid = geomObj as Autodesk.Revit.DB.Solid;
						if (null != solid)
						{
							if (solid.Faces.Size > 0 && solid.Edges.Size > 0)
							{
								// Compare each face of an extrusion.
								foreach (Autodesk.Revit.DB.Face face in solid.Faces)
								{
									if (face is PlanarFace)
									{
										PlanarFace pFace = face as PlanarFace;
										if (useOnlyDirection)
										{
											// A planar face has one normal everywhere, so the
											// sample point (0.5, 0.5) is only a convenient
											// parameter. The comparison is between vectors, so the
											// length of direction matters as well as where it
											// points.
											if (pFace.ComputeNormal(new UV(.5, .5)).IsAlmostEqualTo(direction))
											{
												voidpwr.Add(pFace);
											}
										}
										else
										{
											voidpwr.Add(pFace);
										}
									}
								}
							}
						}
					}
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// With no document given, the active UI document's active graphical view is returned.
		/// Otherwise the given document's ActiveView is returned.
		/// </summary>
		public static View GetActiveView(Autodesk.Revit.UI.UIApplication app, Document doc = null)
		{
			if (doc == null)
			{
				doc = app.ActiveUIDocument.Document;
				return app.ActiveUIDocument.ActiveGraphicalView;
			}
			else
			{
				return doc.ActiveView;
			}
		}

		/// <summary>
		/// In 3D mode a plane is defined by the line and the fixed point (-1000, -1000, 0) as a
		/// closed triangle profile. A sketch plane is created on it, and the line is added as a
		/// model curve. In 2D mode a detail curve is drawn in the active view, falling back to the
		/// 3D path when that view is a View3D. Both paths change the model, so the caller must have
		/// a transaction open.
		/// </summary>
		public static void DrawLine(Autodesk.Revit.UI.UIApplication app, Document doc, Autodesk.Revit.DB.Line line, bool is3D = true)
		{
			if (is3D)
			{
				CurveArray profile = new CurveArray();
				XYZ farAway = app.Application.Create.NewXYZ(-1000f, -1000f, 0f);
				profile.Append(line);
				profile.Append(CreateLine(app, GetEndPoint(line, 1), farAway));
				profile.Append(CreateLine(app, farAway, GetEndPoint(line, 0)));
				Plane plane = app.Application.Create.NewPlane(profile);
				SketchPlane sketch = CreateSketchPlane(doc, plane);
				ModelCurve myCurve = doc.Create.NewModelCurve(line, sketch);
			}
			else
			{
				View view = null;
				view = app.ActiveUIDocument.ActiveGraphicalView;
				if (view is View3D)
				{
					DrawLine(app, doc, line, true);
				}
				else
				{
					// The detail curve is created in the active UI document, not in the doc
					// argument.
					DetailCurve myCurve = app.ActiveUIDocument.Document.Create.NewDetailCurve(view, line);
				}
			}
		}

		/// <summary>
		/// Pools the unsorted edge curves of all faces into one array and lets GetCenter compute a
		/// single centre for them.
		/// </summary>
		public static XYZ GetCenterOfFaces(Autodesk.Revit.UI.UIApplication app, List<PlanarFace> faces)
		{
			CurveArray profile = new CurveArray();
			foreach (PlanarFace face in faces)
			{
				CurveArray ca = GetCurvesFromFace(app, face, false);
				foreach (Curve c in ca)
				{
					profile.Append(c);
				}
			}
			return GetCenter(app, profile);
		}

		/// <summary>
		/// Evaluates the face at the middle of its UV bounding box. For U from 0 to 4 and V from 2
		/// to 6, the point is at (2, 4). That point lies on the face's surface but may fall outside
		/// the trimmed face when the face is L-shaped or has holes. On any error it logs and falls
		/// back to GetCenter of the face's edge curves. It returns null if that also fails.
		/// </summary>
		public static XYZ GetCenterOfFace(Autodesk.Revit.UI.UIApplication app, Face face)
		{
			try
			{
				BoundingBoxUV boundingBoxUV = face.GetBoundingBox();
				UV center = app.Application.Create.NewUV(boundingBoxUV.Min.U + (boundingBoxUV.Max.U - boundingBoxUV.Min.U) / 2,
					boundingBoxUV.Min.V + (boundingBoxUV.Max.V - boundingBoxUV.Min.V) / 2);
				return face.Evaluate(center);
			}
			catch (Exception ex)
			{
				Log("Error", ex);
				try
				{
					CurveArray cArray = GetCurvesFromFace(app, face, false);
					return GetCenter(app, cArray);
				}
				catch (Exception exce)
				{
					Log("Error", exce);
					return null;
				}
			}
			
		}

		/// <summary>
		/// Returns true only for an Arc or Ellipse whose endpoints cannot be read, and it treats
		/// that exception as the sign of a closed curve. A bound arc or ellipse returns false even
		/// when its endpoints coincide. So does any other curve type.
		/// </summary>
		public static bool isClosedCircleOrEllipse(Autodesk.Revit.UI.UIApplication app, Curve c)
		{
			XYZ start = app.Application.Create.NewXYZ(0, 0, 0);
			XYZ end = app.Application.Create.NewXYZ(0, 0, 1);
			if ((!(c is Ellipse)) && (!(c is Arc)))
			{
				return false;
			}

			if (c is Ellipse)
			{
				Ellipse ellipse = c as Ellipse;
				if (ellipse != null)
				{
					try
					{
						start = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 0));
						end = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 1));
					}
					catch
					{
						return true;
					}
				}
			}

			if (c is Arc)
			{
				Arc arc = c as Arc;
				if (arc != null)
				{
					try
					{
						start = app.Application.Create.NewXYZ(GetEndPoint(arc, 0));
						end = app.Application.Create.NewXYZ(GetEndPoint(arc, 1));
					}
					catch
					{
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Closed arcs and ellipses become single-curve loops. The other curves are chained into
		/// groups using a 0.02 tolerance. Groups left with one curve are dropped, so isolated open
		/// curves are lost. A curve that matches several groups joins the first of them, and the
		/// other groups it matches are merged into that one.
		/// </summary>
		public static CurveArrArray GetMiniWindows(Autodesk.Revit.UI.UIApplication app, ref List<Curve> unGroupedCurves)
		{
			List<CurveGroup> curveGroups = new List<CurveGroup>();
			CurveArrArray voidpwr = new CurveArrArray();
			foreach (Curve c in unGroupedCurves)
			{
				if (isClosedCircleOrEllipse(app, c))
				{
					CurveArray closedC2 = new CurveArray();
					closedC2.Append(c);
					voidpwr.Append(closedC2);
				}
				else
				{
					// JoinCurveToGroups reports whether the curve was attached to an existing
					// group. When it was not, the curve starts a new group with a joining
					// tolerance of 0.02.
					bool createNew = JoinCurveToGroups(curveGroups, c, cg => cg.HasAppendingCurve(c));
					if (createNew == false)
					{
						curveGroups.Add(new CurveGroup(app, c, 0.02));
					}
				}
			}
			foreach (CurveGroup cg in curveGroups)
			{
				if (cg.curves.Count > 1)
				{
					CurveArray curve = new CurveArray();
					foreach (Curve c in cg.curves)
					{
						curve.Append(c);
					}
					voidpwr.Append(curve);
				}
			}
			return voidpwr;
		}

		/// <summary>
		/// Builds one CurveArray per edge loop of the face. With sort, each edge is taken as a
		/// curve oriented along the face's loop direction. Without it, each edge keeps its own
		/// parametric direction, so consecutive curves may not run end to start.
		/// </summary>
		public static CurveArrArray GetCurveLoopsFromFace(Autodesk.Revit.UI.UIApplication app, Face face, bool sort = false)
		{
			CurveArrArray voidpwr = new CurveArrArray();
			foreach (EdgeArray edgeArray in face.EdgeLoops)
			{
				CurveArray curveArray = new CurveArray();
				for (int j = 0; j < edgeArray.Size; j++)
				{
					if (sort)
					{
						curveArray.Append(edgeArray[j].AsCurveFollowingFace(face));
					}
					else
					{
						curveArray.Append(edgeArray[j].AsCurve());
					}
				}

				voidpwr.Append(curveArray);
			}
			return voidpwr;
		}

		/// <summary>
		/// Builds a rotation about the origin meant to carry v onto +Z. For v = (1,0,0) the angle
		/// is π/2 and the axis is v×Z = (0,-1,0). When v already points along Z (angle under 1e-9),
		/// the identity is returned. When v points down -Z the cross product would be zero, so the
		/// X axis is used with angle π.
		/// </summary>
		public static Transform GetTransformToZ(XYZ v)
		{
			Transform t;
			double angle = Autodesk.Revit.DB.XYZ.BasisZ.AngleTo(v);
			if (IsZero(angle))
			{
				t = Transform.Identity;
			}
			else
			{
				XYZ axis = IsEqual(angle, Math.PI)
				  ? Autodesk.Revit.DB.XYZ.BasisX
				  : v.CrossProduct(Autodesk.Revit.DB.XYZ.BasisZ);
				t = GetRotation(XYZ.Zero, axis, angle);
			}
			return t;
		}

		/// <summary>
		/// Absolute tolerance of 1e-9, with no scaling by the magnitude of the value.
		/// </summary>
		private static Boolean IsZero(double a)
		{
			double epsilon = 1e-9;
			return epsilon > Math.Abs(a);
		}

		/// <summary>
		/// Two values are equal when their difference passes IsZero.
		/// </summary>
		private static bool IsEqual(double a, double b)
		{
			return IsZero(b - a);
		}

		/// <summary>
		/// Collects the face's edge loops like GetCurveLoopsFromFace, then by default passes each
		/// loop through GetTransformedCurves to lay it flat. A null face yields an empty array in
		/// both modes.
		/// </summary>
		public static CurveArrArray GetCurvesFromPlanarFace(Autodesk.Revit.UI.UIApplication app, PlanarFace face, bool sort = false, bool transformToXY = true)
		{
			CurveArrArray voidpwr = new CurveArrArray();
			if (face != null)
			{
				foreach (EdgeArray edgeArray in face.EdgeLoops)
				{
					CurveArray curveArray = new CurveArray();
					for (int j = 0; j < edgeArray.Size; j++)
					{
						if (sort)
						{
							curveArray.Append(edgeArray[j].AsCurveFollowingFace(face));
						}
						else
						{
							curveArray.Append(edgeArray[j].AsCurve());
						}
					}

					voidpwr.Append(curveArray);
				}
			}

			if (transformToXY)
			{
				CurveArrArray voidpwr2 = new CurveArrArray();
				foreach (CurveArray ca in voidpwr)
				{
					voidpwr2.Append(GetTransformedCurves(app, ca, face));
				}
				return voidpwr2;
			}
			else
			{
				return voidpwr;
			}

		}

		/// <summary>
		/// Extends both ends by extensionLength along the chord from start to end and always
		/// returns a straight line. An arc therefore becomes its extended chord. The line
		/// (0,0,0)–(10,0,0) with length 2 becomes (-2,0,0)–(12,0,0).
		/// </summary>
		public static Curve GetElongatedLine(Autodesk.Revit.UI.UIApplication app, double extensionLength, Curve curve)
		{
			XYZ ex = app.Application.Create.NewXYZ(GetEndPoint(curve, 1).Subtract(GetEndPoint(curve, 0)).Normalize().Multiply(extensionLength));
			XYZ pushedPoint = app.Application.Create.NewXYZ(GetEndPoint(curve, 0).Subtract(ex));
			XYZ pushedPoint2 = app.Application.Create.NewXYZ(GetEndPoint(curve, 1).Add(ex));
			Autodesk.Revit.DB.Line line = CreateLine(app, pushedPoint, pushedPoint2);
			return line;
		}

		/// <summary>
		/// Represents each plane as a Triangle and lets Triangle.GetIntersectionLine compute the
		/// shared line.
		/// </summary>
		public static Autodesk.Revit.DB.Line GetIntersectionLine(Autodesk.Revit.UI.UIApplication app, Plane p1, Plane p2)
		{
			Triangle tri = new Triangle(app, p1);
			Triangle tri2 = new Triangle(app, p2);
			return tri.GetIntersectionLine(tri2);
		}

		/// <summary>
		/// Ray–triangle intersection in barycentric form. The ray direction is taken from end to
		/// start, and defaultHeight is added to Z of the hit. The first try only probes the ray's
		/// start point, so an unreadable ray logs and returns null. u and v are not range-checked,
		/// so the result is the hit on the triangle's plane, which can lie outside the triangle.
		/// Casting to float limits the precision to about seven digits.
		/// </summary>
		public static XYZ GetIntersectionPoint(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Line ray, Triangle triangle, double defaultHeight)
		{
			try
			{
				GetEndPoint(ray, 0);
			}
			catch (Exception e)
			{
				Log("Error", e);
				return null;
			}
			try
			{
				XYZ rayVector = GetEndPoint(ray, 0).Subtract(GetEndPoint(ray, 1));
				XYZ edge1 = triangle.p1.Subtract(triangle.p0);
				XYZ edge2 = triangle.p2.Subtract(triangle.p0);
				XYZ pVec = rayVector.CrossProduct(edge2);
				float det = (float)edge1.DotProduct(pVec);
				float inv_det = 1f / det;
				XYZ tVec = GetEndPoint(ray, 0) - triangle.p0;
				float u = (float)(tVec.DotProduct(pVec) * inv_det);
				XYZ qVec = tVec.CrossProduct(edge1);
				// v uses the same reversed ray vector as pVec, dotted with qVec = tVec × edge1.
				float v = (float)GetEndPoint(ray, 0).Subtract(GetEndPoint(ray, 1)).DotProduct(qVec) * inv_det;
				XYZ pointInBarysentric = triangle.FromBarycenter(u, v);
				XYZ new1 = app.Application.Create.NewXYZ(pointInBarysentric.X, pointInBarysentric.Y, pointInBarysentric.Z + defaultHeight);
				return new1;
			}
			catch (Exception e)
			{
				Log("Error", e);
				return null;
			}
		}

		/// <summary>
		/// Rotates the XY part of the vector 90° counterclockwise about Z, (x, y) to (-y, x), and
		/// keeps Z unchanged. (1,0,0) becomes (0,1,0).
		/// </summary>
		public static XYZ FindRightDirection(Autodesk.Revit.UI.UIApplication app, XYZ viewDirection)
		{
			double x = viewDirection.Y * (-1);
			double y = viewDirection.X;
			double z = viewDirection.Z;
			XYZ result = app.Application.Create.NewXYZ(x, y, z);
			return result;
		}

		public static XYZ FindLeftDirection(Autodesk.Revit.UI.UIApplication app, XYZ viewDirection)
		{
			// Negating first also flips Z, so (1,0,2) gives (0,-1,-2), not a pure horizontal
			// rotation.
			return FindRightDirection(app, viewDirection.Negate());
		}

		/// <summary>
		/// Flattens a loop of the face by first rotating the face normal onto +Z with
		/// GetTransformToZ, then spinning about Z by angleToZ. Both rotations pass through the
		/// origin, so the curves end up in a plane parallel to XY whose height depends on the
		/// face's distance from the origin, not necessarily at z = 0.
		/// </summary>
		public static CurveArray GetTransformedCurves(Autodesk.Revit.UI.UIApplication app, CurveArray ca, PlanarFace face)
		{
			double precision = 0.01;
			CurveArray transformedCurves = new CurveArray();
			XYZ normal = GetFaceNormal(face);
			double angleToZ = 0;
			// Faces whose normal is within 0.01 of +Z or -Z get no spin. The spin is the negated
			// angle, measured about the normal, from the face's U derivative direction to the
			// horizontal perpendicular of the normal. This keeps the face's U direction at a
			// consistent in-plane heading after flattening.
			if (!(isAlmostEqualIn3D(normal, XYZ.BasisZ, precision)) && !(isAlmostEqualIn3D(normal, XYZ.BasisZ.Negate(), precision)))
			{
				XYZ flattenedVector = app.Application.Create.NewXYZ(app.Application.Create.NewXYZ(normal.X, normal.Y, 0).Normalize());
				XYZ leftVector = FindRightDirection(app, flattenedVector);
				XYZ natural = app.Application.Create.NewXYZ(leftVector.CrossProduct(normal));
				if (natural.Z < 0)
				{
					natural = natural.Negate();
				}

				Transform tr = face.ComputeDerivatives(app.Application.Create.NewUV(.5, .5));
				XYZ newNatural = tr.BasisX.Normalize();
				XYZ newVertical = tr.BasisY.Normalize();
				angleToZ = -newNatural.AngleOnPlaneTo(leftVector, normal);
			}

			Plane startPlane = null;
			Plane destinationPlane = null;

			startPlane = Plane.CreateByNormalAndOrigin(GetFaceNormal(face), face.Origin);
			destinationPlane = Plane.CreateByNormalAndOrigin(XYZ.BasisZ, XYZ.Zero);
			Transform t = GetTransformToZ(startPlane.Normal);
			Transform t2 = GetRotation(app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(0, 0, 1), angleToZ);

			foreach (Curve c in ca)
			{
				// The order matters: tilt first, then spin about Z, because the spin angle is
				// defined for the already-flattened face.
				transformedCurves.Append(GetTransformed(GetTransformed(c, t), t2));
			}

			return transformedCurves;

		}

		/// <summary>
		/// Axis-aligned box over every vertex of every triangle, converted with GetAsXYZ. The
		/// centre is the box midpoint: X from 2 to 6 gives 4. With no triangles, min stays at (1e6,
		/// 1e6, 1e6), max at (-1e6, -1e6, -1e6), and the centre is the origin.
		/// </summary>
		public static void GetExtends(Autodesk.Revit.UI.UIApplication app, TriangleGroup2D triangleGroup, out XYZ min, out XYZ max, out XYZ center)
		{
			double minX = 1e6;
			double maxX = -1e6;
			double minY = 1e6;
			double maxY = -1e6;
			double minZ = 1e6;
			double maxZ = -1e6;

			List<XYZ> centers = new List<XYZ>();
			foreach (Triangle2D triangle in triangleGroup.Triangles)
			{
				centers.Add(GetAsXYZ(app, triangle.A));
				centers.Add(GetAsXYZ(app, triangle.B));
				centers.Add(GetAsXYZ(app, triangle.C));
			}
			foreach (XYZ point in centers)
			{
				if (point.X < minX)
				{
					minX = point.X;
				}
				if (point.X > maxX)
				{
					maxX = point.X;
				}
				if (point.Y < minY)
				{
					minY = point.Y;
				}
				if (point.Y > maxY)
				{
					maxY = point.Y;
				}
				if (point.Z < minZ)
				{
					minZ = point.Z;
				}
				if (point.Z > maxZ)
				{
					maxZ = point.Z;
				}
			}
			min = app.Application.Create.NewXYZ(minX, minY, minZ);
			max = app.Application.Create.NewXYZ(maxX, maxY, maxZ);
			center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ) / 2);
		}

		/// <summary>
		/// Same box and midpoint computation for the three vertices of one triangle.
		/// </summary>
		public static void GetExtends(Autodesk.Revit.UI.UIApplication app, Triangle2D triangle, out XYZ min, out XYZ max, out XYZ center)
		{
			double minX = 1e6;
			double maxX = -1e6;
			double minY = 1e6;
			double maxY = -1e6;
			double minZ = 1e6;
			double maxZ = -1e6;

			List<XYZ> centers = new List<XYZ>();
			centers.Add(GetAsXYZ(app, triangle.A));
			centers.Add(GetAsXYZ(app, triangle.B));
			centers.Add(GetAsXYZ(app, triangle.C));
			foreach (XYZ point in centers)
			{
				if (point.X < minX)
				{
					minX = point.X;
				}
				if (point.X > maxX)
				{
					maxX = point.X;
				}
				if (point.Y < minY)
				{
					minY = point.Y;
				}
				if (point.Y > maxY)
				{
					maxY = point.Y;
				}
				if (point.Z < minZ)
				{
					minZ = point.Z;
				}
				if (point.Z > maxZ)
				{
					maxZ = point.Z;
				}
			}
			min = app.Application.Create.NewXYZ(minX, minY, minZ);
			max = app.Application.Create.NewXYZ(maxX, maxY, maxZ);
			center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ) / 2);
		}

	}

}
