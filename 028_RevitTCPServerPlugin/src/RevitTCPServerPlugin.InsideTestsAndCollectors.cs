/*
 * Static helpers on the plugin class for two jobs: testing whether a point lies inside a closed
 * boundary of Revit curves, and collecting document elements by class and category. The point
 * tests cast straight lines from the point across the boundary and use GetIntersectionResults to
 * count how many curves each line crosses, where an odd count means the point is inside. The
 * flattened test first finds a point in the boundary's bounding rectangle through GetExtends, two
 * triangles and GetIntersectionPoint. For element collection, GetEquivalentType maps a requested
 * class to one that FilteredElementCollector.OfClass is given, and GetElements then keeps only
 * instances of the exact requested runtime type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using System.Net.Sockets;
using System.Collections;
using System.Xml.Serialization;
using System.Data;
using Autodesk.Revit.DB.Events;
using System.Windows;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;

using Autodesk.Revit.DB.Architecture;

namespace RevitTCPServerPlugin
{   
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Builds the plane of the curves, then makes eight lines from the point, each 5000 units
        /// long: along plus and minus YVec and XVec, plus copies of the two Y lines and the two X
        /// lines passed through the transform from GetRotation. Returns true as soon as any one
        /// line crosses the curves an odd number of times. For example, a point inside a square
        /// gets one hit on a plus-X line, so the result is true. Any exception, including one from
        /// NewPlane or from a null line, is logged and gives false.
        /// </summary>
        public static bool IsInside(UIApplication app, XYZ point, ref CurveArray curves)
        {
            try
            {
                Plane plane = app.Application.Create.NewPlane(curves);                
                // Length of each cast line in model units; boundary parts farther than 5000 from
                // the point are never hit and do not count.
                double mult = 5000;
                var near_p = app.Application.Create.NewXYZ(point.Add(plane.Normal.Multiply(100)));
                var p = app.Application.Create.NewXYZ(point);
                // Angle of 45 degrees in radians, passed to GetRotation together with the point
                // and the plane normal.
                double delta = Math.PI / 4;

                // One transform is shared by all four transformed lines, so the diagonal set is
                // built from the same point and angle.
                Transform transform = GetRotation(p, plane.Normal, delta);

                //cross
                //|
                Line dirY = CreateLine(app, p, p.Add(plane.YVec.Multiply(mult)));
                Line dirY_ = CreateLine(app, p, p.Add(plane.YVec.Multiply(-mult)));

                //--
                Line dirX = CreateLine(app, p, p.Add(plane.XVec.Multiply(mult)));
                Line dirX_ = CreateLine(app, p, p.Add(plane.XVec.Multiply(-mult)));

                // The `as Line` cast yields null if the transformed curve is not a Line;
                // line.Intersect on null then throws, and the catch below returns false.
                Line dirXs = GetTransformed(dirY, transform) as Line;
                Line dirXs_ = GetTransformed(dirY_, transform) as Line;

                Line dirYs = GetTransformed(dirX, transform) as Line;
                Line dirYs_ = GetTransformed(dirX_, transform) as Line;

                // Each list holds the hit points of one line against every boundary curve; only
                // its Count is used below.
                List<XYZ> intersectDirY = GetIntersectionResults(curves, dirY);
                List<XYZ> intersectDirY_ = GetIntersectionResults(curves, dirY_);

                List<XYZ> intersectDirX = GetIntersectionResults(curves, dirX);
                List<XYZ> intersectDirX_ = GetIntersectionResults(curves, dirX_);

                List<XYZ> intersectDirXs = GetIntersectionResults(curves, dirXs);
                List<XYZ> intersectDirXs_ = GetIntersectionResults(curves, dirXs_);

                List<XYZ> intersectDirYs = GetIntersectionResults(curves, dirYs);
                List<XYZ> intersectDirYs_ = GetIntersectionResults(curves, dirYs_);

                // A zero count is already even, so a line that misses the boundary can never make
                // the result true on its own. One odd count among the eight is enough.
                if ( (intersectDirY.Count > 0 && intersectDirY.Count % 2 != 0) ||
                    (intersectDirXs.Count > 0 && intersectDirXs.Count % 2 != 0) ||
                    (intersectDirY_.Count > 0 && intersectDirY_.Count % 2 != 0) ||
                    (intersectDirXs_.Count > 0 && intersectDirXs_.Count % 2 != 0) ||
                    (intersectDirX.Count > 0 && intersectDirX.Count % 2 != 0) ||
                    (intersectDirYs.Count > 0 && intersectDirYs.Count % 2 != 0) ||
                    (intersectDirX_.Count > 0 && intersectDirX_.Count % 2 != 0) ||
                    (intersectDirYs_.Count > 0 && intersectDirYs_.Count % 2 != 0))
                {
                    return true;
                }
                else return false;
            }
            catch (Exception e)
            {
                // Failures are reported through Log and turned into "outside" rather than passed
                // to the caller.
                Log("Error", e);
                return false;
            }
        }


        /// <summary>
        /// Finds where the ray meets the plane of the triangle, returning that point raised by
        /// defaultHeight on world Z, or null. The direction used is start minus end, from
        /// GetEndPoint with index 0 and 1. Barycentric parameters u_calc and v_calc are computed
        /// from the edges p1−p0 and p2−p0 and passed to triangle.FromBarycenter. The only
        /// containment check is triangle.IsInside on the ray's start point; u_calc and v_calc are
        /// not range checked.
        /// </summary>
        public static XYZ GetIntersectionPoint(Line ray, Triangle triangle, double defaultHeight)
        {
            try
            {
                // The result is discarded; the call is made so that an exception from GetEndPoint
                // ends the method with null before any geometry is built.
                GetEndPoint(ray, 0);
            }
            catch (Exception ex)
            {
                Log("Error", ex);
                return null;
            }

            // The triangle test is applied to the ray's start point, not to a computed hit, so a
            // ray starting outside what IsInside accepts always yields null.
            if (!triangle.IsInside(GetEndPoint(ray, 0))) return null;

            try
            {
                //this section does not work for rays parallel to the triangle, but we don`t need this case, 
                //because we always trace the ceilings in the direction from bottom to up (from that we have an intersection).

                XYZ u = triangle.p1.Subtract(triangle.p0);
                // With u and v as the two triangle edges from p0, P is (start − end) × v. The
                // downward branch below recomputes that same expression, so P is identical for
                // rays in either direction.
                XYZ v = triangle.p2.Subtract(triangle.p0);

                //begin calculating determinant - also used to calculate uCalc paramete
                XYZ P = GetEndPoint(ray, 0).Subtract(GetEndPoint(ray, 1)).CrossProduct(v);

                // When the ray points downward, P keeps the start-minus-end direction used above,
                // which v_calc below uses as well.
                if (GetEndPoint(ray, 1).Z < GetEndPoint(ray, 0).Z)
                    P = GetEndPoint(ray, 0).Subtract(GetEndPoint(ray, 1)).CrossProduct(v); //if we intersect in the reverse direction


                //if determinant is near zero, ray lies in plane of triangle
                double det = u.DotProduct(P);

                // Float division by zero does not throw in C#. If det is 0, as for a ray parallel
                // to the triangle, inv_det becomes infinity and u_calc and v_calc become infinite
                // or NaN. Worked example: triangle (0,0,0),(1,0,0),(0,1,0), ray from
                // (0.25,0.25,−1) to (0.25,0.25,1). Then P=(2,0,0), det=2, inv_det=0.5,
                // T=(0.25,0.25,−1), u_calc=0.25, Q=(0,−1,−0.25) and v_calc=0.25.
                float inv_det = 1.0f / (float)det;

                //calculate distance from vert0 to ray origin
                XYZ T = GetEndPoint(ray, 0) - triangle.p0;

                //calculate U paramete and test bound
                float u_calc = (float)(T.DotProduct(P) * inv_det);

                //prepare to test V paramete
                XYZ Q = T.CrossProduct(u);

                //Calculate V paramete and test bound
                float v_calc = (float)GetEndPoint(ray, 0).Subtract(GetEndPoint(ray, 1)).DotProduct(Q) * inv_det;

                //Point on the plane - ray intersects triangle
                XYZ onP = triangle.FromBarycenter(u_calc, v_calc);

                // The offset is applied along world Z only, whatever the triangle's orientation.
                // The point is created through the class-level m_revit, so that field must be set
                // before this method runs.
                XYZ p1 = m_revit.ControlledApplication.Create.NewXYZ(onP.X, onP.Y, onP.Z + defaultHeight);

                return p1;
            }
            catch (Exception ex)
            {
                // Any exception from the computation, FromBarycenter or point creation is logged
                // and the caller receives null.
                Log("Error", ex);
                return null;
            }
        }
             
        /// <summary>
        /// Collects every point where the line meets any curve of the array. Results from different
        /// curves are not merged, so a line through a vertex shared by two curves may add that
        /// point twice. An empty array gives an empty list; a null array throws from the foreach.
        /// </summary>
        public static List<XYZ> GetIntersectionResults(CurveArray curves, Autodesk.Revit.DB.Line line)
        {
            List<XYZ> results = new List<XYZ>();

            foreach (Autodesk.Revit.DB.Curve curve in curves)
            {
                // This placeholder array is replaced by the out parameter of Intersect.
                IntersectionResultArray resultArray = new IntersectionResultArray();
                SetComparisonResult result = line.Intersect(curve, out resultArray);

                // Only the Overlap comparison result contributes points; any other result, such as
                // Disjoint, adds nothing for that curve.
                if (result == SetComparisonResult.Overlap && resultArray.IsEmpty == false)
                {
                    foreach (IntersectionResult inResult in resultArray)
                    {
                        // Entries without an XYZPoint are skipped rather than counted.
                        if (inResult.XYZPoint != null)
                        {
                            results.Add(inResult.XYZPoint);
                        }
                    }
                }

            }
            return results;
        }

        /// <summary>
        /// Gathers the area's boundary at the finish location into one CurveArray, with every loop
        /// appended. Inner loops therefore add crossings just like the outer one. It then runs the
        /// flattened four-line test on it with Z flattening on.
        /// </summary>
        public static bool IsInside(UIApplication app, Autodesk.Revit.DB.Area area, XYZ point)
        {
            CurveArray curves = new CurveArray();

            SpatialElementBoundaryOptions sbo = new SpatialElementBoundaryOptions();
            sbo.StoreFreeBoundaryFaces = true;
            // Finish places the segments on the finish faces of the bounding elements rather than
            // at other boundary locations.
            sbo.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

            IList<IList<BoundarySegment>> segments = area.GetBoundarySegments(sbo);

            foreach (IList<BoundarySegment> cls in segments)
            {
                foreach (BoundarySegment cl in cls)
                {
                    // Segments from all loops go into the same array in the order they are
                    // returned, with no marker between loops.
                    curves.Append(GetBoundCurve(cl)); //as a model curve or detailcurve
                }
            }

            bool flattenToZ = true;

            // Passes flattenToZ as true, so the rectangle used below lies at Z = 0.
            return IsInside(app, point, curves, flattenToZ);
        }

        /// <summary>
        /// Projects the point onto the curves' bounding rectangle, then tests that projected point
        /// with four lines. It finds the extents, makes a line through the point along the plane
        /// normal from +5000 to −5000, splits the rectangle into two triangles and takes the first
        /// hit from GetIntersectionPoint. From that point it casts lines along plus and minus XVec
        /// and YVec. All four lines must cross the curves an odd number of times.
        /// </summary>
        public static bool IsInside(UIApplication app, XYZ point, CurveArray curves, bool flattenToZ)
        {
            try
            {
                // These starting values never reach the logic; GetExtends assigns all three out
                // parameters.
                XYZ min = app.Application.Create.NewXYZ(0, 0, 0);
                XYZ max = app.Application.Create.NewXYZ(1, 1, 0);
                XYZ center = app.Application.Create.NewXYZ(1, 1, 0);

                GetExtends(app, curves, out min, out max, out center, flattenToZ);

                Plane plane = app.Application.Create.NewPlane(curves);

                double mult = 5000;

                // The start lies on the +normal side, so the direction start minus end used by
                // GetIntersectionPoint points along +normal.
                XYZ stPt = point.Add(plane.Normal.Multiply(mult));
                XYZ endPt = point.Add(plane.Normal.Multiply(mult).Negate());

                Line ln = CreateLine(app, stPt, endPt);

                List<XYZ> vertices = new List<XYZ>();

                bool alreadySetAxis = false;

                // A normal can be almost equal to at most one world axis, so at most one of the
                // three axis blocks runs. alreadySetAxis sends every other normal to the default
                // block, so vertices always holds exactly six points.
                if (plane.Normal.IsAlmostEqualTo(XYZ.BasisX) || 
                    plane.Normal.IsAlmostEqualTo(XYZ.BasisX.Negate()))
                {
                    vertices.Add(min);
                    vertices.Add(app.Application.Create.NewXYZ(min.X, min.Y, max.Z));
                    vertices.Add(max);
                    vertices.Add(min);
                    vertices.Add(app.Application.Create.NewXYZ(min.X, max.Y, min.Z));
                    vertices.Add(max);

                    alreadySetAxis = true;
                }


                // For a Y-facing plane, the second triangle's last corner keeps min.Z instead of
                // max.Z as in the Z and default cases.
                if (plane.Normal.IsAlmostEqualTo(XYZ.BasisY) || 
                    plane.Normal.IsAlmostEqualTo(XYZ.BasisY.Negate()))
                {
                    vertices.Add(min);
                    vertices.Add(app.Application.Create.NewXYZ(min.X, max.Y, max.Z));
                    vertices.Add(max);
                    vertices.Add(min);
                    vertices.Add(max);
                    vertices.Add(app.Application.Create.NewXYZ(max.X, min.Y, min.Z));

                    alreadySetAxis = true;
                }

                // With flattened extents min.Z = max.Z = 0, this splits the rectangle along the
                // min–max diagonal. For min (0,0,0) and max (10,4,0), tri1 is
                // (0,0,0),(0,4,0),(10,4,0) and tri2 is (0,0,0),(10,4,0),(10,0,0).
                if (plane.Normal.IsAlmostEqualTo(XYZ.BasisZ) || 
                    plane.Normal.IsAlmostEqualTo(XYZ.BasisZ.Negate()))
                {
                    vertices.Add(min);
                    vertices.Add(app.Application.Create.NewXYZ(min.X, max.Y, max.Z));
                    vertices.Add(max);
                    vertices.Add(min);
                    vertices.Add(max);
                    vertices.Add(app.Application.Create.NewXYZ(max.X, min.Y, max.Z));

                    alreadySetAxis = true;
                }

                if (!alreadySetAxis)
                {
                    vertices.Add(min);
                    vertices.Add(app.Application.Create.NewXYZ(min.X, max.Y, max.Z));
                    vertices.Add(max);
                    vertices.Add(min);
                    vertices.Add(max);
                    vertices.Add(app.Application.Create.NewXYZ(max.X, min.Y, max.Z));
                }

                Triangle tri1 = new Triangle(app, vertices[0], vertices[1], vertices[2]);
                Triangle tri2 = new Triangle(app, vertices[3], vertices[4], vertices[5]);

                // Both triangles are tried. The hit from tri1 wins, and tri2's hit is used only
                // when tri1 gives null.
                XYZ point1 = GetIntersectionPoint(ln, tri1, 0);
                XYZ point2 = GetIntersectionPoint(ln, tri2, 0);

                XYZ point3 = null;

                if (point1 != null)
                {
                    point3 = app.Application.Create.NewXYZ(point1);
                }
                else if (point2 != null)
                {
                    point3 = app.Application.Create.NewXYZ(point2);
                }

                // If neither triangle yields a point, the point counts as outside without any line
                // casting.
                if (point3 == null) return false;
                   
                Line inside1 = CreateLine(app, point3, point3.Add(plane.YVec.Multiply(mult)));
                Line inside2 = CreateLine(app, point3, point3.Add(plane.YVec.Multiply(-mult)));

                Line inside3 = CreateLine(app, point3, point3.Add(plane.XVec.Multiply(mult)));
                Line inside4 = CreateLine(app, point3, point3.Add(plane.XVec.Multiply(-mult)));

                List<XYZ> intersectInside1 = GetIntersectionResults(curves, inside1);
                List<XYZ> intersectInside2 = GetIntersectionResults(curves, inside2);
                List<XYZ> intersectInside3 = GetIntersectionResults(curves, inside3);
                List<XYZ> intersectInside4 = GetIntersectionResults(curves, inside4);

                // Here all four counts must be odd, which is stricter than the eight-line overload
                // where one odd count suffices. For a point inside a square, each line crosses one
                // edge (1,1,1,1), so the result is true. For a point left of it, the plus-X line
                // crosses two edges and the minus-X line none, so the result is false.
                if (intersectInside1.Count % 2 != 0 &&
                    intersectInside2.Count % 2 != 0 &&
                    intersectInside3.Count % 2 != 0 &&
                    intersectInside4.Count % 2 != 0)
                {
                    return true;
                }
                else return false;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return false;
            }
        }
                  
        /// <summary>
        /// Tessellates every curve in every inner array and takes the per-axis minimum and maximum
        /// of all resulting points. The sentinels mean min never exceeds 1,000,000 and max never
        /// drops below −1,000,000 per axis. With no points at all, min is (1e6,1e6,1e6), max is
        /// (−1e6,−1e6,−1e6) and the center works out to (0,0,0).
        /// </summary>
        public static void GetExtends(UIApplication app, CurveArrArray carr, out XYZ min, out XYZ max, out XYZ center, bool flattenToZeroZ)
        {
            double startX = 1000000.0;
            double endX = -1000000.0;
            double startY = 1000000.0;
            double endY = -1000000.0;
            double startZ = 1000000.0;
            double endZ = -1000000.0;

            IList<XYZ> all_points = new List<XYZ>();

            foreach (CurveArray ca in carr)
            {
                foreach (Curve cre in ca)
                {
                    IList<XYZ> points = cre.Tessellate();
                    foreach (XYZ pt in points) {all_points.Add(pt);}
                }
            }

            foreach (XYZ cps in all_points)
            {
                if (cps.X < startX) startX = cps.X;
                if (cps.X > endX) endX = cps.X;
                if (cps.Y < startY) startY = cps.Y;
                if (cps.Y > endY) endY = cps.Y;
                if (cps.Z < startZ) startZ = cps.Z;
                if (cps.Z > endZ) endZ = cps.Z;
            }

            // Flattening happens after the scan, so the points' real Z values are read and then
            // replaced by 0 in min, max and center.
            if (flattenToZeroZ)
            {
                startZ = 0;
                endZ = 0;
            }

            // Each center coordinate is the midpoint of its range. For X from 2 to 8, it is 2 + (8
            // − 2)/2 = 5.
            center = app.Application.Create.NewXYZ(startX + (endX - startX) / 2.0, startY + (endY - startY) / 2.0, startZ + (endZ - startZ) / 2);
            min = app.Application.Create.NewXYZ(startX, startY, startZ);
            max = app.Application.Create.NewXYZ(endX, endY, endZ);
        }

        /// <summary>
        /// Same bounding computation as the curve overloads, but over points given directly, so
        /// nothing is tessellated and the list is read once.
        /// </summary>
        public static void GetExtends(UIApplication app, List<XYZ> all_points, out XYZ min, out XYZ max, out XYZ center, bool flattenToZeroZ)
        {
            double startX = 1000000.0;
            double endX = -1000000.0;
            double startY = 1000000.0;
            double endY = -1000000.0;
            double startZ = 1000000.0;
            double endZ = -1000000.0;

            foreach (XYZ cps in all_points)
            {
                if (cps.X < startX) startX = cps.X;
                if (cps.X > endX) endX = cps.X;
                if (cps.Y < startY) startY = cps.Y;
                if (cps.Y > endY) endY = cps.Y;
                if (cps.Z < startZ) startZ = cps.Z;
                if (cps.Z > endZ) endZ = cps.Z;
            }

            if (flattenToZeroZ)
            {
                startZ = 0;
                endZ = 0;
            }

            center = app.Application.Create.NewXYZ(startX + ((endX - startX)/2), startY + ((endY - startY)/2), startZ + ((endZ - startZ)/2));
            min = app.Application.Create.NewXYZ(startX, startY, startZ);
            max = app.Application.Create.NewXYZ(endX, endY, endZ);
        }

        /// <summary>
        /// Single-array form of the extents computation. Each curve is tessellated and all its
        /// points take part in the min and max.
        /// </summary>
        public static void GetExtends(UIApplication app, CurveArray ca, out XYZ min, out XYZ max, out XYZ center, bool flattenToZeroZ)
        {
            double startX = 1000000.0;
            double endX = -1000000.0;
            double startY = 1000000.0;
            double endY = -1000000.0;
            double startZ = 1000000.0;
            double endZ = -1000000.0;

            IList<XYZ> all_points = new List<XYZ>();

            foreach (Curve cre in ca)
            {
                IList<XYZ> points = cre.Tessellate();
                foreach (XYZ pt in points) { all_points.Add(pt); }
            }

            foreach (XYZ cps in all_points)
            {
                if (cps.X < startX) startX = cps.X;
                if (cps.X > endX) endX = cps.X;
                if (cps.Y < startY) startY = cps.Y;
                if (cps.Y > endY) endY = cps.Y;
                if (cps.Z < startZ) startZ = cps.Z;
                if (cps.Z > endZ) endZ = cps.Z;
            }

            if (flattenToZeroZ)
            {
                startZ = 0;
                endZ = 0;
            }

            center = app.Application.Create.NewXYZ(startX + (endX - startX) / 2.0, startY + (endY - startY) / 2.0, startZ + (endZ - startZ) / 2);
            min = app.Application.Create.NewXYZ(startX, startY, startZ);
            max = app.Application.Create.NewXYZ(endX, endY, endZ);
        }

        /// <summary>
        /// Extents of a plain list of curves, with the same sentinels and flattening rule as the
        /// other overloads.
        /// </summary>
        public static void GetExtends(UIApplication app, List<Curve> ca, out XYZ min, out XYZ max, out XYZ center, bool flattenToZeroZ)
        {
            double startX = 1000000.0;
            double endX = -1000000.0;
            double startY = 1000000.0;
            double endY = -1000000.0;
            double startZ = 1000000.0;
            double endZ = -1000000.0;

            IList<XYZ> all_points = new List<XYZ>();

            foreach (Curve cre in ca)
            {
                IList<XYZ> points = cre.Tessellate();
                foreach (XYZ pt in points) { all_points.Add(pt); }
            }

            foreach (XYZ cps in all_points)
            {
                if (cps.X < startX) startX = cps.X;
                if (cps.X > endX) endX = cps.X;
                if (cps.Y < startY) startY = cps.Y;
                if (cps.Y > endY) endY = cps.Y;
                if (cps.Z < startZ) startZ = cps.Z;
                if (cps.Z > endZ) endZ = cps.Z;
            }

            if (flattenToZeroZ)
            {
                startZ = 0;
                endZ = 0;
            }

            center = app.Application.Create.NewXYZ(startX + (endX - startX) / 2.0, startY + (endY - startY) / 2.0, startZ + (endZ - startZ) / 2);
            min = app.Application.Create.NewXYZ(startX, startY, startZ);
            max = app.Application.Create.NewXYZ(endX, endY, endZ);
        }
      
        /// <summary>
        /// Reads the non-public instance field "m_pRoom" by reflection on the area's runtime type.
        /// Returns null when that type has no such field or the stored value is not a Room. A null
        /// area throws from GetType, and nothing here catches it.
        /// </summary>
        public static Autodesk.Revit.DB.Architecture.Room GetRoomFromArea(Autodesk.Revit.DB.Area area)
        {
            FieldInfo fld = area.GetType().GetField("m_pRoom", BindingFlags.NonPublic | BindingFlags.Instance);
            
            if (null != fld)
            {
                Autodesk.Revit.DB.Architecture.Room myRoom = fld.GetValue(area) as Autodesk.Revit.DB.Architecture.Room;
                return myRoom;
            }

            return null;
        }

        /// <summary>
        /// Midpoint of the box's Min and Max on each axis. For Min (0,0,0) and Max (4,2,6), the
        /// result is (2,1,3).
        /// </summary>
        public static XYZ GetCenter(UIApplication app, BoundingBoxXYZ box)
        {
            XYZ center = app.Application.Create.NewXYZ(box.Min.X + (box.Max.X - box.Min.X)/2, 
                                                        box.Min.Y + (box.Max.Y - box.Min.Y) / 2,
                                                        box.Min.Z + (box.Max.Z - box.Min.Z) / 2);

            return center;
        }

        /// <summary>
        /// Same X and Y midpoint as GetCenter but with Z at box.Min.Z, so the example box gives
        /// (2,1,0).
        /// </summary>
        public static XYZ GetCenterBottom(UIApplication app, BoundingBoxXYZ box)
        {
            XYZ center = app.Application.Create.NewXYZ(box.Min.X + (box.Max.X - box.Min.X) / 2,
                                                        box.Min.Y + (box.Max.Y - box.Min.Y) / 2,
                                                        box.Min.Z);
            return center;
        }
            
        /// <summary>
        /// Exact type equality against a fixed list of 21 classes; a subclass of a listed class
        /// does not match here. isSpecialType adds the parent and grandparent checks.
        /// </summary>
        public static bool isSpecialType2(Type elementClass)
        {
            return (elementClass == typeof(Material)
                    || elementClass == typeof(CurveElement)
                    || elementClass == typeof(ConnectorElement)
                    || elementClass == typeof(HostedSweep)
                    || elementClass == typeof(Room)
                    || elementClass == typeof(Space)
                    || elementClass == typeof(Area)
                    || elementClass == typeof(RoomTag)
                    || elementClass == typeof(SpaceTag)
                    || elementClass == typeof(AreaTag)
                    || elementClass == typeof(CombinableElement)
                    || elementClass == typeof(Mullion)
                    || elementClass == typeof(Panel)
                    || elementClass == typeof(AnnotationSymbol)
                    || elementClass == typeof(Autodesk.Revit.DB.Structure.AreaReinforcementType)
                    || elementClass == typeof(Autodesk.Revit.DB.Structure.PathReinforcementType)
                    || elementClass == typeof(AnnotationSymbolType)
                    || elementClass == typeof(RoomTagType)
                    || elementClass == typeof(SpaceTagType)
                    || elementClass == typeof(AreaTagType)
                    || elementClass == typeof(Autodesk.Revit.DB.Structure.TrussType)
                );
        }

        public static bool isSpecialType(Type elementClass)
        {
            // All three checks run unless one returns true. The type must therefore have a base
            // type: when elementClass.BaseType is null, the third check dereferences null and
            // throws.
            return isSpecialType2(elementClass) || isSpecialType2(elementClass.BaseType) || isSpecialType2(elementClass.BaseType.BaseType);
        }

        public static bool isCurveType(Type elementClass)
        {
            // Matches CurveElement itself, a direct subclass or a subclass two levels down, with
            // the same non-null base type requirement as isSpecialType.
            return (elementClass == typeof(CurveElement)
                    || elementClass.BaseType == typeof(CurveElement)
                    || elementClass.BaseType.BaseType == typeof(CurveElement)
                );
        }

        /// <summary>
        /// Order matters. CurveElement and the spatial classes are also in the special list and
        /// would otherwise map to Element, so they are checked first. For example, Room becomes
        /// SpatialElement, RoomTag becomes Element, and a class matched by no check is returned
        /// unchanged.
        /// </summary>
        public static Type GetEquivalentType(Type inputType)
        {
            if(isCurveType(inputType)) return typeof(CurveElement);
            if(inputType == typeof(Autodesk.Revit.DB.Architecture.Room) 
               || inputType == typeof(Autodesk.Revit.DB.Area) 
               || inputType == typeof(Autodesk.Revit.DB.Mechanical.Space)) return typeof(SpatialElement);
            if(isSpecialType(inputType)) return typeof(Element);

            return inputType;
        }

        public static List<Family> GetFamilies(Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.BuiltInCategory builtInCategory)
        {
            // The enum value is compared with the category's integer id, so a family matches only
            // when its FamilyCategory id equals this number.
            int catValue = (int)builtInCategory;

            List<Family> result = new List<Family>();

            FilteredElementCollector collector = new FilteredElementCollector(document);
            ICollection<Element> collection = collector.OfClass(typeof(Family)).ToElements();
            foreach (Element e in collection)
            {
                Family elem = e as Family;
                if (elem != null)
                {
                    // Families with no FamilyCategory are skipped instead of throwing.
                    if (elem.FamilyCategory != null && elem.FamilyCategory.Id.IntegerValue == catValue)
                    {
                        result.Add(elem);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// All elements of the category in the given document, with element types removed so only
        /// instances remain.
        /// </summary>
        public static List<Element> GetElementsByCategory(UIApplication app, Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.BuiltInCategory builtInCategory)
        {
            List<Element> result = new List<Element>();

            FilteredElementCollector collector = new FilteredElementCollector(document);

            ICollection<Element> collection = collector
            .OfCategory(builtInCategory)
            .ToElements();

            foreach (Element e in collection)
            {
                if (!(e is ElementType)) //filter types
                {
                    result.Add(e);
                }
            }

            return result;
        }
        
        /// <summary>
        /// Collects instances of inputType from the active document. If the mapped class is
        /// Element, it only logs and returns an empty list. For DetailCurve or ModelCurve, it takes
        /// curve-driven elements whose immediate base class is the requested one. Otherwise it
        /// collects with OfClass on the mapped class and keeps elements whose runtime type equals
        /// inputType exactly. For example, a Room request collects SpatialElement instances and
        /// keeps only the rooms.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, Type inputType)
        {
            Autodesk.Revit.DB.Document document = app.ActiveUIDocument.Document;

            List<Element> result = new List<Element>();

            Type elementClass = GetEquivalentType(inputType);

            if (elementClass == typeof(Element))
            {
                Log("Don't collect pure elements because they are too much");
            }       
            else if (inputType == typeof(DetailCurve) || inputType == typeof(ModelCurve))
            {
                ElementIsCurveDrivenFilter filter = new ElementIsCurveDrivenFilter();

                FilteredElementCollector detailCurves = new FilteredElementCollector(document);
                ICollection<Element> allDtCurves = detailCurves
                    .WherePasses(filter)
                    .ToElements();

                FilteredElementCollector collector = new FilteredElementCollector(document);
                
                if (allDtCurves.Count > 0)
                {
                    FilteredElementCollector genericForms = new FilteredElementCollector(document);

                    ICollection<Element> allGenericForms = detailCurves
                       .WherePasses(filter)
                       .ToElements();

                    foreach (Element e in allGenericForms)
                    {
                        //filter to types
                        if (!(e is ElementType))
                        {
                            // Only the immediate base class is compared. A ModelCurve request
                            // keeps elements whose class derives directly from ModelCurve, while
                            // an element whose own class is ModelCurve has a different base and is
                            // not added.
                            Type bType = e.GetType().BaseType;
                            if (bType != null)
                            {
                                if (inputType == typeof(ModelCurve))
                                {
                                    if (bType.Equals(typeof(ModelCurve)))
                                    {
                                        result.Add(e);
                                    }
                                }
                                else
                                {
                                    if (bType.Equals(typeof(DetailCurve)))
                                    {
                                        result.Add(e);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                FilteredElementCollector genericsC = new FilteredElementCollector(document);

                ICollection<Element> turn = genericsC
                    .OfClass(elementClass)
                    .ToElements();

                // When no element of the mapped class exists, the result stays empty.
                if (turn.Count > 0)
                {
                    FilteredElementCollector collector = new FilteredElementCollector(document);

                    ICollection<Element> collection = genericsC
                    .OfClass(elementClass)
                    .ToElements();

                    foreach (Element e in collection)
                    {
                        // Exact type comparison drops subclasses of inputType as well as siblings
                        // that share the mapped class.
                        if (!(e is ElementType) && e.GetType().Equals(inputType)) //filter types
                        {
                            result.Add(e);
                        }
                    }

                }
            }

            return result;
        }

        /// <summary>
        /// Category-restricted form of GetElements. Unlike the overload above, a class that maps to
        /// Element is collected here, by category with an exact runtime type check. Curve requests
        /// intersect curve-driven elements with the category. Other classes intersect OfClass on
        /// the mapped class with the category, then keep exact inputType instances.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, BuiltInCategory builtInCategory, Type inputType)
        {
            Autodesk.Revit.DB.Document document = app.ActiveUIDocument.Document;

            List<Element> result = new List<Element>();

            Type elementClass = GetEquivalentType(inputType);
                       
            if (elementClass == typeof(Element))
            {               
                FilteredElementCollector collector = new FilteredElementCollector(document);

                ICollection<Element> collection = collector
                .OfCategory(builtInCategory)
                .ToElements();

                foreach (Element e in collection)
                {
                    if (!(e is ElementType) && e.GetType().Equals(inputType)) //filter types
                    {
                        result.Add(e);
                    }
                }
            }
            else if (inputType == typeof(DetailCurve) || inputType == typeof(ModelCurve))
            {
                ElementIsCurveDrivenFilter filter = new ElementIsCurveDrivenFilter();

                FilteredElementCollector detailCurves = new FilteredElementCollector(document);
                ICollection<Element> allDtCurves = detailCurves
                    .WherePasses(filter)
                    .ToElements();

                FilteredElementCollector collector = new FilteredElementCollector(document);

                ICollection<Element> genericCurve = collector
                    .OfCategory(builtInCategory)
                    .ToElements();

                // Both the curve-driven set and the category set must be non-empty; otherwise an
                // empty list is returned.
                if (allDtCurves.Count > 0 && genericCurve.Count > 0)
                {
                    FilteredElementCollector genericsC = new FilteredElementCollector(document);

                    ICollection<Element> filteredElements = detailCurves
                       .WherePasses(filter)
                       .IntersectWith(collector.OfCategory(builtInCategory))
                       .ToElements();

                    foreach (Element e in filteredElements)
                    {
                        //filter to types
                        if (!(e is ElementType))
                        {
                            Type bType = e.GetType().BaseType;
                            if (bType != null)
                            {
                                if (inputType == typeof(ModelCurve))
                                {
                                    if (bType.Equals(typeof(ModelCurve)))
                                    {
                                        result.Add(e);
                                    }
                                }
                                else
                                {
                                    if (bType.Equals(typeof(DetailCurve)))
                                    {
                                        result.Add(e);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                FilteredElementCollector genericsC = new FilteredElementCollector(document);

                ICollection<Element> turn = genericsC
                    .OfClass(elementClass)
                    .ToElements();

                FilteredElementCollector collector = new FilteredElementCollector(document);

                ICollection<Element> genericCurve = collector
                    .OfCategory(builtInCategory)
                    .ToElements();

                // Both the class set and the category set must be non-empty before the
                // intersection is built.
                if (turn.Count > 0 && genericCurve.Count > 0)
                {
                    FilteredElementCollector genericsC2 = new FilteredElementCollector(document);

                    ICollection<Element> filteredElements = genericsC
                       .OfClass(elementClass)
                       .IntersectWith(collector.OfCategory(builtInCategory))
                       .ToElements();

                    foreach (Element e in filteredElements)
                    {
                        // Same exact-type filter as the other branches, so only instances whose
                        // runtime class is inputType survive the category intersection.
                        if (!(e is ElementType) && e.GetType().Equals(inputType)) //filter types
                        {
                            result.Add(e);
                        }
                    }

                }
            }
              return result;
        }


    }
}
