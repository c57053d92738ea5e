/*
 * Static geometry helpers for a Revit add-in that work on curves, curve loops, walls and rooms.
 * They measure extents and centers, split curves at intersection points, rebuild the pieces as
 * lines or arcs, and test whether points lie inside a planar loop. IsInside is the core
 * containment test, an even-odd ray count over GetIntersectionResults, and isInRightArea feeds it
 * the rectangle built by GetRightArea. Points are compared by rounding coordinates to three
 * decimals, and positions on curves are handled as normalized parameters from 0 to 1, checked with
 * a 0.01 margin. Several methods log failures and return null or false instead of rethrowing.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Net.Sockets;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Axis-aligned bounding box of all curves. Each curve is tessellated into points, and the
        /// running minimum and maximum are kept per axis.
        /// </summary>
        public static void GetExtends(UIApplication app, CurveArray ca, out XYZ min, out XYZ max)
        {
            // With an empty array these start values are returned unchanged, so min comes back as
            // (1000000, 1000000, 1000000) and max as (-1000000, -1000000, -1000000).
            double xMin = 1000000, xMax = -1000000, yMin = 1000000, yMax = -1000000, zMin = 1000000, zMax = -1000000;

            List<XYZ> pts = new List<XYZ>();

            foreach (Curve c in ca)
            {
                IList<XYZ> tessellated = c.Tessellate();
                foreach (XYZ p in tessellated)
                    pts.Add(p);
            }

            foreach (XYZ pt in pts)
            {
                if (pt.X < xMin)
                    xMin = pt.X;
                if (pt.X > xMax)
                    xMax = pt.X;
                if (pt.Y < yMin)
                    yMin = pt.Y;
                if (pt.Y > yMax)
                    yMax = pt.Y;
                if (pt.Z < zMin)
                    zMin = pt.Z;
                if (pt.Z > zMax)
                    zMax = pt.Z;
            }

            min = app.Application.Create.NewXYZ(xMin, yMin, zMin);
            max = app.Application.Create.NewXYZ(xMax, yMax, zMax);
        }

        /// <summary>
        /// Flattens every edge of every loop of the face into one array, loop after loop, so the
        /// boundaries between loops are not kept. With sort true each edge goes through
        /// AsCurveFollowingFace, which orients it along the face; otherwise AsCurve is used. A null
        /// face gives an empty array.
        /// </summary>
        public static CurveArray GetCurvesFromFace(UIApplication app, Face face, bool sort = false)
        {
            CurveArray ca = new CurveArray();

            if (face != null)
            {
                foreach (EdgeArray loop in face.EdgeLoops)
                {
                    for (int i = 0; i < loop.Size; i++)
                    {
                        if (sort)
                            ca.Append(loop[i].AsCurveFollowingFace(face));
                        else
                            ca.Append(loop[i].AsCurve());
                    }
                }
            }

            return ca;
        }

        /// <summary>
        /// Copies the list into a CurveArray so both overloads share one computation.
        /// </summary>
        public static XYZ GetCenter(UIApplication app, List<Curve> curves) 
        {
            CurveArray e = new CurveArray();
            foreach (Curve c in curves)
                e.Append(c);

            return GetCenter(app, e);

        }
        /// <summary>
        /// The center is the middle of the bounding box of each curve's start, middle and end
        /// point, not a centroid. Example: a square loop from (0,0,0) to (10,10,0) gives a box of
        /// 0..10 on X and Y, so the center is (5,5,0). An empty loop keeps the ±100000 start values
        /// and yields (0,0,0).
        /// </summary>
        public static XYZ GetCenter(UIApplication app, CurveArray ring)
        {
            List<XYZ> pts = new List<XYZ>();

            foreach (Curve c in ring)
            {
                pts.Add(c.Evaluate(0, true));
                pts.Add(c.Evaluate(0.5, true));
                pts.Add(c.Evaluate(1, true));
            }

            double xMin = 100000, yMin = 100000, zMin = 100000, xMax = -100000, yMax = -100000, zMax = -100000;

            foreach (XYZ pt in pts)
            {
                xMin = Math.Min(xMin, pt.X);
                yMin = Math.Min(yMin, pt.Y);
                zMin = Math.Min(zMin, pt.Z);

                xMax = Math.Max(xMax, pt.X);
                yMax = Math.Max(yMax, pt.Y);
                zMax = Math.Max(zMax, pt.Z);
            }

            XYZ center2 = app.Application.Create.NewXYZ(xMin + (xMax - xMin) / 2, yMin + (yMax - yMin) / 2, zMin + (zMax - zMin) / 2);
            return center2;
        }

        /// <summary>
        /// Returns true when the wall's Orientation points into the given room. Five points along
        /// the wall, at parameters 0, 0.2, 0.4, 0.6 and 0.8 and at the Z of pointInRoom, are pushed
        /// by amount along the current direction and looked up for a room. The first sample that
        /// misses the room switches the direction to the negated orientation, and it stays
        /// switched. The result is therefore true only if every sample was found in the room. Any
        /// exception is logged and gives false.
        /// </summary>
        public static bool IsRoomLocationInWallsOrientationDirection(UIApplication app, XYZ pointInRoom, Room room, Wall wall, double amount)
        {
            try
            {
                int partsCount = 5; // liczba punktów kontrolnych
                XYZ orientationToBeReturned = wall.Orientation;

                List<Room> rms = new List<Room>();

                for (int i = 0; i < partsCount; i++)
                {
                    // The step is computed in float, so values such as 0.2 are approximate; the
                    // clamp keeps param at most 1.
                    double param = i * (1f / partsCount);

                    if (param > 1)
                        param = 1;

                    XYZ wp = GetWallLocationPoint(app, wall, pointInRoom.Z, param);
                    
                    XYZ pointMoved = GetMovedPoint(app, wp, orientationToBeReturned, amount);
                    
                    Room roomMoved = GetRoomAtPoint(app, app.ActiveUIDocument.Document, pointMoved);

                    if (roomMoved == null || roomMoved.Id.IntegerValue != room.Id.IntegerValue)
                        orientationToBeReturned = app.Application.Create.NewXYZ(wall.Orientation.Negate());
                }

                return isAlmostEqualIn3D(wall.Orientation, orientationToBeReturned);
            }
            catch (Exception e)
            {
                Log("Error", e);

                return false;
            }
        }

        /// <summary>
        /// If the material's StructuralAssetId is invalid or null, the parameter is read from the
        /// material itself. Otherwise it is read from the element behind that id, looked up through
        /// GetElement.
        /// </summary>
        public static Parameter GetParameterFromMaterialOrFromItsAspect(Material material, string paramName)
        {
            Document doc = material.Document;
            Parameter para = null;

            ElementId id = material.StructuralAssetId;

            if (id == ElementId.InvalidElementId || id == null)
                para = material.get_Parameter(paramName);
            else
            {
                Element aspect = GetElement(doc, material.StructuralAssetId);
                para = aspect.get_Parameter(paramName);
            }

            return para;
        }

        /// <summary>
        /// Twenty-five samples along the wall, at parameters 0, 0.04 … 0.96, are offset by amount
        /// along wall.Orientation, and the distinct ids of the rooms found there are collected. If
        /// the given room is not among them, the negated orientation is returned; otherwise the
        /// orientation itself is returned. An exception is logged and gives null.
        /// </summary>
        public static XYZ GetWallVectorInRoomDirection(UIApplication app, XYZ pointInRoom, Room room, Wall wall, double amount) // do już istniejącej metody IsRoomLocationInWallsOrientationDirection
        {
            try
            {
                int partsCount = 25; // liczba punktów kontrolnych
                XYZ orientationToBeReturned = wall.Orientation;

                List<int> ids = new List<int>();

                for (int i = 0; i < partsCount; i++)
                {
                    double param = i * (1f / partsCount);

                    if (param > 1)
                        param = 1;

                    XYZ wallPoint = GetWallLocationPoint(app, wall, pointInRoom.Z, param);
                    // orientationToBeReturned does not change inside the loop, so every sample is
                    // offset the same way.
                    XYZ pointMoved = GetMovedPoint(app, wallPoint, orientationToBeReturned, amount);
                    Room roomMoved = GetRoomAtPoint(app, app.ActiveUIDocument.Document, pointMoved);

                    if (roomMoved != null)
                    {
                        if (!ids.Contains(roomMoved.Id.IntegerValue))
                            ids.Add(roomMoved.Id.IntegerValue);
                    }
                }

                // One hit in the room among the 25 samples is enough to keep the wall's own
                // orientation.
                if (!ids.Contains(room.Id.IntegerValue))
                    orientationToBeReturned = app.Application.Create.NewXYZ(wall.Orientation.Negate());

                return orientationToBeReturned;
            }
            catch (Exception e)
            {
                Log("Error", e);

                return null;
            }
        }

        /// <summary>
        /// Only the curve's midpoint, at normalized parameter 0.5, is tested.
        /// </summary>
        public static bool IsInsideMiddle(UIApplication app, Curve inputCurve, CurveArray polygon)
        {
            XYZ middlePoint = inputCurve.Evaluate(0.5, true);
            return IsInside(app, middlePoint, polygon, true);
        }

        /// <summary>
        /// Points are sorted by distance from the line's point at parameter 0; hits at distances 7,
        /// 2 and 4 come out as 2, 4, 7. A point equal to one already kept after three-decimal
        /// rounding is then dropped. With addEndPoints the line's two ends join the list before
        /// sorting, so the start point, at distance 0, sorts first.
        /// </summary>
        public static List<XYZ> GetIntersectionResultsSorted(UIApplication app, CurveArray curves, Curve line, bool addEndPoints) // metoda wyznaczająca konkretne miejsca przecięcia i zwracająca je w szeregu
        {
            XYZ sortingReferencePoint = app.Application.Create.NewXYZ(line.Evaluate(0, true));

            List<XYZ> points = GetIntersectionResults(curves, line);
            List<XYZ> addedAlready = new List<XYZ>();

            if (addEndPoints)
            {
                points.Add(sortingReferencePoint);
                points.Add(GetEndPoint(line, 1));
            }

            points.Sort(delegate (XYZ p1, XYZ p2)  
            {
                return p1.DistanceTo(sortingReferencePoint).CompareTo
                            (p2.DistanceTo(sortingReferencePoint));
            });

            foreach (XYZ p in points)
            {
                // Because the list is already sorted, the nearer of two near-equal points is the
                // one kept.
                if (!ContainsCirca(ref addedAlready, p))
                    addedAlready.Add(p);
            }

            return addedAlready;
        }

        /// <summary>
        /// Two points match when X, Y and Z each agree after Math.Round to 3 decimals. This is
        /// rounding, not a distance threshold: 1.0004 and 1.0001 both round to 1.000 and match,
        /// while 1.0004 and 1.0006 round to 1.000 and 1.001 and do not.
        /// </summary>
        public static bool AlmostEqual(XYZ p1, XYZ p2)
        {
            int roundedDigits = 3;
            return Math.Round(p1.X, roundedDigits) == Math.Round(p2.X, roundedDigits) && Math.Round(p1.Y, roundedDigits) == Math.Round(p2.Y, roundedDigits) && Math.Round(p1.Z, roundedDigits) == Math.Round(p2.Z, roundedDigits);
        }

        /// <summary>
        /// Linear scan that stops at the first point matched by the AlmostEqual overload taking
        /// tolerance.
        /// </summary>
        public static bool ContainsCirca(ref List<XYZ> points, XYZ inputPoint, double tolerance)
        {
            foreach (XYZ p in points)
            {
                if (AlmostEqual(p, inputPoint, tolerance))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Same scan using the three-decimal AlmostEqual; an empty list gives false.
        /// </summary>
        public static bool ContainsCirca(ref List<XYZ> points, XYZ inputPoint)
        {
            foreach (XYZ p in points)
            {
                if (AlmostEqual(p, inputPoint))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the piece of c between limit1 and limit2, rebuilt through GetCurveFromPoints as
        /// a line or an arc. If the limits already match c's ends, in either order, c itself is
        /// returned. Otherwise both points are projected to normalized parameters, and the piece is
        /// rebuilt from points at its start, middle and end parameter. If neither parameter is
        /// usable, null is returned.
        /// </summary>
        public static Curve GetCurvePart(UIApplication app, Curve c, XYZ limit1, XYZ limit2)
        {
            XYZ end1 = GetEndPoint(c, 0);
            XYZ end2 = GetEndPoint(c, 1);

            if ((AlmostEqual(end1, limit1) && AlmostEqual(end2, limit2)) || (AlmostEqual(end1, limit2) && AlmostEqual(end2, limit1)))
                return c;
            
            double evalParam1 = GetEvalParam(c, limit1);
            double evalParam2 = GetEvalParam(c, limit2);

            // evalParam1 is only raised to 0 and evalParam2 only lowered to 1. A failed projection
            // of limit1, which returns -1000, therefore becomes 0 and counts as the curve's start.
            if (evalParam1 < 0)
                evalParam1 = 0;
            if (evalParam2 > 1)
                evalParam2 = 1;

            // After clamping, evalParam2 can be out of range here only below -0.01, such as the
            // -1000 sentinel. The piece then runs from evalParam1 to the end at 1; evalParam1 0.3
            // gives points at 0.3, 0.65 and 1.
            if (IsInLimits(evalParam1) && !IsInLimits(evalParam2)) 
            {
                double newEvalParam = (evalParam1 + 1) / 2;

                XYZ p1 = c.Evaluate(evalParam1, true);
                XYZ p2 = c.Evaluate(newEvalParam, true);
                XYZ p3 = c.Evaluate(1.0, true);

                return GetCurveFromPoints(app, p1, p2, p3);
            }
            else if (!IsInLimits(evalParam1) && IsInLimits(evalParam2))
            {
                double newEvalParam = (0 + evalParam2) / 2;

                XYZ p1 = c.Evaluate(0.0, true);
                XYZ p2 = c.Evaluate(newEvalParam, true);
                XYZ p3 = c.Evaluate(evalParam2, true);
                return GetCurveFromPoints(app, p1, p2, p3);
            }
            else if (IsInLimits(evalParam1) && IsInLimits(evalParam2)) 
            {
                try
                {
                    double newEvalParam = (evalParam1 + evalParam2) / 2;
                    
                    XYZ p1 = c.Evaluate(evalParam1, true);
                    XYZ p2 = c.Evaluate(newEvalParam, true);
                    XYZ p3 = c.Evaluate(evalParam2, true);

                    return GetCurveFromPoints(app, p1, p2, p3);
                }
                catch (Exception e)
                {
                    Log("GetCurvePart", e);

                    return null;
                }
            }
            else
                return null;
        }

        /// <summary>
        /// Projects the point onto c and converts the raw parameter to the normalized 0..1 range.
        /// The value -1000 signals that no projection was found and always fails IsInLimits.
        /// </summary>
        public static double GetEvalParam(Curve c, XYZ pointOnCurve)
        {
            IntersectionResult r = c.Project(pointOnCurve);
            if(r != null)
                return c.ComputeNormalizedParameter(r.Parameter);

            return -1000;

        }

        /// <summary>
        /// Same splitting as the four-argument GetCurvePart, but without the end-point shortcut and
        /// without clamping the parameters first.
        /// </summary>
        public static Curve GetCurvePart(UIApplication app, Curve c, XYZ limit1, XYZ limit2, int index, int sum) // limit1 - punkt pozyskany z metody GetIntersctionResult
        {
            XYZ end1 = GetEndPoint(c, 0);
            XYZ end2 = GetEndPoint(c, 1);

            double evalParam1 = GetEvalParam(c, limit1);
            double evalParam2 = GetEvalParam(c, limit2);

            if (IsInLimits(evalParam1) && !IsInLimits(evalParam2))
            {
                double newEvalParam = (evalParam1 + 1) / 2;

                XYZ p1 = c.Evaluate(evalParam1, true);
                XYZ p2 = c.Evaluate(newEvalParam, true);
                XYZ p3 = c.Evaluate(1.0, true);

                return GetCurveFromPoints(app, p1, p2, p3);
            }
            else if (!IsInLimits(evalParam1) && IsInLimits(evalParam2))
            {
                double newEvalParam = (0 + evalParam2) / 2;

                XYZ p1 = c.Evaluate(0.0, true);
                XYZ p2 = c.Evaluate(newEvalParam, true);
                XYZ p3 = c.Evaluate(evalParam2, true);
                return GetCurveFromPoints(app, p1, p2, p3);
            }
            else if (IsInLimits(evalParam1) && IsInLimits(evalParam2))
            {
                try
                {
                    double newEvalParam = (evalParam1 + evalParam2) / 2;

                    XYZ p1 = c.Evaluate(evalParam1, true);
                    XYZ p2 = c.Evaluate(newEvalParam, true);
                    XYZ p3 = c.Evaluate(evalParam2, true);
                    return GetCurveFromPoints(app, p1, p2, p3);
                }
                catch (Exception e)
                {
                    Log("Error", e);

                    return null;
                }
            }
            else
                return null;
        }

        /// <summary>
        /// Builds a line when middle lies on the chord from start to end, and an arc through all
        /// three points otherwise. Example: (0,0,0), (5,0,0), (10,0,0) is at zero distance from the
        /// chord and gives a line, while (0,0,0), (5,5,0), (10,0,0) gives an arc. Errors are logged
        /// and give null.
        /// </summary>
        public static Curve GetCurveFromPoints(UIApplication app, XYZ start, XYZ middle, XYZ end)
        {
            try
            {
                Line l = CreateLine(app, start, end);
                List<XYZ> pts = new List<XYZ>();
            
                pts.Add(start);
                if (!isAlmostEqual(l.Distance(middle), 0d))
                    pts.Add(middle);
                pts.Add(end);

                if (pts.Count == 2)
                {

                    Line ret = CreateLine(app, pts[0], pts[1]);
                    return ret;
                }
                else if (pts.Count == 3)
                {
                    // CreateArc receives the two ends first and the middle point last.
                    Arc ret = CreateArc(app, pts[0], pts[2], pts[1]);
                    return ret;
                }
                else
                    return null;
            }
            catch (Exception e)
            {
                Log("Error", e);

                return null;
            }
        }

        /// <summary>
        /// Accepts normalized parameters from -0.01 to 1.01, so points projected slightly past a
        /// curve's ends still count as on it.
        /// </summary>
        public static bool IsInLimits(double value)
        {
            double margin = 0.01;
            return value >= -margin && value <= 1 + margin;
        }

        /// <summary>
        /// Cuts c between each pair of neighbouring points, so n points give up to n - 1 pieces;
        /// points at parameters 0, 0.3 and 1 give pieces 0–0.3 and 0.3–1. It expects the points in
        /// order along c, as GetIntersectionResultsSorted returns them. Pieces that come back null
        /// or throw are skipped, and if none remain the whole curve is returned, so the list is
        /// never empty.
        /// </summary>
        public static List<Curve> GetCurvesBetweenAllIntersectionPoints(UIApplication app, ref List<XYZ> sortedPointsOnLine, Curve c)
        {
            List<Curve> crvs = new List<Curve>();

            if (sortedPointsOnLine.Count > 1)
            {
                for (int j = 1; j < sortedPointsOnLine.Count; j++)
                {
                    try
                    {
                        Curve resultPart = GetCurvePart(app, c, sortedPointsOnLine[j - 1], sortedPointsOnLine[j]);

                        if (resultPart != null)
                            crvs.Add(resultPart);
                    }
                    catch (Exception e)
                    {
                        Log("Error", e);
                    }
                }
            }

            if (crvs.Count == 0)
                crvs.Add(c);

            return crvs;
        }

        /// <summary>
        /// True only if both ends and the midpoint are inside the loop; points between these
        /// samples are not checked.
        /// </summary>
        public static bool IsInsideCompletely(UIApplication app, Curve c, CurveArray boundary)
        {

            bool point1 = IsInside(app, GetEndPoint(c, 0), boundary);
            bool point2 = IsInside(app, c.Evaluate(0.5, true), boundary);
            bool point3 = IsInside(app, GetEndPoint(c, 1), boundary);

            return point1 && point2 && point3;
        }

        /// <summary>
        /// Same test, but the middle sample is taken at normalized parameter val instead of 0.5.
        /// </summary>
        public static bool IsInsideCompletely(UIApplication app, Curve c, CurveArray boundary, double val)
        {

            bool point1 = IsInside(app, GetEndPoint(c, 0), boundary);
            bool point2 = IsInside(app, c.Evaluate(val, true), boundary);
            bool point3 = IsInside(app, GetEndPoint(c, 1), boundary);

            return point1 && point2 && point3;
        }

        /// <summary>
        /// A plane is made from the loop, and eight rays of length 5000 are cast from the point.
        /// Four run along ±YVec and ±XVec of that plane. The other four are the same rays
        /// transformed by transf, built from the point, the plane normal and π/4. Example: for a
        /// point inside a square, a ray along +X crosses one edge, an odd count, so the result is
        /// true; for a point outside, each ray crosses 0 or 2 edges. Any exception gives false.
        /// </summary>
        public static bool IsInside(UIApplication app, XYZ point, CurveArray curves) // metoda rzutuje poprzez wyliczenie liczby przecięć lini i zwraca marker czy punkt jest wewnątrz przekazanej pętli
        {
            try
            {
                Plane plane = app.Application.Create.NewPlane(curves);

                int extensionLength = 5000;

                XYZ end2 = app.Application.Create.NewXYZ(point.Add(plane.Normal.Multiply(100)));
                XYZ end1 = app.Application.Create.NewXYZ(point);

                double angle = Math.PI / 4;
                Transform transf = PXTransform.get_Rotation(end1, plane.Normal, angle);
                
                Line tempPerpYVecLine1 = app.Application.Create.NewLineBound(end1, end1.Add(plane.YVec.Multiply(extensionLength)));
                Line tempPerpYVecLine2 = app.Application.Create.NewLineBound(end1, end1.Add(plane.YVec.Multiply(extensionLength * (-1))));
                Line tempPerpXVecLine1 = app.Application.Create.NewLineBound(end1, end1.Add(plane.XVec.Multiply(extensionLength)));
                Line tempPerpXVecLine2 = app.Application.Create.NewLineBound(end1, end1.Add(plane.XVec.Multiply(extensionLength * (-1))));

                Line transformedXLine1 = tempPerpYVecLine1.get_Transformed(transf) as Line;
                Line transformedXLine2 = tempPerpYVecLine2.get_Transformed(transf) as Line;
                Line transformedYLine3 = tempPerpXVecLine1.get_Transformed(transf) as Line;
                Line transformedYLine4 = tempPerpXVecLine2.get_Transformed(transf) as Line;

                List<XYZ> pts = GetIntersectionResults(curves, tempPerpYVecLine1);
                List<XYZ> pts2 = GetIntersectionResults(curves, tempPerpYVecLine2);
                List<XYZ> pts3 = GetIntersectionResults(curves, tempPerpXVecLine1);
                List<XYZ> pts4 = GetIntersectionResults(curves, tempPerpXVecLine2);

                List<XYZ> pts5 = GetIntersectionResults(curves, transformedXLine1);
                List<XYZ> pts6 = GetIntersectionResults(curves, transformedXLine2);
                List<XYZ> pts7 = GetIntersectionResults(curves, transformedYLine3);
                List<XYZ> pts8 = GetIntersectionResults(curves, transformedYLine4);

                // One ray with an odd, nonzero count is enough for the point to count as inside.
                if ((pts.Count > 0 && pts.Count % 2 != 0) || (pts5.Count > 0 && pts5.Count % 2 != 0) ||
                    (pts2.Count > 0 && pts2.Count % 2 != 0) || (pts6.Count > 0 && pts6.Count % 2 != 0) ||
                    (pts3.Count > 0 && pts3.Count % 2 != 0) || (pts7.Count > 0 && pts7.Count % 2 != 0) ||
                    (pts4.Count > 0 && pts4.Count % 2 != 0) || pts8.Count > 0 && pts8.Count % 2 != 0)
                    return true;

                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Compares every end point of each curve in ring1 with every end point of each curve in
        /// ring2, and returns a line between the closest pair. Only pairs closer than 1000 are
        /// considered, so if there are none, or either ring is empty, null is returned. Because the
        /// test is strictly less-than, ties keep the first pair found.
        /// </summary>
        public static Autodesk.Revit.DB.Line GetNearestLine(UIApplication app, Autodesk.Revit.DB.CurveArray ring1, Autodesk.Revit.DB.CurveArray ring2)
        {
            double minimum = 1000d;
            XYZ point1 = null;
            XYZ point2 = null;

            foreach (Autodesk.Revit.DB.Curve point in ring1)
            {
                XYZ endPoint1 = GetEndPoint(point, 0);
                XYZ endPoint2 = GetEndPoint(point, 1);

                foreach (Autodesk.Revit.DB.Curve secondPoint in ring2)
                {
                    XYZ endPointSecond1 = GetEndPoint(secondPoint, 0);
                    XYZ endPointSecond2 = GetEndPoint(secondPoint, 1);

                    if (endPoint1.DistanceTo(endPointSecond1) < minimum)
                    {
                        minimum = endPoint1.DistanceTo(endPointSecond1);
                        point1 = app.Application.Create.NewXYZ(endPoint1);
                        point2 = app.Application.Create.NewXYZ(endPointSecond1);
                    }

                    if (endPoint2.DistanceTo(endPointSecond1) < minimum)
                    {
                        minimum = endPoint2.DistanceTo(endPointSecond1);
                        point1 = app.Application.Create.NewXYZ(endPoint2);
                        point2 = app.Application.Create.NewXYZ(endPointSecond1);
                    }

                    if (endPoint1.DistanceTo(endPointSecond2) < minimum)
                    {
                        minimum = endPoint1.DistanceTo(endPointSecond2);
                        point1 = app.Application.Create.NewXYZ(endPoint1);
                        point2 = app.Application.Create.NewXYZ(endPointSecond2);
                    }

                    if (endPoint2.DistanceTo(endPointSecond2) < minimum)
                    {
                        minimum = endPoint2.DistanceTo(endPointSecond2);
                        point1 = app.Application.Create.NewXYZ(endPoint2);
                        point2 = app.Application.Create.NewXYZ(endPointSecond2);
                    }
                }
            }

            if (point1 != null && point2 != null)
                return CreateLine(app, point1, point2);

            return null;
        }

        /// <summary>
        /// GetMiniWindows turns the curves into a set of rings. The ring at the index given by
        /// GetMaximumRingIndex is the starting polygon. Every other ring is fused into it in turn
        /// with GetFusionedPolygon, each fusion building on the previous result.
        /// </summary>
        public static Autodesk.Revit.DB.CurveArray GetPolygonWithConnectedHoles(UIApplication app, Document doc, ref List<Curve> ungroupedCurves)
        {
            Autodesk.Revit.DB.CurveArrArray miniWindows = GetMiniWindows(app, ref ungroupedCurves);

            int maximumRingIndex = GetMaximumRingIndex(ref miniWindows);

            int index = 0;
            Autodesk.Revit.DB.CurveArray ca = miniWindows[maximumRingIndex];

            foreach (Autodesk.Revit.DB.CurveArray subCA in miniWindows)
            {
                if (index != maximumRingIndex)
                    ca = GetFusionedPolygon(app, ca, subCA);

                index++;
            }

            return ca;
        }

        /// <summary>
        /// Euclidean distance; (0,0,0) to (3,4,0) gives 5.
        /// </summary>
        public static double FindDistance(XYZ first, XYZ second)
        {
            double px = first.X - second.X;
            double py = first.Y - second.Y;
            double pz = first.Z - second.Z;

            return Math.Sqrt(px * px + py * py + pz * pz);
        }

        /// <summary>
        /// Unit vector from first to second; (0,0,0) to (3,4,0) gives (0.6, 0.8, 0). Coincident
        /// points make D zero, and the 0/0 divisions give NaN components.
        /// </summary>
        public static XYZ FindDirection(XYZ first, XYZ second)
        {
            double dx = second.X - first.X;
            double dy = second.Y - first.Y;
            double dz = second.Z - first.Z;

            double D = FindDistance(first, second);

            XYZ direction = new XYZ(dx / D, dy / D, dz / D);

            return direction;
        }

        /// <summary>
        /// Builds a closed rectangle beside the wall's location line, flattened to zElevation. One
        /// side is the line lengthened by GetElongatedLine with 1000; the rectangle extends 1000
        /// from it along FindRightDirection of the line's direction. The edges run end 0 → end 1 →
        /// end 1 offset → end 0 offset → end 0, so each edge starts where the previous one ends and
        /// the loop closes.
        /// </summary>
        public static Autodesk.Revit.DB.CurveArray GetRightArea(UIApplication app, Wall wall, double zElevation)
        {
            Autodesk.Revit.DB.CurveArray ca = new Autodesk.Revit.DB.CurveArray();

            // The wall's Location is cast to LocationCurve, so the wall is expected to have one.
            LocationCurve lc = wall.Location as LocationCurve;
            Curve hostCurve = lc.Curve;


            // Only X and Y of the ends are kept, and Z is replaced, so the loop lies in a
            // horizontal plane at zElevation.
            XYZ ep1 = app.Application.Create.NewXYZ(hostCurve.GetEndPoint(0).X, hostCurve.GetEndPoint(0).Y, zElevation);
            XYZ ep2 = app.Application.Create.NewXYZ(hostCurve.GetEndPoint(1).X, hostCurve.GetEndPoint(1).Y, zElevation);

            Line l = app.Application.Create.NewLineBound(ep1, ep2);

            Curve l2 = GetElongatedLine(app, 1000, l);

            XYZ rightDirection = FindRightDirection(app, FindDirection(ep1, ep2));

            XYZ currPoint = l2.GetEndPoint(0);
            XYZ secondCurrPoint = l2.GetEndPoint(1);

            XYZ secondCurrPoint2 = app.Application.Create.NewXYZ(secondCurrPoint.Add(rightDirection.Multiply(1000)));
            XYZ currPoint2 = app.Application.Create.NewXYZ(currPoint.Add(rightDirection.Multiply(1000)));

            Line ln2 = CreateLine(app, secondCurrPoint, secondCurrPoint2);
            Line ln3 = CreateLine(app, secondCurrPoint2, currPoint2);
            Line ln4 = CreateLine(app, currPoint2, currPoint);

            ca.Append(l2);
            ca.Append(ln2);
            ca.Append(ln3);
            ca.Append(ln4);


            return ca;
        }

        /// <summary>
        /// Same rectangle built from any curve's two ends; only the ends are used, so an arc is
        /// treated as its chord.
        /// </summary>
        public static Autodesk.Revit.DB.CurveArray GetRightArea(UIApplication app, Curve locationCurve, double zElevation)
        {
            Autodesk.Revit.DB.CurveArray ca = new Autodesk.Revit.DB.CurveArray();

            XYZ ep1 = app.Application.Create.NewXYZ(locationCurve.GetEndPoint(0).X, locationCurve.GetEndPoint(0).Y, zElevation);
            XYZ ep2 = app.Application.Create.NewXYZ(locationCurve.GetEndPoint(1).X, locationCurve.GetEndPoint(1).Y, zElevation);

            Line l = app.Application.Create.NewLineBound(ep1, ep2);

            Curve l2 = GetElongatedLine(app, 1000, l);

            XYZ rightDirection = FindRightDirection(app, FindDirection(ep1, ep2));

            XYZ currPoint = l2.GetEndPoint(0);
            XYZ secondCurrPoint = l2.GetEndPoint(1);

            XYZ secondCurrPoint2 = app.Application.Create.NewXYZ(secondCurrPoint.Add(rightDirection.Multiply(1000)));
            XYZ currPoint2 = app.Application.Create.NewXYZ(currPoint.Add(rightDirection.Multiply(1000)));

            Line ln2 = CreateLine(app, secondCurrPoint, secondCurrPoint2);
            Line ln3 = CreateLine(app, secondCurrPoint2, currPoint2);
            Line ln4 = CreateLine(app, currPoint2, currPoint);

            ca.Append(l2);
            ca.Append(ln2);
            ca.Append(ln3);
            ca.Append(ln4);

            return ca;
        }

        /// <summary>
        /// The region is built at the point's own Z so the point and the loop share a plane. The
        /// result is true when the point lies on FindRightDirection's side of the line, within the
        /// 1000 offset.
        /// </summary>
        public static bool isInRightArea(UIApplication app, Line locationCurve, XYZ point)
        {
            Autodesk.Revit.DB.CurveArray farea = GetRightArea(app, locationCurve, point.Z);

            return IsInside(app, point, farea);
        }

        /// <summary>
        /// Tests whether the arc's midpoint lies in the region on FindRightDirection's side of the
        /// chord from the arc's start to its end, which tells the side toward which the arc bulges.
        /// </summary>
        public static bool isRightCurve(UIApplication app, Arc arc)
        {
            XYZ start = arc.Evaluate(0, true);
            XYZ end = arc.Evaluate(1, true);
            XYZ middle = arc.Evaluate(0.5, true);

            Line l = CreateLine(app, start, end);
            XYZ newMiddle = l.Evaluate(0.5, true);

            return isInRightArea(app, l, middle);
        }
    }
}
