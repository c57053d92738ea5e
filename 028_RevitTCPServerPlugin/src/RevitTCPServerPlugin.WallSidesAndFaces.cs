/*
 * Builds flat outlines of Revit walls at a chosen elevation, and provides the curve and face
 * helpers those outlines depend on. GetWallSides and GetCurveLoopFromWall take the same path. They
 * measure width with GetWallWidth, build probe quads at both ends of the location curve, and
 * gather the wall's face vertices through GetFacesFromElement and GetPointsFromFaces. Four corners
 * are then resolved with GetPointOfWallEdge and joined by lines or by adjusted arcs. For curtain
 * walls, GetWallWidth reuses the same face-gathering path on mullions. GetOverlappedCurve and
 * GetCommonPoints compare pairs of curves through Revit's Intersect and through endpoint
 * projection; all methods pass data only through parameters and return values.
 */
#region Namespaces
using System;
using System.Drawing;
using System.Timers;
using System.Windows.Forms;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Electrical;
using System.Linq;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI.Events;
using log4net;
using log4net.Appender;
using log4net.Config;
using log4net.Layout;
using log4net.Core;
using System.Threading;
using System.Collections;
#endregion

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Main application
    /// </summary>
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Get a projection of a curve on a plane at an elevation
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="curve">Curve to project</param>
        /// <param name="elevation">Elevation at which to project</param>
        /// <returns>Projected curve</returns>
        public static Curve GetProjectedCurve(UIApplication app, Curve curve, double elevation)
        {
            // divide curve
            Line asLine = curve as Line;
            // A line is rebuilt from its two endpoints, each passed through GetPoint2D with the
            // requested elevation, so the new line keeps the plan position of the original.
            if (asLine != null)
            {
                XYZ p1 = GetPoint2D(app, GetEndPoint(asLine, 0), elevation);
                XYZ p2 = GetPoint2D(app, GetEndPoint(asLine, 1), elevation);

                return CreateLine(app, p1, p2);
            }

            Arc asArc = curve as Arc;
            // An arc needs three points to be rebuilt, so the start, middle and end are read with
            // normalized parameters 0, 0.5 and 1 and each is mapped through GetPoint2D. CreateArc
            // receives the two ends first and the midpoint last.
            if (asArc != null)
            {
                XYZ p1 = GetPoint2D(app, asArc.Evaluate(0, true), elevation);
                XYZ pm = GetPoint2D(app, asArc.Evaluate(.5, true), elevation);
                XYZ p2 = GetPoint2D(app, asArc.Evaluate(1, true), elevation);

                return CreateArc(app, p1, p2, pm);
            }
            // Any other curve kind, such as an ellipse or spline, is returned as given and is not
            // moved to the elevation.
            return curve;
        }

        /// <summary>
        /// Get the width of a wall as the larget distance from a grid to the wall outer curve, if not wall width otherwise
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="wall">Wall to be examined</param>
        /// <param name="elevation">Elevation used for flattening views</param>
        /// <returns>Width of the wall</returns>
        /// <remarks>
        /// It fails in many scenarios, unfortunately
        /// </remarks>
        public static double GetWallWidth(UIApplication app, Wall wall, double elevation = 0)
        {
            // A wall with no type yields 0, as does a stacked wall below. Callers then compute
            // with zero width, so GetWallSides gets a sizeOffset of just 0.6561679790026247.
            if (wall.WallType == null)
            {
                return 0;
            }

            // Curtain walls are measured from their mullion geometry rather than from the type
            // width.
            if (wall.WallType.Kind == WallKind.Curtain)
            {
                double longestDistance = 0;

                // The cast assumes a curve-based location; any other location gives null here and
                // a NullReferenceException on the next line, which this method does not catch.
                LocationCurve localCurve = wall.Location as LocationCurve;
                Curve curve = localCurve.Curve;

                // The Z of the curve's midpoint is the reference height, and the curve is shifted
                // by elevation minus that Z. For example, a midpoint at Z 10 with elevation 0
                // gives a shift of -10. On a sloped curve only the midpoint lands exactly on the
                // elevation.
                double zDiff = curve.Evaluate(.5, true).Z;

                // Move to elevation
                XYZ translation = app.Application.Create.NewXYZ(0, 0, elevation - zDiff);
                // The translation transform is applied through get_Transformed, which returns a
                // new curve; the location curve itself is left in place.
                Transform move = PXTransform.Translation(translation);
                Curve flatCurve = curve.get_Transformed(move);

                if (wall.CurtainGrid != null)
                {

                    // When the grid yields a bottom baseline, that baseline replaces the shifted
                    // location curve as the reference. It is first projected to the elevation,
                    // then handed to GetElongatedLine together with the location curve's length.
                    Curve baseLine = GetBottomMostCurtainGridBaseLine(wall.CurtainGrid);
                    if (baseLine != null)
                    {
                        Curve projected = GetProjectedCurve(app, baseLine, elevation);
                        flatCurve = GetElongatedLine(app, curve.Length, projected);
                    }

                    // Vertices are pooled from the faces of every mullion; panels are not visited,
                    // so the width depends on mullion geometry alone.
                    List<XYZ> allPoints = new List<XYZ>();

                    // For each mullion in wall
                    foreach (var mullionId in wall.CurtainGrid.GetMullionIds())
                    {
                        // Grid ids that do not resolve to a Mullion element are skipped.
                        Mullion mullion = wall.Document.GetElement(mullionId) as Mullion;
                        if (mullion != null)
                        {
                            // Load the geometry
                            var allFaces = GetFacesFromElement(app, mullion);

                            // Get the points of the faces
                            allPoints.AddRange(GetPointsFromFaces(app, allFaces));
                        }
                    }

                    // The pooled vertices are reduced by GetUniquePoints, with the elevation,
                    // before any distance is measured.
                    List<XYZ> selectedPoints = GetUniquePoints(allPoints, true, elevation);

                    // For each point
                    foreach (var point in selectedPoints)
                    {
                        // A distance of -1 is read as no result and ignored; only the largest
                        // remaining distance survives the loop.
                        double distance = GetProjectedDistance(app, point, flatCurve);
                        if (distance != -1 && distance > longestDistance)
                        {
                            longestDistance = distance;
                        }
                    }
                }

                // The largest distance is doubled into a full width, so it is treated as a
                // half-width on each side of the reference curve. A farthest point 0.25 away gives
                // 0.5. With no grid, no mullions or no usable distance, the result is 0.
                return longestDistance * 2;
            }
            else if (wall.WallType.Kind == WallKind.Stacked)
            {
                return 0;
            }
            // Basic walls report the width stored on their wall type.
            return wall.WallType.Width;
        }

        /// <summary>
        /// Gets an overlapped curve in a set
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="ring">List of curves where curve may overlap</param>
        /// <param name="curve">Curve which may overlap with others</param>
        /// <returns>Overlapped curve</returns>
        public static Curve GetOverlappedCurve(UIApplication app, ref List<Curve> ring, ref Curve curve)
        {
            // Curves in the ring are tested in list order against the given curve, and the first
            // non-null overlap is returned. Later curves are not examined, and an empty ring gives
            // null. Neither ref argument is reassigned here.
            foreach (var iter in ring)
            {
                var overlapped = GetOverlappedCurve(app, curve, iter);
                if (overlapped != null)
                {
                    return overlapped;
                }
            }
            return null;
        }

        /// <summary>
        /// Get the part of a curve that overlaps another
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="curve1">First curve</param>
        /// <param name="curve2">Second curve</param>
        /// <returns>The part of the curves that overlaps the other other or null if curves are not connected</returns>
        /// <remarks>
        /// It returns null sometimes and its not clear why 
        /// </remarks>
        public static Curve GetOverlappedCurve(UIApplication app, Curve curve1, Curve curve2)
        {
            // Identical curves short-circuit and return curve1 itself, not a copy.
            if (IsIdentical(curve1, curve2))
            {
                return curve1;
            }

            List<XYZ> points = new List<XYZ>();
            IntersectionResultArray intersections = new IntersectionResultArray();
            // Intersect replaces the freshly created array through its out parameter, so the
            // initial instance is never read.
            SetComparisonResult comparison = curve1.Intersect(curve2, out intersections);

            switch (comparison)
            {
                // Disjoint, Subset, Superset and any unlisted result add no points and reach the
                // end, where the method returns null.
                case SetComparisonResult.Disjoint:
                    break;
                case SetComparisonResult.Subset:
                    break;
                // For Overlap, each intersection point is collected once; repeats are filtered
                // with List.Contains.
                case SetComparisonResult.Overlap:
                    if (!intersections.IsEmpty)
                    {
                        foreach (IntersectionResult result in intersections)
                        {
                            if (result.XYZPoint != null && !points.Contains(result.XYZPoint))
                            {
                                points.Add(result.XYZPoint);
                            }
                        }
                    }
                    break;
                // For Equal, shared points come from projecting each curve's endpoints onto the
                // other. At least two are needed to build a piece.
                case SetComparisonResult.Equal:
                    List<XYZ> commonPoints = GetCommonPoints(app, curve1, curve2);
                    if (commonPoints.Count > 1)
                    {
                        // For lines, the shared piece runs between the first two common points, in
                        // the order GetCommonPoints produced them.
                        Autodesk.Revit.DB.Line asLine = curve1 as Autodesk.Revit.DB.Line;
                        if (asLine != null)
                        {
                            return CreateLine(app, commonPoints[0], commonPoints[1]);
                        }

                        // For arcs, GetCurvePart is tried on curve1 first and then on curve2. Its
                        // result, which may still be null, is returned as is.
                        Arc asArc = curve1 as Arc;
                        if (asArc != null)
                        {
                            Curve asCurvePart = GetCurvePart(app, curve1, commonPoints[0], commonPoints[1]);
                            if (asCurvePart == null)
                            {
                                asCurvePart = GetCurvePart(app, curve2, commonPoints[0], commonPoints[1]);
                            }
                            return asCurvePart;
                        }
                    }
                    break;
                case SetComparisonResult.Superset:
                    break;
                default:
                    break;
            }

            // Only the Overlap case fills points. Two or more points become a line from the first
            // two, and any exception while creating it leads to null.
            if (points.Count > 1)
            {
                try
                {
                    return CreateLine(app, points[0], points[1]);
                }
                catch
                {

                }
            }

            return null;
        }

        /// <summary>
        /// Get points in both curves mutually
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="curve1">First curve to test</param>
        /// <param name="curve2">Second curve to test</param>
        /// <returns>List of common points in both curves</returns>
        public static List<XYZ> GetCommonPoints(UIApplication app, Curve curve1, Curve curve2)
        {
            // The order of the checks is fixed: each endpoint of curve2 is projected onto curve1,
            // then each endpoint of curve1 onto curve2. Projections that lie on the target curve
            // are kept, and near-duplicates are dropped by ContainsCirca, so at most four points
            // come back. For segments x=0..10 and x=5..15 on one line, the result would be the
            // points at 5 and 10, provided 15 and 0 do not project onto the other segment within
            // tolerance.
            List<XYZ> result = new List<XYZ>();

            XYZ prj1 = GetPointIfPossible(app, GetEndPoint(curve2, 0), curve1);
            if (prj1 != null)
            {
                if (!ContainsCirca(ref result, prj1))
                {
                    result.Add(prj1);
                }
            }

            XYZ prj2 = GetPointIfPossible(app, GetEndPoint(curve2, 1), curve1);
            if (prj2 != null)
            {
                if (!ContainsCirca(ref result, prj2))
                {
                    result.Add(prj2);
                }
            }

            XYZ prj3 = GetPointIfPossible(app, GetEndPoint(curve1, 0), curve2);
            if (prj3 != null)
            {
                if (!ContainsCirca(ref result, prj3))
                {
                    result.Add(prj3);
                }
            }

            XYZ prj4 = GetPointIfPossible(app, GetEndPoint(curve1, 1), curve2);
            if (prj4 != null)
            {
                if (!ContainsCirca(ref result, prj4))
                {
                    result.Add(prj4);
                }
            }
            return result;
        }

        /// <summary>
        /// Get a very projection if already exitsts
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="point">Point which may projects on a curve</param>
        /// <param name="c">Curve to be used</param>
        /// <returns>Existing projection or null</returns>
        public static XYZ GetPointIfPossible(UIApplication app, XYZ point, Curve c)
        {
            // The point is first projected onto the curve, and the projection is accepted only if
            // its own distance to the curve is within 0.001 of zero. A null projection, or one
            // that falls off the curve, gives null.
            XYZ pointProjected = GetProjectedPoint(app, point, c);
            if (pointProjected != null)
            {
                double distance = GetProjectedDistance(app, pointProjected, c);
                if (isAlmostEqual(0, distance, 0.001))
                {
                    return pointProjected;
                }
            }
            return null;
        }

        /// <summary>
        /// Compute the area of a loop with counterclockwise orientation
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="loop">A bounded surface that has a non zero area</param>
        /// <returns>Area of the given loop</returns>
        public static double GetAreaFromLoop(UIApplication app, CurveLoop loop)
        {
            // ComputeAreaOfCurveLoops works on a list of loops, so the single loop is wrapped in a
            // one-item list.
            IList<CurveLoop> loops = new List<CurveLoop>();
            loops.Add(loop);
            return ExporterIFCUtils.ComputeAreaOfCurveLoops(loops);
        }

        /// <summary>
        /// Get a list of curves representing the wall sides
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="wall">Wall to be examined</param>
        /// <param name="elevation">Elevation used for flattening views</param>
        /// <returns>List of 4 lines or 2 arcs and 2 lines</returns>
        public static List<Curve> GetWallSides(UIApplication app, Wall wall, double elevation = 0)
        {

            // Any exception in the body is logged and the list is returned as built so far. That
            // list is usually empty, because curves are added only in the last steps.
            List<Curve> curves = new List<Curve>();
            try
            {
                Autodesk.Revit.DB.Document doc = wall.Document;
                // These starting values are overwritten before use. Offset becomes
                // 2.6246719160104988, and sizeOffset becomes half the width plus
                // 0.6561679790026247; for example, width 0.8 gives about 1.056.
                double offset = 0.32808398950131235;
                double sizeOffset = 0.32808398950131235;

                double width = GetWallWidth(app, wall, elevation);
                offset = 2.6246719160104988;
                sizeOffset = (width / 2) + 0.6561679790026247;

                double length = (wall.Location as LocationCurve).Curve.Length;
                // Walls shorter than 3.280839895013123 use an offset of 1.4 times the width
                // instead; width 0.5 gives 0.7.
                if (length < 3.280839895013123)
                {
                    offset = width * 1.4;
                }
                // When the width is below twice this value, about 0.197, fix drops to 0, so thin
                // walls pass no fix to GetQuadAtWallCorner.
                double fix = 0.09842519685039369;

                if (width < fix * 2)
                {
                    fix = 0;
                }

                // The flattened midpoint of the location curve is later handed to every
                // GetPointOfWallEdge call.
                XYZ middlePoint = GetPoint2D(app, (wall.Location as LocationCurve).Curve.Evaluate(.5, true), elevation);

                XYZ wallOutside = app.Application.Create.NewXYZ(middlePoint.Add(wall.Orientation.Normalize().Multiply(3)));

                // Eight quads are built, one for each end (0 or 1), offset sign (l positive, r
                // negative) and boolean flag. At end 1 the flag order is swapped relative to end
                // 0, so q1l1 gets true where q0l1 gets false; the pairing below depends on this.
                List<Line> q0l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, offset, sizeOffset, false, elevation, fix);
                List<Line> q0l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, offset, sizeOffset, true, elevation, fix);

                List<Line> q0r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, -offset, sizeOffset, false, elevation, fix);
                List<Line> q0r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, -offset, sizeOffset, true, elevation, fix);

                List<Line> q1l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, true, elevation, fix);
                List<Line> q1l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, false, elevation, fix);

                List<Line> q1r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, true, elevation, fix);
                List<Line> q1r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, false, elevation, fix);

                // For arc walls, the reversed direction of q1l1's fourth line is compared, within
                // 0.1, with the direction from that line's end to the arc centre. On a mismatch,
                // all end-1 quads are rebuilt with the flags in the end-0 order.
                if (((wall.Location as LocationCurve).Curve as Arc) != null)
                {
                    if (!isAlmostEqualIn3D(
                        q1l1[3].Direction.Negate(),
                        ((wall.Location as LocationCurve).Curve as Arc).Center.Subtract(
                            GetEndPoint(q1l1[3], 1)
                            ).Normalize(), 0.1))
                    {
                        q1l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, false, elevation, fix);
                        q1l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, true, elevation, fix);

                        q1r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, false, elevation, fix);
                        q1r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, true, elevation, fix);
                    }
                }

                // The wall's own face vertices, reduced to unique points at the elevation, are the
                // candidates GetPointOfWallEdge chooses corners from.
                List<Face> allFaces = GetFacesFromElement(app, wall);
                List<XYZ> allPoints = GetPointsFromFaces(app, allFaces);

                // Select unique points
                List<XYZ> selectedPoints = GetUniquePoints(allPoints, true, elevation);

                // Get a wall contour
                double cornerToCenterOffsetX = width / 2;

                CurveLoop bottomCurve = new CurveLoop();

                // Four bottom curves are expected, because indices 0 to 3 are read below. Each
                // corner takes the start point of one of them, and for curved walls curves 1 and 3
                // become the sides. Fewer than four throws, and the exception is logged by the
                // catch.
                var bottomCurves = GetBottomWallCurves(app, wall, elevation, width);

                // Corners p0 and p1 come from the start of the wall, p2 and p3 from the end, with
                // the boolean argument running true, false, false, true. The quads and candidate
                // points are passed by reference, so GetPointOfWallEdge can reassign them.
                XYZ p0 = GetPointOfWallEdge(app, ref selectedPoints, ref q0l1, ref q0r1, q0l1[3], q0l1[0], GetEndPoint(bottomCurves[0], 0), true, cornerToCenterOffsetX, middlePoint, length);
                XYZ p1 = GetPointOfWallEdge(app, ref selectedPoints, ref q0l2, ref q0r2, q0l2[3], q0l2[0], GetEndPoint(bottomCurves[1], 0), false, cornerToCenterOffsetX, middlePoint, length);
                XYZ p2 = GetPointOfWallEdge(app, ref selectedPoints, ref q1l1, ref q1r1, q1l1[3], q1l1[0], GetEndPoint(bottomCurves[2], 0), false, cornerToCenterOffsetX, middlePoint, length);
                XYZ p3 = GetPointOfWallEdge(app, ref selectedPoints, ref q1l2, ref q1r2, q1l2[3], q1l2[0], GetEndPoint(bottomCurves[3], 0), true, cornerToCenterOffsetX, middlePoint, length);

                // Straight walls become a closed quadrilateral p0→p1→p2→p3→p0, in that order.
                if ((wall.Location as LocationCurve).Curve is Autodesk.Revit.DB.Line)
                {
                    curves.Add(CreateLine(app, p0, p1));
                    curves.Add(CreateLine(app, p1, p2));
                    curves.Add(CreateLine(app, p2, p3));
                    curves.Add(CreateLine(app, p3, p0));
                }
                else
                {
                    Arc asArc = (wall.Location as LocationCurve).Curve as Arc;
                    if (asArc != null)
                    {
                        // Bottom curves 1 and 3 must be arcs, otherwise the casts give null and
                        // the later calls throw. Each arc is adjusted twice: arc1 to p1 and then
                        // p2, arc2 to p0 and then p3. Lines from one arc's end to the other's
                        // start close the outline.
                        Arc arc1 = bottomCurves[1] as Arc;
                        Arc arc2 = bottomCurves[3] as Arc;

                        arc1 = GetAdjustedArc(app, arc1, p1);
                        arc2 = GetAdjustedArc(app, arc2, p0);
                        arc1 = GetAdjustedArc(app, arc1, p2);
                        arc2 = GetAdjustedArc(app, arc2, p3);

                        // Connection lines
                        curves.Add(CreateLine(app, arc2.Evaluate(1, true), arc1.Evaluate(0, true)));
                        curves.Add(arc1);
                        curves.Add(CreateLine(app, arc1.Evaluate(1, true), arc2.Evaluate(0, true)));
                        curves.Add(arc2);
                    }
                }
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }

            return curves;
        }

        /// <summary>
        /// Get a curveloop following a wall
        /// </summary>
        /// <param name="app">Revit application instance</param>
        /// <param name="wall">Wall to be followed</param>
        /// <param name="elevation">Elevation used for flattening views</param>
        /// <returns>A curveloop following a wall</returns>
        public static CurveLoop GetCurveLoopFromWall(UIApplication app, Wall wall, double elevation = 0)
        {
            // Follows the same steps as GetWallSides but appends to a CurveLoop. CurveLoop.Append
            // throws if a piece does not continue from the previous end; the catch logs this and
            // returns the loop built so far. Changes to one method's corner logic need matching
            // changes in the other.
            CurveLoop loop = new CurveLoop();
            try
            {
                Autodesk.Revit.DB.Document doc = wall.Document;
                double offset = 0.32808398950131235;
                double sizeOffset = 0.32808398950131235;

                double width = GetWallWidth(app, wall, elevation);
                offset = 2.6246719160104988;
                sizeOffset = (width / 2) + 0.6561679790026247;

                double length = (wall.Location as LocationCurve).Curve.Length;
                if (length < 3.280839895013123)
                {
                    offset = width * 1.4;
                }
                double fix = 0.09842519685039369;


                if (width < fix * 2)
                {
                    fix = 0;
                }

                XYZ middlePoint = GetPoint2D(app, (wall.Location as LocationCurve).Curve.Evaluate(.5, true), elevation);

                XYZ wallOutside = app.Application.Create.NewXYZ(middlePoint.Add(wall.Orientation.Normalize().Multiply(3)));

                List<Line> q0l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, offset, sizeOffset, false, elevation, fix);
                List<Line> q0l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, offset, sizeOffset, true, elevation, fix);

                List<Line> q0r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, -offset, sizeOffset, false, elevation, fix);
                List<Line> q0r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 0, -offset, sizeOffset, true, elevation, fix);

                List<Line> q1l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, true, elevation, fix);
                List<Line> q1l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, false, elevation, fix);

                List<Line> q1r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, true, elevation, fix);
                List<Line> q1r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, false, elevation, fix);

                if ((wall.Location as LocationCurve).Curve as Arc != null)
                {
                    if (!isAlmostEqualIn3D(
                        q1l1[3].Direction.Negate(),
                        ((wall.Location as LocationCurve).Curve as Arc).Center.Subtract(
                            GetEndPoint(q1l1[3], 1)
                            ).Normalize(), 0.1))
                    {
                        q1l1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, false, elevation, fix);
                        q1l2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, offset, sizeOffset, true, elevation, fix);

                        q1r1 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, false, elevation, fix);
                        q1r2 = GetQuadAtWallCorner(app, (wall.Location as LocationCurve).Curve, 1, -offset, sizeOffset, true, elevation, fix);
                    }
                }

                List<Face> allFaces = GetFacesFromElement(app, wall);
                List<XYZ> allPoints = GetPointsFromFaces(app, allFaces);

                // Select unique points
                List<XYZ> selectedPoints = GetUniquePoints(allPoints, true, elevation);

                // Get a wall contour
                double cornerToCenterOffsetX = width / 2;

                var bottomCurves = GetBottomWallCurves(app, wall, elevation, width);

                XYZ p0 = GetPointOfWallEdge(app, ref selectedPoints, ref q0l1, ref q0r1, q0l1[3], q0l1[0], GetEndPoint(bottomCurves[0], 0), true, cornerToCenterOffsetX, middlePoint, length);
                XYZ p1 = GetPointOfWallEdge(app, ref selectedPoints, ref q0l2, ref q0r2, q0l2[3], q0l2[0], GetEndPoint(bottomCurves[1], 0), false, cornerToCenterOffsetX, middlePoint, length);
                XYZ p2 = GetPointOfWallEdge(app, ref selectedPoints, ref q1l1, ref q1r1, q1l1[3], q1l1[0], GetEndPoint(bottomCurves[2], 0), false, cornerToCenterOffsetX, middlePoint, length);
                XYZ p3 = GetPointOfWallEdge(app, ref selectedPoints, ref q1l2, ref q1r2, q1l2[3], q1l2[0], GetEndPoint(bottomCurves[3], 0), true, cornerToCenterOffsetX, middlePoint, length);

                // Uses an as-cast with a null test in place of the is check in GetWallSides; both
                // select straight walls the same way.
                if ((wall.Location as LocationCurve).Curve as Autodesk.Revit.DB.Line != null)
                {
                    loop.Append(CreateLine(app, p0, p1));
                    loop.Append(CreateLine(app, p1, p2));
                    loop.Append(CreateLine(app, p2, p3));
                    loop.Append(CreateLine(app, p3, p0));
                }
                else
                {
                    Arc asArc = (wall.Location as LocationCurve).Curve as Arc;
                    if (asArc != null)
                    {
                        Arc arc1 = bottomCurves[1] as Arc;
                        Arc arc2 = bottomCurves[3] as Arc;

                        arc1 = GetAdjustedArc(app, arc1, p1);
                        arc2 = GetAdjustedArc(app, arc2, p0);
                        arc1 = GetAdjustedArc(app, arc1, p2);
                        arc2 = GetAdjustedArc(app, arc2, p3);

                        // Connection lines
                        loop.Append(CreateLine(app, arc2.Evaluate(1, true), arc1.Evaluate(0, true)));
                        loop.Append(arc1);
                        loop.Append(CreateLine(app, arc1.Evaluate(1, true), arc2.Evaluate(0, true)));
                        loop.Append(arc2);
                        
                    }
                }
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }

            return loop;
        }

        /// <summary>
        /// Collects faces recursively into allFaces from three sources, in order: elements
        /// referenced by family-type parameters, sub-components of family instances, and the
        /// element's own geometry. Each recursive call adds one to depth.
        /// </summary>
        public static void GetFacesFromElement(Element element, Options options, ref List<Face> allFaces, ViewDetailLevel detailLevel, int depth, bool isSymbol, bool breakAfter)
        {
            Autodesk.Revit.DB.Document doc = element.Document;

            // Get nested parameters
            foreach (Parameter param in element.Parameters)
            {
                // Check the parameter is a nested family one
                if (param.Definition.ParameterType == ParameterType.FamilyType
                    && param.StorageType == StorageType.ElementId
                    && param.HasValue)
                {
                    // For each id within the id list
                    var id = param.AsElementId();
                    // Only parameters that hold a valid family-type element id are followed. The
                    // referenced element is walked with isSymbol true, so only geometry inside its
                    // geometry instances contributes.
                    if (id != ElementId.InvalidElementId)
                    {
                        Element e = doc.GetElement(id);
                        if (e != null)
                        {
                            GetFacesFromElement(e, options, ref allFaces, detailLevel, depth + 1, true, true);
                        }
                    }
                }
            }

            // Get sub elements
            var instance = element as FamilyInstance;
            // Sub-components of a family instance keep the caller's isSymbol setting.
            if (instance != null)
            {
                var sub = GetSubComponents(instance);
                if (sub != null)
                {
                    foreach (var component in sub)
                    {
                        GetFacesFromElement(component, options, ref allFaces, detailLevel, depth + 1, isSymbol, true);
                    }
                }
            }

            // Get geometry
            var geometry = element.get_Geometry(options);
            // get_Geometry can return null for the given options, in which case this element adds
            // nothing beyond its nested parts.
            if (geometry != null)
            {
                var ie = geometry.GetEnumerator();

                if (ie != null)
                {
                    while (ie.MoveNext())
                    {
                        var g = ie.Current;

                        // Find geometry
                        var geometryInstance = g as GeometryInstance;
                        // A geometry instance is expanded through GetInstanceGeometry. Its solids
                        // with at least one face, and its meshes, go to GetFaces; only the
                        // non-symbol branch guards against null results.
                        if (null != geometryInstance)
                        {

                            if (isSymbol)
                            {
                                foreach (var geometryObject in GetInstanceGeometry(geometryInstance.GetInstanceGeometry()))
                                {
                                    var asSolid = geometryObject as Solid;
                                    if (asSolid != null && asSolid.Faces.Size > 0)
                                    {
                                        GetFaces(asSolid, options, ref allFaces);
                                    }
                                    var asMesh = geometryObject as Mesh;
                                    if (asMesh != null)
                                    {
                                        GetFaces(asMesh, options, ref allFaces);
                                    }
                                }
                            }
                            else
                            {
                                // Geometry with transformation
                                var instanceGeometryElement = geometryInstance.GetInstanceGeometry();
                                if (instanceGeometryElement != null)
                                {
                                    var enumerable = GetInstanceGeometry(instanceGeometryElement);
                                    if (enumerable != null)
                                    {
                                        foreach (var geometryObject in enumerable)
                                        {
                                            var asSolid = geometryObject as Solid;
                                            if (asSolid != null && asSolid.Faces.Size > 0)
                                            {
                                                GetFaces(asSolid, options, ref allFaces);
                                            }
                                            var asMesh = geometryObject as Mesh;
                                            if (asMesh != null)
                                            {
                                                GetFaces(asMesh, options, ref allFaces);
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // Outside symbol mode, solids and meshes at the top level of the element's
                        // geometry are collected too. In symbol mode, only geometry reached
                        // through instances counts.
                        if (!isSymbol)
                        {
                            var asSolid = g as Solid;
                            if (asSolid != null && asSolid.Faces.Size > 0)
                            {
                                GetFaces(asSolid, options, ref allFaces);
                            }

                            var mesh = g as Mesh;
                            if (mesh != null)
                            {
                                GetFaces(mesh, options, ref allFaces);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Entry point: default geometry options, depth 0, non-symbol mode, and a new list that the
        /// recursive overload fills.
        /// </summary>
        public static List<Face> GetFacesFromElement(UIApplication app, Element element)
        {
            List<Face> allFaces = new List<Face>();
            var detailLevel = ViewDetailLevel.Undefined;
            var options = app.Application.Create.NewGeometryOptions();
            int depth = 0;
            bool isSymbol = false;
            bool breakAfter = false;

            GetFacesFromElement(element, options, ref allFaces, detailLevel, depth, isSymbol, breakAfter);
            return allFaces;
        }
        
        /// <summary>
        /// Returns a curve with the same shape and the opposite direction; app is not used.
        /// </summary>
        public static Curve CreateReversedCurve(UIApplication app, Curve orig)
        {
            return orig.CreateReversed();
        }      
    }

}
