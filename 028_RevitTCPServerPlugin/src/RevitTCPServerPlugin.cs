/*
 * Provides geometry helpers built on Revit API types, and they rely on static helpers of
 * RevitTCPServerPlugin for endpoints, tolerance comparisons, line creation and inside tests.
 * CurveDirectionGroup collects lines that share one direction and merges each collinear run into a
 * single line spanning its two outer endpoints. CurveGroup holds a set of curves and walks them
 * point by point within a distance tolerance, which lets callers trace a path from curve to curve.
 * AreaTriangle and TriangleSide compute the area of a triangle whose sides may be arcs by fanning
 * each side to an interior point. PXUV and PXXYZ are plain coordinate holders that convert back to
 * XYZ.
 */
using System;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Groups curves by direction: the first curve fixes both the unit direction vector and the
    /// reference line that later lines must be collinear with.
    /// </summary>
    public class CurveDirectionGroup
	{
        public UIApplication app;

        /// <summary>
        /// Unit vector from endpoint 0 to endpoint 1 of the first curve; parallel tests accept it
        /// in either sign.
        /// </summary>
        public XYZ vector;
        public List<Curve> collinearLines = new List<Curve>();
        /// <summary>
        /// Reference line for collinearity tests; it is always the curve passed to the constructor,
        /// never a later one.
        /// </summary>
        public Curve helpLine;

        public CurveDirectionGroup( UIApplication app, Curve c )
		{
            this.app = app;
            // Direction is endpoint 1 minus endpoint 0, normalized, so a line from (0,0,0) to
            // (5,0,0) gives (1,0,0).
            vector = app.Application.Create.NewXYZ( RevitTCPServerPlugin.GetEndPoint( c, 1 ).Subtract( RevitTCPServerPlugin.GetEndPoint( c, 0 ) ).Normalize() );
            collinearLines.Add( c );
            helpLine = c;
        }
        /// <summary>
        /// Lets the caller supply the group direction instead of deriving it from the curve, so the
        /// vector need not match the curve's own direction.
        /// </summary>
        public CurveDirectionGroup( UIApplication app, XYZ vector, Curve c)
        {
            this.app = app;
            this.vector = app.Application.Create.NewXYZ(vector);
            collinearLines.Add(c);
            helpLine = c;
        }

        public void Add( Curve c )
		{
            collinearLines.Add( c );
		}

        /// <summary>
        /// Compares the candidate's normalized direction with the group vector. A line from (5,0,0)
        /// to (0,0,0) gives (-1,0,0), and its negation matches (1,0,0), so reversed lines count as
        /// parallel.
        /// </summary>
        public bool isParallel( Curve c )
		{
            XYZ vectorCandidate = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(c, 1).Subtract(RevitTCPServerPlugin.GetEndPoint(c, 0)).Normalize());
            return RevitTCPServerPlugin.AlmostEqual(vectorCandidate, vector) || RevitTCPServerPlugin.AlmostEqual( vectorCandidate.Negate(), vector );
		}

        /// <summary>
        /// Uses the exact-containment helper, not a tolerance match, on the collected lines.
        /// </summary>
        public bool isAlreadyInserted( Curve c )
		{
            return RevitTCPServerPlugin.ContainsExact( ref collinearLines, c);
		}

        /// <summary>
        /// Accepts a curve only if it is not already in the group, is a straight Line (arcs are
        /// always rejected), and is collinear with the reference line, checked in that order.
        /// </summary>
        public bool isInsertable( Curve c )
		{
            if ( RevitTCPServerPlugin.ContainsExact( ref collinearLines, c ) )
                return false;
            if (!(c is Line))
                return false;
            return RevitTCPServerPlugin.isCollinear( c, helpLine );
        }

        /// <summary>
        /// Splits the collected lines into connected runs and turns each run into one line; runs
        /// that cannot be merged are left out, so the result may hold fewer curves than there are
        /// runs, or none.
        /// </summary>
        public CurveArray GetFusionedCurves()
		{
            CurveArray fusionedCurves = new CurveArray();
            // The collected lines are passed by ref to the ring helper, so it may rearrange or
            // change this group's list.
            CurveArrArray rings = RevitTCPServerPlugin.GetRingsExtended( app, ref collinearLines );
            foreach( CurveArray ringPart in rings )
			{
                // A null result means the run had no clean pair of outer endpoints or the line
                // could not be built; such runs are skipped, not appended.
                Curve newCurveOrNull = GetFusionedCurve( ringPart );
                if( newCurveOrNull != null )
                    fusionedCurves.Append( newCurveOrNull );
			}
            return fusionedCurves;
		}

        /// <summary>
        /// Builds one line from the two open ends of a run of touching collinear lines, e.g. pieces
        /// (0,0)-(2,0) and (2,0)-(5,0) give ends (0,0) and (5,0) and one line between them.
        /// </summary>
        public Curve GetFusionedCurve( CurveArray ringPart )
		{
            List<XYZ> endings = RevitTCPServerPlugin.GetEndings( app, ringPart );
            // Any count other than exactly two ends, such as a closed ring or a branching run,
            // yields null.
            if( endings.Count == 2 )
			{
                try
                {
                    // Line creation can throw, for instance when the two ends are too close
                    // together; any such exception is turned into a null result.
                    Line newLine = RevitTCPServerPlugin.CreateLine( app, endings[0], endings[1] );
                    return newLine;
                }
                catch 
				{
                    return null;
				}
            }
			else
			{
                return null;
			}
        }

	}	

	/// <summary>
	/// Holds a set of curves and answers adjacency questions within a distance tolerance, so that
	/// endpoints which nearly coincide are treated as the same point.
	/// </summary>
	public class CurveGroup
	{
        public UIApplication app;
        public List<Curve> curves = new List<Curve>();
        /// <summary>
        /// Default tolerance: 0.5 divided by 0.3048 is about 1.64, which is half a meter expressed
        /// in feet, Revit's internal length unit.
        /// </summary>
        public double toleranceInMeters = 0.5 / 0.3048;

        public CurveGroup(UIApplication app)
        {
            this.app = app;
        }

        public CurveGroup(UIApplication app, Curve firstCurve)
        {
            this.app = app;
            curves.Add(firstCurve);
        }

        public CurveGroup(UIApplication app, Curve firstCurve, double tolerance )
		{
            this.app = app;
            curves.Add(firstCurve);
            // The given tolerance is read as meters and converted to feet, e.g. 0.01 becomes about
            // 0.0328.
            toleranceInMeters = tolerance / 0.3048;
        }

        /// <summary>
        /// All point comparisons in this class go through here and use the group's tolerance.
        /// </summary>
        public bool AlmostEqual( XYZ pointA, XYZ pointB ) 
        {
            return RevitTCPServerPlugin.isAlmostEqualIn3D( pointA, pointB, toleranceInMeters );
        }

        /// <summary>
        /// Finds the point after startPoint on a path that began at firstPoint and arrived from
        /// previousPoint. The first curve that touches startPoint decides the result: true if its
        /// far endpoint is not yet in completedPathPoints, otherwise false with nextPoint still
        /// set, and later curves are not tried.
        /// </summary>
        public bool FindNext(XYZ startPoint, XYZ previousPoint, XYZ firstPoint, out XYZ nextPoint, ref PointList completedPathPoints)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                Curve myCurve = curves[i];
                // At the path start there is no previous point, so any curve touching startPoint
                // may be followed, in either orientation.
                if (AlmostEqual(startPoint, firstPoint))
                {
                    if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), startPoint))
                    {
                        // Takes the endpoint opposite the one matching startPoint; if both ends
                        // match, endpoint 0 wins and endpoint 1 is returned.
                        if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint))
                        {
                            nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 1));
                            if(!completedPathPoints.Contains(nextPoint))
							{
                                return true;
                            }
                            // Stops the search outright instead of trying another curve touching
                            // startPoint.
                            return false;
                        }
						else
						{
                            nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 0));
                            if (!completedPathPoints.Contains(nextPoint))
                            {
                                return true;
                            }
                            return false;
                        }
                    }
                }
                else
                {
                    // Skips every curve that touches the previous point, which includes the curve
                    // just walked along, so the walk does not step back.
                    if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), previousPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), previousPoint))
                    {

                    }
                    else
                    {
                        // Only curves touching the current point are candidates for the next step.
                        if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), startPoint))
                        {
                            if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint))
                            {
                                nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 1));
                                // A step that would land back on the first point is skipped so
                                // other branches are tried first. If no curve offers anything
                                // else, the loop ends with nextPoint null and false.
                                if (AlmostEqual(nextPoint, firstPoint))
                                {
                                    continue;
                                }
                                if (!completedPathPoints.Contains(nextPoint))
                                {
                                    return true;
                                }
                                return false;
                            }
                            else
                            {
                                nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 0));
                                // Same skip as above, written as an empty branch: landing on the
                                // first point falls through to the next curve.
                                if (AlmostEqual(nextPoint, firstPoint))
                                {
                                }
                                else
                                {
                                    if (!completedPathPoints.Contains(nextPoint))
                                    {
                                        return true;
                                    }
                                    return false;
                                }
                            }
                        }
                    }
                }
            }
            // Reached when no curve offers a usable step, including when the group is empty.
            nextPoint = null;
            return false;
        }
        /// <summary>
        /// Same walk as the overload above, but with no record of visited points, so the first
        /// qualifying curve always yields true.
        /// </summary>
        public bool FindNext(XYZ startPoint, XYZ previousPoint, XYZ firstPoint, out XYZ nextPoint)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                Curve myCurve = curves[i];
                if (AlmostEqual(startPoint, firstPoint))
                {
                    if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), startPoint))
                    {
                        if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint))
                        {
                            nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 1));
                            return true;
                        }
                        else
                        {
                            nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 0));
                            return true;
                        }
                    }
                }
                else
                {
                    if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), previousPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), previousPoint))
                    {

                    }
                    else
                    {
                        if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), startPoint))
                        {
                            if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), startPoint))
                            {
                                nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 1));
                                if (AlmostEqual(nextPoint, firstPoint))
                                {
                                    continue;
                                }
                                return true;
                            }
                            else
                            {
                                nextPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(myCurve, 0));
                                if (AlmostEqual(nextPoint, firstPoint))
                                {
                                }
                                else
                                {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            nextPoint = null;
            return false;
        }

        /// <summary>
        /// True if any curve has either endpoint within tolerance of the point.
        /// </summary>
        public bool Contains(XYZ point)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                Curve myCurve = curves[i];
                if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 0), point) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(myCurve, 1), point))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Matches curves by endpoints in the same order only, so a copy of a stored curve with its
        /// ends swapped is not found.
        /// </summary>
        public bool Contains(Curve c)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                Curve myCurve = curves[i];
                if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 0), RevitTCPServerPlugin.GetEndPoint(myCurve, 0)) && AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 1), RevitTCPServerPlugin.GetEndPoint(myCurve, 1)))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// True if any stored curve shares at least one endpoint with c1 within tolerance. It also
        /// returns true when c1 itself is stored.
        /// </summary>
        public bool HasAppendingCurve(Curve c1)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 0), RevitTCPServerPlugin.GetEndPoint(c1, 0)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 0), RevitTCPServerPlugin.GetEndPoint(c1, 1)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 1), RevitTCPServerPlugin.GetEndPoint(c1, 1)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 1), RevitTCPServerPlugin.GetEndPoint(c1, 0)))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Like the overload above, but ignores stored curves that touch intersectionPoint, so only
        /// connections reached some other way count.
        /// </summary>
        public bool HasAppendingCurve(Curve c1, XYZ intersectionPoint)
        {
            for (int i = 0; i < curves.Count; i++)
            {
                if ( AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 0), RevitTCPServerPlugin.GetEndPoint(c1, 0)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 0), RevitTCPServerPlugin.GetEndPoint(c1, 1)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 1), RevitTCPServerPlugin.GetEndPoint(c1, 1)) || AlmostEqual(RevitTCPServerPlugin.GetEndPoint(curves[i], 1), RevitTCPServerPlugin.GetEndPoint(c1, 0)))
                {
                    // Both endpoints of the stored curve must differ from intersectionPoint;
                    // otherwise the loop moves on to the next curve.
                    if ( !AlmostEqual( RevitTCPServerPlugin.GetEndPoint( curves[i], 0 ), intersectionPoint ) && !AlmostEqual( RevitTCPServerPlugin.GetEndPoint( curves[i], 1 ), intersectionPoint ) )
                        return true;
                }
            }
            return false;
        }
    }



    /// <summary>
    /// Area of a triangle whose three sides may be lines or arcs, found by fanning each side to one
    /// interior point and summing the three pieces.
    /// </summary>
    public class AreaTriangle
    {
        public UIApplication app;

        TriangleSide side1;
        TriangleSide side2;
        TriangleSide side3;

        public double area;
        /// <summary>
        /// Stays -1 unless a caller assigns it; the constructor does not set it.
        /// </summary>
        public int index = -1;


        public List<int> neigborIndices = new List<int>();
        public List<int> neigborConvexIndices = new List<int>();
        public List<int> neigborConcaveIndices = new List<int>();


        public CurveArray polygon = new CurveArray();


        /// <summary>
        /// The three curves are taken as given; their order and orientation are not checked to form
        /// a closed loop.
        /// </summary>
        public AreaTriangle(UIApplication app, Curve sideCurve1, Curve sideCurve2, Curve sideCurve3 )
        {
            this.app = app;

            // Create a polygon out of the sides of the triangle
            polygon.Append(sideCurve1);
            polygon.Append(sideCurve2);
            polygon.Append(sideCurve3);

            // Create a point on the plane of the area
            XYZ center = RevitTCPServerPlugin.GetCenter( app, RevitTCPServerPlugin.GetMiddlePoint( app, RevitTCPServerPlugin.GetEndPoint( sideCurve1, 0 ), RevitTCPServerPlugin.GetEndPoint( sideCurve1, 1 ) ), RevitTCPServerPlugin.GetMiddlePoint( app, RevitTCPServerPlugin.GetEndPoint( sideCurve2, 0 ), RevitTCPServerPlugin.GetEndPoint( sideCurve2, 1 ) ), RevitTCPServerPlugin.GetMiddlePoint( app, RevitTCPServerPlugin.GetEndPoint( sideCurve3, 0 ), RevitTCPServerPlugin.GetEndPoint( sideCurve3, 1 ) ) );
            
            // Turn the three triangle sides into polygons, (line, center) (line, center) (line, center)
            // Calculate area from each polygon
            // CurveSide my be straight line (polygon area straightforwards) or Arc - here we have to consider if it is outside (outsideArc - (arc + triangle) or inside)
            side1 = new TriangleSide( app, sideCurve1, center );
            side2 = new TriangleSide( app, sideCurve2, center );
            side3 = new TriangleSide( app, sideCurve3, center );

            // Summ the results up here
            CalculateArea();
        }

        /// <summary>
        /// Returns the value cached by CalculateArea; it does not recompute after polygon or sides
        /// change.
        /// </summary>
        public double GetArea()
        {
            return area;
        }

        /// <summary>
        /// Correct only if the fan point lies on the plane of the sides, since each side's area is
        /// measured against that point.
        /// </summary>
        public void CalculateArea()
        {
            // Overwrites rather than adds, so calling this again gives the same result as long as
            // the sides are unchanged.
            area = side1.GetArea() + side2.GetArea() + side3.GetArea();
        }
    }

    /// <summary>
    /// One fan piece of a triangle: the region between one side curve and a shared point. For an
    /// arc side, the region between the arc and its chord is added or removed.
    /// </summary>
    public class TriangleSide
    {
        public Curve curve = null;
        public XYZ triangleCenterPoint = null;
        public UIApplication app;
        
        public double area;
        public CurveArray polygon = new CurveArray();

        /// <summary>
        /// The helper polygon is always made of three straight lines: the chord from endpoint 0 to
        /// endpoint 1, then from endpoint 1 to the point, then back to endpoint 0.
        /// </summary>
        public TriangleSide( UIApplication app, Curve c, XYZ otherPoint )
        {
            this.app = app;

            curve = c;

            // Connect vertices of curve to center point
            Line line1 = RevitTCPServerPlugin.CreateLine(app, RevitTCPServerPlugin.GetEndPoint(c, 0), RevitTCPServerPlugin.GetEndPoint(c, 1));
            polygon.Append(line1);
            Line line2 = RevitTCPServerPlugin.CreateLine(app, RevitTCPServerPlugin.GetEndPoint(c, 1), otherPoint);
            polygon.Append(line2);
            Line line3 = RevitTCPServerPlugin.CreateLine(app, otherPoint, RevitTCPServerPlugin.GetEndPoint(c, 0));
            polygon.Append(line3);

            // Save the center point
            triangleCenterPoint = otherPoint;

            // Calculate area
            CalculateArea();
        }

        public double GetArea()
        {
            return area;
        }

        /// <summary>
        /// Adds to area instead of assigning it, so the result relies on area starting at zero, as
        /// it does when the constructor makes the only call.
        /// </summary>
        public void CalculateArea()
        {

            // Only arc sides get the correction; straight lines go straight to the triangle area
            // at the end.
            if ( curve is Arc arc && arc != null)
            {
                // Normalized parameter 0.5 is the point halfway along the arc.
                XYZ arcMiddle = app.Application.Create.NewXYZ( arc.Evaluate( 0.5, true ) );

                // Area of INNER CIRCLE SECTOR ( complete inner circle / resp. part of it)
                double innerCircleArea = Math.PI * Math.Pow(arc.Radius, 2);
                // Fraction of the full circle the arc covers; it stays 1 if the radius is zero,
                // which avoids dividing by zero.
                double circlePartPercent = 1;
                double circumference = arc.Radius * Math.PI * 2;
                if (circumference != 0)
                    circlePartPercent = arc.Length / circumference;
                
                // Area of icl. triangle
                double sideTriangleArea = RevitTCPServerPlugin.GetAreaFromTriangle(RevitTCPServerPlugin.GetEndPoint(arc, 0), RevitTCPServerPlugin.GetEndPoint(arc, 1), arc.Center);

                // Example: radius 2 and arc length pi give a fraction of 0.25 and a sector area of
                // pi, about 3.14. The triangle from the ends and the center has legs 2 and 2, area
                // 2, so the cap is about 1.14.
                double innerCircleSectorArea = innerCircleArea * circlePartPercent;
                double innerCircleSegmentArea = innerCircleArea - innerCircleSectorArea;

                // circle sector - triangle = circle cap/cut
                double innerCircleCapArea = innerCircleSectorArea - sideTriangleArea;

                // Determine if is half in half out or fully out or fully in
                // Find middle points
                Line line = RevitTCPServerPlugin.CreateLine( app, RevitTCPServerPlugin.GetEndPoint( arc, 0 ), RevitTCPServerPlugin.GetEndPoint( arc, 1 ) );
                XYZ lineMiddle = line.Evaluate( 0.5, true );

                // ... and think of them as vectors pointed away from the triangle
                XYZ arcMiddleToLineMiddle = app.Application.Create.NewXYZ(arcMiddle.Subtract(lineMiddle).Normalize().Multiply(arc.Radius / 50));
                XYZ arcMiddleMovedAwayFromLineMiddle = app.Application.Create.NewXYZ(lineMiddle.Add(arcMiddleToLineMiddle));
                
                // If that test point is inside the helper triangle, the arc bulges toward the fan
                // point and area is removed; otherwise it bulges away and area is added.
                if ( RevitTCPServerPlugin.IsInside( app, arcMiddleMovedAwayFromLineMiddle, polygon, true ) )
                {
                    // With the arc center also inside, the arc spans more than the cap between
                    // chord and arc, so the sector plus the center triangle is removed.
                    if ( RevitTCPServerPlugin.IsInside( app, arc.Center, polygon, true ) )
                    {
                        // remove the whole thing            
                        area -= innerCircleSectorArea + sideTriangleArea;
                    }
                    else
                    {
                        area -= innerCircleCapArea;
                    }
                }
                else
                {
                    // Outward bulge with the center inside: only the cap between chord and arc
                    // lies outside the chord triangle.
                    if ( RevitTCPServerPlugin.IsInside( app, arc.Center, polygon, true ) )
                    {
                        area += innerCircleCapArea;
                    }
                    else
                    {
                        // Outward bulge with the center outside the helper triangle: the sector
                        // plus the center triangle is added.
                        area += innerCircleSectorArea + sideTriangleArea;
                    }
                }

            }

            // The straight chord triangle is always added, whether or not the side is an arc, so
            // the arc correction only adjusts this base value.
            double sideArea = RevitTCPServerPlugin.GetAreaFromTriangle(RevitTCPServerPlugin.GetEndPoint(curve, 0), RevitTCPServerPlugin.GetEndPoint(curve, 1), triangleCenterPoint);
            area += sideArea;
        }
    }

     

    /// <summary>
    /// Holds a polygon for area calculation; the area starts at its default of zero.
    /// </summary>
    public class AreaPolygon
    {
        public UIApplication app;
        
        private CurveArray polygon = new CurveArray();

        public double area;

        public AreaPolygon(UIApplication app, CurveArray polygon)
        {
            this.app = app;
            
            // Appends each curve to this object's own CurveArray instead of keeping the caller's
            // array, so adding or removing curves in the caller's array later does not change this
            // polygon's membership.
            foreach ( Curve c in polygon)
			{
                this.polygon.Append(c);
			}

            CalculateArea();
        }

        public double GetArea()
        {
            return area;
        }

        public void CalculateArea()
        {
            List<AreaTriangle> triangles = new List<AreaTriangle>();
        }
    }


    /// <summary>
    /// Planar point: converting from XYZ keeps X and Y and drops the height.
    /// </summary>
    public class PXUV
    {
        public double X;
        public double Y;
        /// <summary>
        /// Neither constructor sets Z, so it stays 0 unless a caller assigns it.
        /// </summary>
        public double Z { get; set; }

        public PXUV(XYZ xyz)
        {
            X = xyz.X;
            Y = xyz.Y;
        }

        public PXUV(double x, double y)
        {
            X = x;
            Y = y;
        }

        public XYZ GetAsXYZ(UIApplication app)
        {
            // Always rebuilds the point at height 0 and ignores the Z property.
            return app.Application.Create.NewXYZ(X, Y, 0);
        }

        /// <summary>
        /// Straight-line distance in the XY plane, e.g. from (0,0) to (3,4) it is 5.
        /// </summary>
        public double GetDistance(PXUV b)
        {
            double diffX = b.X - X;
            double diffY = b.Y - Y;
            return Math.Sqrt(diffX * diffX + diffY * diffY);
        }
    }
    /// <summary>
    /// Plain 3D coordinate holder that keeps X, Y and Z as separate doubles and does not keep the
    /// XYZ object itself.
    /// </summary>
    public class PXXYZ
    {
        public double X;
        public double Y;
        public double Z;

        public PXXYZ(XYZ xyz)
        {
            this.X = xyz.X;
            this.Y = xyz.Y;
            this.Z = xyz.Z;
        }

        public PXXYZ(double x, double y, double z)
        {
            this.X = x;
            this.Y = y;
            this.Z = z;
        }

        /// <summary>
        /// Builds a new XYZ through the application's creation factory from the stored coordinates.
        /// </summary>
        public XYZ GetAsXYZ(UIApplication app)
        {
            return app.Application.Create.NewXYZ(this.X, this.Y, this.Z);
        }
    }

}
