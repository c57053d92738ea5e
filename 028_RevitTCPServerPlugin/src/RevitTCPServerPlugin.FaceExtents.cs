/*
 * Computes extents and corner points of Revit faces, point lists and lines, formats distances, and
 * flattens planar faces into 2D triangle groups. Every extents helper scans coordinates against
 * starting bounds of plus and minus one million, then derives a center and other values from the
 * resulting axis-aligned box. GetLowerLeftPointFromFace and its list variant use the face extents
 * to place four corners along world Z and a computed right direction.
 * GetTriangleGroup2DFromFaceList2 triangulates each face and rotates its outline into the XY
 * plane. It measures that outline with GetExtends, shifts each triangle by the outline's minimum
 * corner, and wraps it as a Triangle2D in one shared group.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.UI.Selection;
#endregion

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        #region Methods
        /// <summary>
        /// Merges the outlines of all faces into one axis-aligned box. Both end points of every
        /// curve count, so the bulge of a curved edge between its ends is ignored. Width is the
        /// plan diagonal of the box and height its Z span: faces spanning (0,0,0) to (3,4,2) give
        /// dx 3, dy 4, width 5, height 2 and center (1.5,2,1). An empty list keeps the starting
        /// bounds, which gives a height of -2000000.
        /// </summary>
        public static void GetExtendsFromPlanarFaceList(UIApplication app, List<PlanarFace> faces, out double faceWidth, out double faceHeight, out XYZ center)
        {
            // Starting bounds: any coordinate between plus and minus one million replaces them on
            // its first comparison.
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            foreach (Face face in faces)
            {
                // Every curve array returned by GetEdgesFromFace counts equally toward the box.
                CurveArrArray edges = GetEdgesFromFace(app, face, true);

                foreach (CurveArray curveArray in edges)
                {
                    foreach (Curve curve in curveArray)
                    {
                        // Start point first; the same six comparisons repeat below for the end
                        // point, because the two ends of a curve can lie on opposite sides of the
                        // box.
                        if (curve.get_EndPoint(0).X < minX)
                        {
                            minX = curve.get_EndPoint(0).X;
                        }
                        if (curve.get_EndPoint(0).X > maxX)
                        {
                            maxX = curve.get_EndPoint(0).X;
                        }
                        if (curve.get_EndPoint(0).Y < minY)
                        {
                            minY = curve.get_EndPoint(0).Y;
                        }
                        if (curve.get_EndPoint(0).Y > maxY)
                        {
                            maxY = curve.get_EndPoint(0).Y;
                        }
                        if (curve.get_EndPoint(0).Z < minZ)
                        {
                            minZ = curve.get_EndPoint(0).Z;
                        }
                        if (curve.get_EndPoint(0).Z > maxZ)
                        {
                            maxZ = curve.get_EndPoint(0).Z;
                        }

                        // A point already seen never moves the bounds, so end points shared by
                        // neighbouring curves do no harm.
                        if (curve.get_EndPoint(1).X < minX)
                        {
                            minX = curve.get_EndPoint(1).X;
                        }
                        if (curve.get_EndPoint(1).X > maxX)
                        {
                            maxX = curve.get_EndPoint(1).X;
                        }
                        if (curve.get_EndPoint(1).Y < minY)
                        {
                            minY = curve.get_EndPoint(1).Y;
                        }
                        if (curve.get_EndPoint(1).Y > maxY)
                        {
                            maxY = curve.get_EndPoint(1).Y;
                        }
                        if (curve.get_EndPoint(1).Z < minZ)
                        {
                            minZ = curve.get_EndPoint(1).Z;
                        }
                        if (curve.get_EndPoint(1).Z > maxZ)
                        {
                            maxZ = curve.get_EndPoint(1).Z;
                        }

                    }
                }
            }

            double dx = maxX - minX;
            double dy = maxY - minY;
            double dz = maxZ - minZ;

            // The plan diagonal is used rather than dx or dy alone, so a wall face running at an
            // angle still gets its full horizontal length: dx 3 and dy 4 give 5.
            faceWidth = Math.Sqrt(dx * dx + dy * dy);
            faceHeight = dz;
            // Midpoint of the box on each axis, e.g. X running from 0 to 3 gives 1.5.
            center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ) / 2);
        }

        /// <summary>
        /// Single-face form of GetExtendsFromPlanarFaceList with the same box, width, height and
        /// center rules; it accepts any Face, not only a PlanarFace.
        /// </summary>
        public static void GetExtendsFromPlanarFace(UIApplication app, Face face, out double faceWidth, out double faceHeight, out XYZ center)
        {
            CurveArrArray edges = GetEdgesFromFace(app, face, true);

            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            foreach (CurveArray curveArray in edges)
            {
                foreach (Curve curve in curveArray)
                {
                    if (curve.get_EndPoint(0).X < minX)
                    {
                        minX = curve.get_EndPoint(0).X;
                    }
                    if (curve.get_EndPoint(0).X > maxX)
                    {
                        maxX = curve.get_EndPoint(0).X;
                    }
                    if (curve.get_EndPoint(0).Y < minY)
                    {
                        minY = curve.get_EndPoint(0).Y;
                    }
                    if (curve.get_EndPoint(0).Y > maxY)
                    {
                        maxY = curve.get_EndPoint(0).Y;
                    }
                    if (curve.get_EndPoint(0).Z < minZ)
                    {
                        minZ = curve.get_EndPoint(0).Z;
                    }
                    if (curve.get_EndPoint(0).Z > maxZ)
                    {
                        maxZ = curve.get_EndPoint(0).Z;
                    }

                    if (curve.get_EndPoint(1).X < minX)
                    {
                        minX = curve.get_EndPoint(1).X;
                    }
                    if (curve.get_EndPoint(1).X > maxX)
                    {
                        maxX = curve.get_EndPoint(1).X;
                    }
                    if (curve.get_EndPoint(1).Y < minY)
                    {
                        minY = curve.get_EndPoint(1).Y;
                    }
                    if (curve.get_EndPoint(1).Y > maxY)
                    {
                        maxY = curve.get_EndPoint(1).Y;
                    }
                    if (curve.get_EndPoint(1).Z < minZ)
                    {
                        minZ = curve.get_EndPoint(1).Z;
                    }
                    if (curve.get_EndPoint(1).Z > maxZ)
                    {
                        maxZ = curve.get_EndPoint(1).Z;
                    }

                }
            }

            double dx = maxX - minX;
            double dy = maxY - minY;
            double dz = maxZ - minZ;

            // For a horizontal face dz is 0, so the height is 0 and the width is the plan diagonal
            // of the whole face.
            faceWidth = Math.Sqrt(dx * dx + dy * dy);
            faceHeight = dz;
            center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ) / 2);
        }

        /// <summary>
        /// Places four rectangle corners around the face's box center: up and down by half the
        /// height along world Z, left and right by half the width along rightDir. With center
        /// (1.5,2,1), width 5, height 2 and rightDir (0.6,0.8,0), lowerLeft is (1.5,2,1) minus
        /// (0,0,1) minus 2.5*(0.6,0.8,0), which is (0,0,0), and upperRight is (3,4,2).
        /// </summary>
        public static void GetLowerLeftPointFromFace(UIApplication app, PlanarFace planarFace, out XYZ lowerLeftPoint, out XYZ lowerRightPoint, out XYZ upperLeftPoint, out XYZ upperRightPoint, out XYZ rightDir, out double faceWidth, out double faceHeight)
        {
            // GetExtendsFromPlanarFace assigns all three outputs, so these zeros are always
            // replaced.
            faceWidth = 0;
            faceHeight = 0;
            XYZ center = null;
            GetExtendsFromPlanarFace(app, planarFace, out faceWidth, out faceHeight, out center);

            try
            {
                // Any exception from GetFaceNormal or FindRightDirection is logged, and the method
                // carries on with a view direction instead of failing.
                rightDir = FindRightDirection(app, GetFaceNormal(planarFace));
            }
            catch (Exception e)
            {
                Log("Error", e);
                // Of these two fallback assignments, the second one, the active graphical view's
                // right direction, is the value that remains.
                rightDir = app.ActiveUIDocument.Document.ActiveView.RightDirection;
                rightDir = app.ActiveUIDocument.ActiveGraphicalView.RightDirection;
            }

            // Negated BasisZ selects the lower edge and negated rightDir the left side; the other
            // three corners flip one or both of these signs.
            lowerLeftPoint = center.Add(XYZ.BasisZ.Negate().Multiply(faceHeight / 2)).Add(rightDir.Negate().Multiply(faceWidth / 2));
            upperLeftPoint = center.Add(XYZ.BasisZ.Multiply(faceHeight / 2)).Add(rightDir.Negate().Multiply(faceWidth / 2));
            lowerRightPoint = center.Add(XYZ.BasisZ.Negate().Multiply(faceHeight / 2)).Add(rightDir.Multiply(faceWidth / 2));
            upperRightPoint = center.Add(XYZ.BasisZ.Multiply(faceHeight / 2)).Add(rightDir.Multiply(faceWidth / 2));

        }

        /// <summary>
        /// Builds corners the same way as GetLowerLeftPointFromFace, but over the merged box of all
        /// faces, and takes the right direction from the first face only.
        /// </summary>
        public static void GetLowerLeftPointFromFaceList(UIApplication app, List<PlanarFace> planarFaces, out XYZ lowerLeftPoint, out XYZ lowerRightPoint, out XYZ upperLeftPoint, out XYZ upperRightPoint, out XYZ rightDir, out double faceWidth, out double faceHeight)
        {
            faceWidth = 0;
            faceHeight = 0;
            XYZ center = null;
            GetExtendsFromPlanarFaceList(app, planarFaces, out faceWidth, out faceHeight, out center);

            try
            {
                // A planar face has the same normal everywhere, so UV (0.5,0.5) stands for any
                // point. An empty list throws on planarFaces[0] inside this try, so it is logged
                // and handled by the view-direction fallback.
                rightDir = FindRightDirection(app, planarFaces[0].ComputeNormal(new UV(0.5, 0.5)));
            }
            catch (Exception e)
            {
                Log("Error", e);
                rightDir = app.ActiveUIDocument.Document.ActiveView.RightDirection;
                rightDir = app.ActiveUIDocument.ActiveGraphicalView.RightDirection;
            }

            lowerLeftPoint = center.Add(XYZ.BasisZ.Negate().Multiply(faceHeight / 2)).Add(rightDir.Negate().Multiply(faceWidth / 2));
            upperLeftPoint = center.Add(XYZ.BasisZ.Multiply(faceHeight / 2)).Add(rightDir.Negate().Multiply(faceWidth / 2));
            lowerRightPoint = center.Add(XYZ.BasisZ.Negate().Multiply(faceHeight / 2)).Add(rightDir.Multiply(faceWidth / 2));
            upperRightPoint = center.Add(XYZ.BasisZ.Multiply(faceHeight / 2)).Add(rightDir.Multiply(faceWidth / 2));

        }

        public static Curve GetCurveFromEdge(UIApplication app, Edge edge)
        {
            // Returns the edge's geometry through Edge.AsCurve so callers can read end points and
            // apply transforms.
            return edge.AsCurve();
        }

        /// <summary>
        /// Axis-aligned box of a point list, returned as four corners and a center. minUpper lies
        /// above minLower, and maxLower lies beside it along X, all at minY. For points (0,0,0) and
        /// (2,3,4) the corners are (0,0,0), (0,0,4), (2,0,0) and (2,3,4). The list is passed by ref
        /// but only read.
        /// </summary>
        public static void GetExtends(UIApplication app, ref List<XYZ> inputPoints, out XYZ minLower, out XYZ minUpper, out XYZ maxLower, out XYZ maxUpper, out XYZ center)
        {
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            foreach (XYZ xyz in inputPoints)
            {
                if (xyz.X < minX)
                {
                    minX = xyz.X;
                }
                if (xyz.X > maxX)
                {
                    maxX = xyz.X;
                }
                if (xyz.Y < minY)
                {
                    minY = xyz.Y;
                }
                if (xyz.Y > maxY)
                {
                    maxY = xyz.Y;
                }
                if (xyz.Z < minZ)
                {
                    minZ = xyz.Z;
                }
                if (xyz.Z > maxZ)
                {
                    maxZ = xyz.Z;
                }
            }

            minLower = app.Application.Create.NewXYZ(minX, minY, minZ);
            maxUpper = app.Application.Create.NewXYZ(maxX, maxY, maxZ);
            minUpper = app.Application.Create.NewXYZ(minX, minY, maxZ);
            maxLower = app.Application.Create.NewXYZ(maxX, minY, minZ);
            // The X and Y of the center are midpoints, e.g. X from 0 to 2 gives 1.
            center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ));
        }

        /// <summary>
        /// Same scan as the overload above, but it returns only the low and high corners and the
        /// center. GetTriangleGroup2DFromFaceList2 uses it to find how far the flattened outline
        /// must be shifted.
        /// </summary>
        public static void GetExtends(UIApplication app, ref List<XYZ> inputPoints, out XYZ min, out XYZ max, out XYZ center)
        {
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            foreach (XYZ xyz in inputPoints)
            {
                if (xyz.X < minX)
                {
                    minX = xyz.X;
                }
                if (xyz.X > maxX)
                {
                    maxX = xyz.X;
                }
                if (xyz.Y < minY)
                {
                    minY = xyz.Y;
                }
                if (xyz.Y > maxY)
                {
                    maxY = xyz.Y;
                }
                if (xyz.Z < minZ)
                {
                    minZ = xyz.Z;
                }
                if (xyz.Z > maxZ)
                {
                    maxZ = xyz.Z;
                }
            }

            min = app.Application.Create.NewXYZ(minX, minY, minZ);
            max = app.Application.Create.NewXYZ(maxX, maxY, maxZ);
            center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ));
        }

        /// <summary>
        /// Plan box of a set of lines. Both end points of each line are gathered through
        /// GetEndPoint and scanned, and only X and Y reach the float PointF outputs.
        /// </summary>
        public static void GetExtends(UIApplication app, ref List<Line> inputLines, out System.Drawing.PointF min, out System.Drawing.PointF max, out System.Drawing.PointF center)
        {
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            List<XYZ> tmpList = new List<XYZ>();
            for (Int32 i = 0; i < inputLines.Count; i++)
            {
                tmpList.Add(GetEndPoint(inputLines[i], 0));
                tmpList.Add(GetEndPoint(inputLines[i], 1));
            }

            // Scans the gathered end points with the same min/max rules as the XYZ overloads.
            foreach (XYZ xyz in tmpList)
            {
                if (xyz.X < minX)
                {
                    minX = xyz.X;
                }
                if (xyz.X > maxX)
                {
                    maxX = xyz.X;
                }
                if (xyz.Y < minY)
                {
                    minY = xyz.Y;
                }
                if (xyz.Y > maxY)
                {
                    maxY = xyz.Y;
                }
                if (xyz.Z < minZ)
                {
                    minZ = xyz.Z;
                }
                if (xyz.Z > maxZ)
                {
                    maxZ = xyz.Z;
                }
            }

            min = new System.Drawing.PointF((float)minX, (float)minY);
            max = new System.Drawing.PointF((float)maxX, (float)maxY);
            // Midpoint of the plan box in float, e.g. min (0,0) and max (4,2) give (2,1).
            center = new System.Drawing.PointF((float)minX + ((float)maxX - (float)minX) / 2, (float)minY + ((float)maxY - (float)minY) / 2);
        }

        /// <summary>
        /// Returns the first point with the largest Y; the test is strict, so a later point with an
        /// equal Y does not replace it. An empty list returns null, and if every Y is at or below
        /// -1000000 the first point is returned.
        /// </summary>
        public static XYZ GetTopMostPoint(UIApplication app, List<XYZ> points2D)
        {
            if (points2D.Count > 0)
            {
                double top = -1000000;
                XYZ p = points2D[0];

                foreach (XYZ point in points2D)
                {
                    if (point.Y > top)
                    {
                        p = point;
                        top = point.Y;
                    }

                }
                return p;
            }

            return null;

        }

        /// <summary>
        /// Returns the box corner (maxX, minY, minZ) from GetExtends, which need not be one of the
        /// inputs: points (0,1,0) and (2,3,0) give (2,1,0).
        /// </summary>
        public static XYZ GetLowerRightMostPoint(UIApplication app, List<XYZ> points2D, bool onlyTriangle)
        {

            // These placeholder points are replaced by the out parameters of GetExtends.
            XYZ minLower = app.Application.Create.NewXYZ();
            XYZ minUpper = app.Application.Create.NewXYZ();
            XYZ maxLower = app.Application.Create.NewXYZ();
            XYZ maxUpper = app.Application.Create.NewXYZ();
            XYZ center = app.Application.Create.NewXYZ();

            GetExtends(app, ref points2D, out minLower, out minUpper, out maxLower, out maxUpper, out center);

            return maxLower;

        }

        /// <summary>
        /// Returns the box corner (minX, minY, minZ); for points (0,1,0) and (2,3,0) this is
        /// (0,1,0).
        /// </summary>
        public static XYZ GetLowerLeftMostPoint(UIApplication app, List<XYZ> points2D, bool onlyTriangle)
        {

            XYZ minLower = app.Application.Create.NewXYZ();
            XYZ minUpper = app.Application.Create.NewXYZ();
            XYZ maxLower = app.Application.Create.NewXYZ();
            XYZ maxUpper = app.Application.Create.NewXYZ();
            XYZ center = app.Application.Create.NewXYZ();

            GetExtends(app, ref points2D, out minLower, out minUpper, out maxLower, out maxUpper, out center);

            return minLower;

        }

        /// <summary>
        /// Revit stores lengths in feet. The value is scaled by mdMeterPerFeet, printed through
        /// Format with two decimals, and given an " m" suffix.
        /// </summary>
        public static string GetDistInMeters(double distInFeet)
        {
            return Format(distInFeet * mdMeterPerFeet) + " m";
        }

        /// <summary>
        /// Precision is fixed at 2, so of the three precision branches only the first is taken:
        /// 1.234 becomes "1.23" and 3 becomes "3.00".
        /// </summary>
        public static string Format(double d)
        {
            int precision = 2;

            string text = "";
            // Magnitudes below 1e-8 print as a plain "0" with no decimals, so tiny values,
            // negative ones included, come out as zero.
            if (Math.Abs(d) < 0.00000001)
            {
                d = 0;
                text = string.Format("{0:0}", d);
            }
            else
            {
                if (precision == 2)
                {
                    text = string.Format("{0:0.00}", d);
                }
                if (precision == 4)
                {
                    text = string.Format("{0:0.0000}", d);
                }
                if (precision == 6)
                {
                    text = string.Format("{0:0.000000}", d);
                }
                //workaround for different decimal symbols
                text = text.Replace(",", ".");
            }

            return text;
        }

        public static XYZ GetAsXYZ(UIApplication app, UV p2D)
        {
            // Lifts a UV point onto the Z=0 plane, with U becoming X and V becoming Y.
            return app.Application.Create.NewXYZ(p2D.U, p2D.V, 0);
        }

        /// <summary>
        /// Plain Euclidean distance in the plane: (0,0) to (3,4) gives 5.
        /// </summary>
        public static double GetDistance(PXUV a, PXUV b)
        {
            double dx = b.X - a.X;
            double dy = b.Y - a.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>
        /// Plan box of integer System.Drawing points. Values are compared as doubles and returned
        /// as floats, so points (1,2) and (5,8) give min (1,2), max (5,8) and center (3,5).
        /// </summary>
        public static void GetExtends(UIApplication app, ref List<System.Drawing.Point> inputPoints, out System.Drawing.PointF min, out System.Drawing.PointF max, out System.Drawing.PointF center)
        {
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;

            foreach (System.Drawing.Point p in inputPoints)
            {
                if (p.X < minX)
                {
                    minX = p.X;
                }

                if (p.X > maxX)
                {
                    maxX = p.X;
                }

                if (p.Y < minY)
                {
                    minY = p.Y;
                }

                if (p.Y > maxY)
                {
                    maxY = p.Y;
                }
            }

            min = new System.Drawing.PointF((float)minX, (float)minY);
            max = new System.Drawing.PointF((float)maxX, (float)maxY);
            center = new System.Drawing.PointF((float)minX + ((float)maxX - (float)minX) / 2, (float)minY + ((float)maxY - (float)minY) / 2);
        }

        /// <summary>
        /// Same XYZ scan as the other overloads but returns a float plan box; Z bounds are
        /// gathered, yet only X and Y are returned.
        /// </summary>
        public static void GetExtends(UIApplication app, ref List<XYZ> inputPoints, out System.Drawing.PointF min, out System.Drawing.PointF max, out System.Drawing.PointF center)
        {
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            double minZ = 1000000;
            double maxZ = -1000000;

            foreach (XYZ xyz in inputPoints)
            {
                if (xyz.X < minX)
                {
                    minX = xyz.X;
                }
                if (xyz.X > maxX)
                {
                    maxX = xyz.X;
                }
                if (xyz.Y < minY)
                {
                    minY = xyz.Y;
                }
                if (xyz.Y > maxY)
                {
                    maxY = xyz.Y;
                }
                if (xyz.Z < minZ)
                {
                    minZ = xyz.Z;
                }
                if (xyz.Z > maxZ)
                {
                    maxZ = xyz.Z;
                }
            }

            min = new System.Drawing.PointF((float)minX, (float)minY);
            max = new System.Drawing.PointF((float)maxX, (float)maxY);
            center = new System.Drawing.PointF((float)minX + ((float)maxX - (float)minX) / 2, (float)minY + ((float)maxY - (float)minY) / 2);
        }

        /// <summary>
        /// Flattens planar faces into 2D triangles held by one TriangleGroup2D. Each face is
        /// triangulated and its drawable triangles are kept. When the normal's Z is not exactly 1,
        /// the face outline goes through GetTransformToZ and a rotation about world Z so that its
        /// XY extents can be found. Each triangle then takes the same transforms plus a shift by
        /// the negated minimum corner, and its three vertices become a Triangle2D linked to the
        /// group.
        /// </summary>
        public static TriangleGroup2D GetTriangleGroup2DFromFaceList2(UIApplication app, List<PlanarFace> faces, bool subtract)
        {
            // A single group collects triangles from every face; subtract is passed to its
            // constructor unchanged.
            TriangleGroup2D triangleGroup2D = new TriangleGroup2D(app, subtract);
            XYZ transformLower = app.Application.Create.NewXYZ(0, 0, 0);

            double mdWidth = 0;
            double mdHeight = 0;
            XYZ rightDirection = null;

            XYZ lowerLeft = null;
            XYZ lowerRight = null;
            XYZ upperLeft = null;
            XYZ upperRight = null;

            GetLowerLeftPointFromFaceList(app, faces, out lowerLeft, out lowerRight, out upperLeft, out upperRight, out rightDirection, out mdWidth, out mdHeight);

            // alEdgePoints is created once and never cleared, so the extents found after each face
            // include outline points from every face handled so far.
            List<XYZ> alEdgePoints = new List<XYZ>();
            List<Triangle3D> triangles = new List<Triangle3D>();

            // The normal of the first face drives every orientation choice for all faces. An empty
            // list throws here, outside any try.
            PXXYZ normal = new PXXYZ(faces[0].ComputeNormal(new UV(0.5, 0.5)));

            foreach (PlanarFace face in faces)
            {
                Mesh faceMesh = null;
                // Triangulate produces the mesh whose triangles are converted into Triangle3D
                // objects below.
                faceMesh = (face as Face).Triangulate();
                triangles.Clear();

                for (int iTriangle = 0; iTriangle < faceMesh.NumTriangles; iTriangle++)
                {
                    MeshTriangle triangle = faceMesh.get_Triangle(iTriangle);
                    Triangle3D newTriangle = new Triangle3D(app, new PXXYZ(triangle.get_Vertex(0)), new PXXYZ(triangle.get_Vertex(1)), new PXXYZ(triangle.get_Vertex(2)), normal);
                    // Only triangles that Triangle3D marks as drawable are kept; the others never
                    // reach the group.
                    if (newTriangle.isDrawable == true)
                    {
                        triangles.Add(newTriangle);
                    }
                }

                // The triangles list is cleared for each face, so only this face's triangles are
                // processed with its transforms and outline.
                foreach (Triangle3D triangle in triangles)
                {
                    CurveArray triangleEdges = new CurveArray();
                    // zeroVector is the shared first-face normal as an XYZ, which GetTransformToZ
                    // receives below.
                    XYZ zeroVector = app.Application.Create.NewXYZ(normal.X, normal.Y, normal.Z);
                    XYZ faceCenter = GetCenterOfFace(app, face);
                    XYZ alignAngle = XYZ.BasisX;

                    // A normal at right angles to Z marks a vertical face.
                    if (AlmostEqual(zeroVector.AngleTo(XYZ.BasisZ), Math.PI / 2))
                    {
                        alignAngle = XYZ.BasisZ;
                    }

                    // The triangle normal is flattened onto the XY plane by zeroing its Z before
                    // FindRightDirection sees it: a normal (0.6,0,0.8) becomes (0.6,0,0).
                    XYZ triangleNormalVec = app.Application.Create.NewXYZ(triangle.normal.GetAsXYZ(app));
                    PXXYZ pxTriangleNormalVec = new PXXYZ(triangleNormalVec);
                    pxTriangleNormalVec.Z = 0;
                    triangleNormalVec = app.Application.Create.NewXYZ(pxTriangleNormalVec.X, pxTriangleNormalVec.Y, pxTriangleNormalVec.Z);

                    XYZ rightDir = FindRightDirection(app, triangleNormalVec);
                    // When the shared normal points toward +X, the right direction is reversed.
                    if (normal.X > 0)
                    {
                        rightDir = FindRightDirection(app, triangleNormalVec).Negate();
                    }

                    if (normal.Z != 1) //Don't rotate faces that are already in the Z plane
                    {
                        alignAngle = rightDir;
                        if (normal.X > 0)
                        {
                            alignAngle = rightDir.Negate();
                        }


                        // AngleTo returns an unsigned angle from 0 to pi; rightDir (0,1,0) gives
                        // pi/2.
                        double alignRotationAngle = app.Application.Create.NewXYZ(XYZ.BasisX).AngleTo(rightDir);

                        // For normals pointing toward +X, half a turn is added, so pi/2 becomes
                        // 3pi/2.
                        if (normal.X > 0)
                        {
                            alignRotationAngle = alignRotationAngle + Math.PI;
                        }

                        Transform transformToXY = GetTransformToZ(zeroVector);    //Transform to align the surfaceNormal with axis
                        // The rotation turns about the world Z axis through the face center, by
                        // the angle computed above.
                        Transform rotationTransform = PXTransform.get_Rotation(GetCenterOfFace(app, face), XYZ.BasisZ, alignRotationAngle);
                        Transform alignTransform = transformToXY.Multiply(rotationTransform);

                        List<Curve> faceCurves = new List<Curve>();
                        EdgeArrayArray edgeArrayArray = (face as Face).EdgeLoops;
                        foreach (EdgeArray edgeArray in edgeArrayArray)
                        {
                            for (int i = 0; i < edgeArray.Size; i++)
                            {
                                Curve edge = GetCurveFromEdge(app, edgeArray[i]);
                                // Outline curves are aligned first and rotated second. The
                                // triangle edges below follow the same order, so the outline and
                                // the triangles end up in one frame.
                                faceCurves.Add(edge.get_Transformed(transformToXY).get_Transformed(rotationTransform));
                            }
                        }

                        CurveArray triangleCurves = triangle.GetEdges(app);

                        foreach (Curve triangleCurve in faceCurves)
                        {
                            // Both ends of every transformed outline curve feed the extents that
                            // decide transformBack.
                            alEdgePoints.Add(triangleCurve.get_EndPoint(0));
                            alEdgePoints.Add(triangleCurve.get_EndPoint(1));
                        }
                    }
                    else
                    {
                        // Faces already in the Z plane contribute their raw outline end points
                        // with no transform.
                        EdgeArrayArray edgeArrayArray = (face as Face).EdgeLoops;
                        foreach (EdgeArray edgeArray in edgeArrayArray)
                        {
                            for (int i = 0; i < edgeArray.Size; i++)
                            {
                                Curve edge = GetCurveFromEdge(app, edgeArray[i]);
                                alEdgePoints.Add(edge.get_EndPoint(0));
                                alEdgePoints.Add(edge.get_EndPoint(1));
                            }
                        }
                    }

                }

                XYZ min = null; XYZ max = null; XYZ center = null;
                // The lowest gathered coordinates set the shift; width and height are the plan
                // span of the outline.
                GetExtends(app, ref alEdgePoints, out min, out max, out center);
                double width = max.X - min.X;
                double height = max.Y - min.Y;

                // Translating by the negated minimum moves that corner to the origin: a min of
                // (2,5,1) shifts every point by (-2,-5,-1).
                XYZ negativeTransform = app.Application.Create.NewXYZ(min.Negate());
                Transform transformBack = PXTransform.get_Translation(negativeTransform);   //Transforms the face back to the projection reference point

                // Second pass over the same triangles. The orientation values are recomputed
                // exactly as in the first pass, so each triangle gets the transforms its outline
                // got.
                foreach (Triangle3D triangle in triangles)
                {
                    CurveArray triangleEdges = new CurveArray();
                    XYZ zeroVector = app.Application.Create.NewXYZ(normal.X, normal.Y, normal.Z);
                    XYZ faceCenter = GetCenterOfFace(app, face);
                    XYZ alignAngle = XYZ.BasisX;

                    if (AlmostEqual(zeroVector.AngleTo(XYZ.BasisZ), Math.PI / 2))
                    {
                        alignAngle = XYZ.BasisZ;
                    }

                    XYZ triangleNormalVec = app.Application.Create.NewXYZ(triangle.normal.GetAsXYZ(app));
                    PXXYZ pxTriangleNormalVec = new PXXYZ(triangleNormalVec);
                    pxTriangleNormalVec.Z = 0;
                    triangleNormalVec = app.Application.Create.NewXYZ(pxTriangleNormalVec.X, pxTriangleNormalVec.Y, pxTriangleNormalVec.Z);

                    XYZ rightDir = FindRightDirection(app, triangleNormalVec);
                    if (normal.X > 0)
                    {
                        rightDir = FindRightDirection(app, triangleNormalVec).Negate();
                    }

                    // When this block is skipped, the face already lies flat and its triangle edges
                    // are only shifted by transformBack.
                    if (normal.Z != 1) //Don't rotate faces that are already in the Z plane
                    {
                        alignAngle = rightDir;
                        if (normal.X > 0)
                        {
                            alignAngle = rightDir.Negate();
                        }

                        double alignRotationAngle = app.Application.Create.NewXYZ(XYZ.BasisX).AngleTo(rightDir);

                        if (normal.X > 0)
                        {
                            alignRotationAngle = alignRotationAngle + Math.PI;
                        }

                        Transform transformToXY = GetTransformToZ(zeroVector);    //Transform to align the surfaceNormal with axis
                        Transform rotationTransform = PXTransform.get_Rotation(GetCenterOfFace(app, face), XYZ.BasisZ, alignRotationAngle);
                        Transform alignTransform = transformToXY.Multiply(rotationTransform);

                        List<Curve> faceCurves = new List<Curve>();
                        EdgeArrayArray edgeArrayArray = (face as Face).EdgeLoops;
                        foreach (EdgeArray edgeArray in edgeArrayArray)
                        {
                            for (int i = 0; i < edgeArray.Size; i++)
                            {
                                Curve edge = GetCurveFromEdge(app, edgeArray[i]);
                                faceCurves.Add(edge.get_Transformed(transformToXY).get_Transformed(rotationTransform));
                            }
                        }

                        CurveArray triangleCurves = triangle.GetEdges(app);
                        List<Curve> originalCurve = new List<Curve>();
                        List<Curve> curvesTransformedToXY = new List<Curve>();

                        foreach (Curve curve in triangleCurves)
                        {
                            originalCurve.Add(curve);
                            // Triangle edges follow the same path as the outline, transformToXY
                            // first and then the rotation.
                            curvesTransformedToXY.Add(curve.get_Transformed(transformToXY).get_Transformed(rotationTransform));

                        }

                        List<Curve> curvesTransformedToXYandBack = new List<Curve>();
                        foreach (Curve curve in curvesTransformedToXY)
                        {
                            // The shift by transformBack then places them in the outline's
                            // origin-based frame.
                            curvesTransformedToXYandBack.Add(curve.get_Transformed(transformBack));
                        }

                        CurveArray curveArrayTransformedToXYandBack = new CurveArray();
                        foreach (Curve curve in originalCurve)
                        {
                            curveArrayTransformedToXYandBack.Append(curve.get_Transformed(transformToXY).get_Transformed(rotationTransform).get_Transformed(transformBack));
                        }

                        List<Curve> borderLines = new List<Curve>();
                        CurveArray borderLinesArray = new CurveArray();

                        //Add Border Lines
                        borderLinesArray.Append((app.Application.Create.NewLineBound(app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(0, height, 0))).get_Transformed(transformBack.Inverse).get_Transformed(rotationTransform.Inverse).get_Transformed(transformToXY.Inverse));
                        borderLinesArray.Append((app.Application.Create.NewLineBound(app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(width, 0, 0))).get_Transformed(transformBack.Inverse).get_Transformed(rotationTransform.Inverse).get_Transformed(transformToXY.Inverse));
                        borderLinesArray.Append((app.Application.Create.NewLineBound(app.Application.Create.NewXYZ(width, 0, 0), app.Application.Create.NewXYZ(width, height, 0))).get_Transformed(transformBack.Inverse).get_Transformed(rotationTransform.Inverse).get_Transformed(transformToXY.Inverse));
                        borderLinesArray.Append((app.Application.Create.NewLineBound(app.Application.Create.NewXYZ(0, height, 0), app.Application.Create.NewXYZ(width, height, 0))).get_Transformed(transformBack.Inverse).get_Transformed(rotationTransform.Inverse).get_Transformed(transformToXY.Inverse));

                        // transformLower was created as (0,0,0) at the start, so this translation
                        // leaves the shifted edges where they are.
                        Transform transformToSmallestValue = PXTransform.get_Translation(transformLower);

                        foreach (Curve curve in curvesTransformedToXYandBack)
                        {
                            triangleEdges.Append(curve.get_Transformed(transformToSmallestValue));
                        }
                    }
                    else
                    {
                        foreach (Curve curve in triangle.GetEdges(app))
                        {
                            triangleEdges.Append(curve.get_Transformed(transformBack));
                        }
                    }

                    // The start point of each of the first three edges, read with GetEndPoint
                    // index 0, becomes one vertex of the 2D triangle.
                    Triangle2D tri2D = new Triangle2D(app, GetEndPoint(triangleEdges[0], 0), GetEndPoint(triangleEdges[1], 0),
                    GetEndPoint(triangleEdges[2], 0));
                    // The back-link and the list entry tie each triangle to the single group
                    // returned at the end.
                    tri2D.triangleGroup2D = triangleGroup2D;
                    triangleGroup2D.Triangles.Add(tri2D);
                }
            }

            // Holds triangles from every face in the order they were processed.
            return triangleGroup2D;
        }
        #endregion
    }
}
