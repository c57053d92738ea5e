/*
 * Represents a triangle by three Revit points and answers point-list, edge, barycentric,
 * containment, bounding-box and intersection-line queries on it. The plane, view and plan-view
 * constructors derive the corners: they build lines from the origin along the two in-plane
 * directions and pass them through GetElongatedLine with a fixed distance. The first line is then
 * translated by the offset of the second line's start from the origin, and the corners are the
 * first line's two ends plus the second line's end. Every method that creates points or lines uses
 * the stored UIApplication, which every constructor sets.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitTCPServerPlugin
{
    public class Triangle
    {
        public UIApplication app;

        public XYZ p0;

        public XYZ p1;

        public XYZ p2;

        /// <summary>
        /// Places the plane at the plan view's X and Y origin but at the given elevation, with the
        /// view direction as its normal, and uses a distance of 2000.
        /// </summary>
        public Triangle(UIApplication app, double elevation, ViewPlan viewPlan)
        {
            this.app = app;

            XYZ origin = app.Application.Create.NewXYZ(viewPlan.Origin.X, viewPlan.Origin.Y, elevation);
            Plane p = app.Application.Create.NewPlane(viewPlan.ViewDirection, origin);
            double distance = 2000;
            Autodesk.Revit.DB.Line line1 = RevitTCPServerPlugin.CreateLine(app, p.Origin, p.Origin.Add(p.XVec));
            Autodesk.Revit.DB.Line line2 = RevitTCPServerPlugin.CreateLine(app, p.Origin, p.Origin.Add(p.YVec));

            Autodesk.Revit.DB.Line elongatedLine1 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line1) as Autodesk.Revit.DB.Line;
            Autodesk.Revit.DB.Line elongatedLine2 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line2) as Autodesk.Revit.DB.Line;

            // Offset from the origin to the start of the second elongated line; the first line is
            // shifted by this same offset.
            XYZ newZero = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 0).Subtract(p.Origin));

            Transform translation = RevitTCPServerPlugin.GetTranslation(newZero);


            Curve translatedCurve = elongatedLine1.get_Transformed(translation);

            XYZ p0 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 0);
            XYZ p1 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 1);
            XYZ p2 = RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 1);

            this.app = app;
            this.p0 = p0;
            this.p1 = p1;
            this.p2 = p2;
        }

        /// <summary>
        /// Same construction from the view's origin, right and up directions, with a distance of
        /// 2000.
        /// </summary>
        public Triangle(UIApplication app, View view)
        {
            this.app = app;
            double distance = 2000;
            Autodesk.Revit.DB.Line line1 = RevitTCPServerPlugin.CreateLine(app, view.Origin, view.Origin.Add(view.RightDirection));
            Autodesk.Revit.DB.Line line2 = RevitTCPServerPlugin.CreateLine(app, view.Origin, view.Origin.Add(view.UpDirection));

            Autodesk.Revit.DB.Line elongatedLine1 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line1) as Autodesk.Revit.DB.Line;
            Autodesk.Revit.DB.Line elongatedLine2 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line2) as Autodesk.Revit.DB.Line;

            XYZ newZero = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 0).Subtract(view.Origin));

            Transform translation = RevitTCPServerPlugin.GetTranslation(newZero);


            Curve translatedCurve = elongatedLine1.get_Transformed(translation);

            XYZ p0 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 0);
            XYZ p1 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 1);
            XYZ p2 = RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 1);

            this.p0 = p0;
            this.p1 = p1;
            this.p2 = p2;
        }
         
        /// <summary>
        /// Same construction on an arbitrary plane, but with a distance of 1000.
        /// </summary>
        public Triangle(UIApplication app, Plane plane)
        {
            double distance = 1000;
            Autodesk.Revit.DB.Line line1 = RevitTCPServerPlugin.CreateLine(app, plane.Origin, plane.Origin.Add(plane.XVec));
            Autodesk.Revit.DB.Line line2 = RevitTCPServerPlugin.CreateLine(app, plane.Origin, plane.Origin.Add(plane.YVec));

            Autodesk.Revit.DB.Line elongatedLine1 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line1) as Autodesk.Revit.DB.Line;
            Autodesk.Revit.DB.Line elongatedLine2 = RevitTCPServerPlugin.GetElongatedLine(app, distance, line2) as Autodesk.Revit.DB.Line;

            XYZ newZero = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 0).Subtract(plane.Origin));

            Transform translation = RevitTCPServerPlugin.GetTranslation(newZero);


            Curve translatedCurve = elongatedLine1.get_Transformed(translation);

            XYZ p0 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 0);
            XYZ p1 = RevitTCPServerPlugin.GetEndPoint(translatedCurve, 1);
            XYZ p2 = RevitTCPServerPlugin.GetEndPoint(elongatedLine2, 1);

            this.app = app;
            this.p0 = p0;
            this.p1 = p1;
            this.p2 = p2;
        }

        public Triangle(UIApplication app, XYZ p0, XYZ p1, XYZ p2)
        {
            this.app = app;
            this.p0 = p0;
            this.p1 = p1;
            this.p2 = p2;
        }

        public List<XYZ> GetPointList()
        {
            List<XYZ> list = new List<XYZ>();
            list.Add(p0);
            list.Add(p1);
            list.Add(p2);
            return list;
        }

        /// <summary>
        /// Edges run p0 to p1, p1 to p2 and p2 to p0; CreateLine is called anew on each call.
        /// </summary>
        public List<Autodesk.Revit.DB.Line> GetEdgeList()
        {
            List<Autodesk.Revit.DB.Line> list = new List<Autodesk.Revit.DB.Line>();
            list.Add(RevitTCPServerPlugin.CreateLine(app, p0, p1));
            list.Add(RevitTCPServerPlugin.CreateLine(app, p1, p2));
            list.Add(RevitTCPServerPlugin.CreateLine(app, p2, p0));
            return list;
        }

        /// <summary>
        /// Weights are 1-u-v, u and v: u=v=0 gives p0, u=1 and v=0 gives p1, and u=v=1/3 gives the
        /// centroid. Values below 0 or with u+v above 1 give points outside the triangle.
        /// </summary>
        public XYZ FromBarycenter(float u, float v)
        {
            return app.Application.Create.NewXYZ((1 - u - v) * p0 + u * p1 + v * p2);
        }

        /// <summary>
        /// Heron's formula from the three side lengths; Abs keeps rounding from turning a factor
        /// negative for nearly flat triangles. Example: sides 3, 4 and 5 give s = 6 and
        /// sqrt(6*3*2*1) = 6.
        /// </summary>
        private double GetAreaFromPartTriangle(XYZ A, XYZ B, XYZ C)
        {
            double a = A.DistanceTo(B);
            double b = B.DistanceTo(C);
            double c = C.DistanceTo(A);

            double s = (a + b + c) / 2;

            return Math.Sqrt(s * Math.Abs(s - a) * Math.Abs(s - b) * Math.Abs(s - c));
        }

        /// <summary>
        /// Drops Z from all points and compares the sum of the three sub-triangles formed with the
        /// point against the whole area: inside or on an edge they are equal, and outside the sum
        /// is larger. Example: corners (0,0), (4,0), (0,3) have area 6; point (1,1) gives 2.5 + 1.5
        /// + 2 = 6 and is inside, while (5,5) gives 11.5 + 7.5 + 10 = 29 and is outside.
        /// </summary>
        public bool IsInside(XYZ point)
        {
            double tolerance = 0.0000001;
            XYZ pp0 = app.Application.Create.NewXYZ(p0.X, p0.Y, 0);
            XYZ pp1 = app.Application.Create.NewXYZ(p1.X, p1.Y, 0);
            XYZ pp2 = app.Application.Create.NewXYZ(p2.X, p2.Y, 0);

            XYZ ppOrigin = app.Application.Create.NewXYZ(point.X, point.Y, 0);

            double partTriangle1 = GetAreaFromPartTriangle(ppOrigin, pp1, pp2);
            double partTriangle2 = GetAreaFromPartTriangle(ppOrigin, pp2, pp0);
            double partTriangle3 = GetAreaFromPartTriangle(ppOrigin, pp0, pp1);

            double sumPartTriangle = partTriangle1 + partTriangle2 + partTriangle3;

            double originalTriangle = GetAreaFromPartTriangle(pp0, pp1, pp2);

            // The absolute tolerance of 1e-7 lets points on an edge pass despite rounding; it does
            // not scale with the triangle's size.
            if ((sumPartTriangle - tolerance) > originalTriangle)
                return false;

            return true;
        }

        /// <summary>
        /// Same area test in full 3D; a point off the triangle's plane gives a sum larger than the
        /// area, so it fails unless the excess is within the tolerance.
        /// </summary>
        public bool IsInside3D(XYZ point)
        {
            double tolerance = 0.0000001;
            XYZ pp0 = app.Application.Create.NewXYZ(p0.X, p0.Y, p0.Z);
            XYZ pp1 = app.Application.Create.NewXYZ(p1.X, p1.Y, p1.Z);
            XYZ pp2 = app.Application.Create.NewXYZ(p2.X, p2.Y, p2.Z);

            XYZ ppOrigin = app.Application.Create.NewXYZ(point.X, point.Y, point.Z);

            double partTriangle1 = GetAreaFromPartTriangle(ppOrigin, pp1, pp2);
            double partTriangle2 = GetAreaFromPartTriangle(ppOrigin, pp2, pp0);
            double partTriangle3 = GetAreaFromPartTriangle(ppOrigin, pp0, pp1);

            double sumPartTriangle = partTriangle1 + partTriangle2 + partTriangle3;

            double originalTriangle = GetAreaFromPartTriangle(pp0, pp1, pp2);

            if ((sumPartTriangle - tolerance) > originalTriangle)
                return false;

            return true;
        }

        /// <summary>
        /// Returns the axis-aligned bounding box of the corners and its midpoint, which is not the
        /// centroid. For (0,0,0), (4,0,0), (0,3,0), min is (0,0,0), max is (4,3,0) and center is
        /// (2,1.5,0), while the centroid is (4/3,1,0).
        /// </summary>
        public void GetCenter(out XYZ center, out XYZ min, out XYZ max)
        {
            double minx = p0.X;
            double miny = p0.Y;
            double minz = p0.Z;

            double maxx = p0.X;
            double maxy = p0.Y;
            double maxz = p0.Z;

            if (p1.X < minx)
                minx = p1.X;
            if (p2.X < minx)
                minx = p2.X;

            if (p1.Y < miny)
                miny = p1.Y;
            if (p2.Y < miny)
                miny = p2.Y;

            if (p1.Z < minz)
                minz = p1.Z;
            if (p2.Z < minz)
                minz = p2.Z;



            if (p1.X > maxx)
                maxx = p1.X;
            if (p2.X > maxx)
                maxx = p2.X;

            if (p1.Y > maxy)
                maxy = p1.Y;
            if (p2.Y > maxy)
                maxy = p2.Y;

            if (p1.Z > maxz)
                maxz = p1.Z;
            if (p2.Z > maxz)
                maxz = p2.Z;



            center = app.Application.Create.NewXYZ(minx + (maxx - minx) / 2, miny + (maxy - miny) / 2, minz + (maxz - minz) / 2);
            min = app.Application.Create.NewXYZ(minx, miny, minz);
            max = app.Application.Create.NewXYZ(maxx, maxy, maxz);
           
        }

        private XYZ GetNormal()
        {
            return GetNormal(false);
        }

        /// <summary>
        /// Normal of the corners taken in p0, p1, p2 order by the right-hand rule; onlyPositiveZ
        /// flips it so Z is not negative, e.g. (0,0,-1) becomes (0,0,1).
        /// </summary>
        private XYZ GetNormal(bool onlyPositiveZ)
        {
            XYZ a = app.Application.Create.NewXYZ(p1.Subtract(p0));
            XYZ b = app.Application.Create.NewXYZ(p2.Subtract(p0));

            XYZ normal = a.CrossProduct(b).Normalize();

            if (onlyPositiveZ)
                if (normal.Z >= 0)
                    return normal;
                else
                    return normal.Negate();

            return normal;
        }

        /// <summary>
        /// Gathers the points where this triangle's edges meet t, as returned by
        /// GetIntersectionPoint, skipping any for which ContainsCirca reports a match. It returns a
        /// line only when exactly two points remain; zero, one or three points give null.
        /// </summary>
        public Autodesk.Revit.DB.Line GetIntersectionLine(Triangle t)
        {
            List<Autodesk.Revit.DB.Line> edges1 = GetEdgeList();
            List<Autodesk.Revit.DB.Line> edges2 = t.GetEdgeList();
            List<XYZ> intersectionPoints = new List<XYZ>();

            foreach (Autodesk.Revit.DB.Line edge in edges1)
            {
                XYZ intersetionPoint = RevitTCPServerPlugin.GetIntersectionPoint(app, edge, t, 0);
                if (intersetionPoint != null && !RevitTCPServerPlugin.ContainsCirca(ref intersectionPoints, intersetionPoint))
                    intersectionPoints.Add(intersetionPoint);
            }

            if (intersectionPoints.Count == 2)
                return RevitTCPServerPlugin.CreateLine(app, intersectionPoints[0], intersectionPoints[1]);

            return null;
        }

    }
}
