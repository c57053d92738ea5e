/*
 * Geometry helpers for the plugin's static toolset: they turn Revit curves into straight segments,
 * drop duplicate curves, points and directions by tolerance, measure bounding boxes, draw curves
 * into a bitmap, and find the openings and roofs that belong to a room. GetImageFromCurves calls
 * GetBoundingBox to get the offset and scale, then flattens arcs, ellipses and splines through
 * GetStraightLinesFromSimplifiedCurve before drawing. The deduplicating helpers compare endpoints
 * (and, in ContainsExact, midpoints) through the AlmostEqual overloads and keep the first
 * occurrence. GetRoofsByRoom chains GetInnerPoint and GetLeftDirection2 to cast upward rays from
 * just inside each boundary segment, and it needs a 3D view for its ReferenceIntersector. All
 * members are static and share no state.
 */
#region Namespaces

using System;
using System.Net.Sockets;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Xml.Linq;
using Image = System.Drawing.Image;
using Point = Autodesk.Revit.DB.Point;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;

using log4net;
using log4net.Config;
using log4net.Appender;
using System.Drawing.Imaging;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.ExtensibleStorage;

#endregion

namespace RevitTCPServerPlugin {
    // https://forums.autodesk.com/t5/revit-product-family-japanese/revit-api-figure-get-the-axis-of-a-curve-line-arc/td-p/6416054



    [Regeneration(RegenerationOption.Manual)]
    public partial class RevitTCPServerPlugin : IExternalApplication {
        #region Other Tools

        /// <summary>
        /// Returns consecutive straight segments that approximate the curve. Lines, and bound
        /// curves that are not arcs, are sampled at even normalized parameters. Arcs are sampled by
        /// rotating a radius line from the centre through the start point and intersecting it with
        /// the arc. An unbound curve that is not an arc yields an empty list. With divisions 0, a
        /// line keeps only its end point and so yields no segment.
        /// </summary>
        public static List<Curve> GetStraightEvaluatedLinesFromCurve(UIApplication app, Plane plane, Curve c, int divisions) {
            List<Curve> result = new List<Curve>();
            // Example: divisions 2 on a line from (0,0,0) to (4,0,0) evaluates parameters 0, 0.5
            // and 1, which gives two segments of length 2.
            if (c is Line) {
                List<XYZ> points = new List<XYZ>();
                double step = 1.0 / divisions;
                for (int i = 0; i < divisions; i++) {
                    points.Add(c.Evaluate(i * step, true));
                }
                points.Add(c.Evaluate(1, true));
                for (int i = 1; i < points.Count; i++) {
                    result.Add(CreateLine(app, points[i - 1], points[i]));
                }
            }
            else {
                List<XYZ> points = new List<XYZ>();
                // The flag is set only when reading the end point throws. That selects the branch
                // that takes its start point from the tessellation instead of the curve's end
                // points.
                bool isIt = false;
                try {
                    XYZ endPoint = GetEndPoint(c, 1);
                }
                catch {
                    isIt = true;
                }
                if (isIt) {
                    if (c is Arc) {
                        Arc specificCurve = c as Arc;
                        if (null != specificCurve) {
                            var center = specificCurve.Center;
                            var temp = c.Tessellate();
                            // End points cannot be read on this path, so the first tessellated
                            // point serves as the start of the radius line.
                            var firstPoint = temp[0];
                            var lastPoint = temp[temp.Count - 1];
                            var Perimeter = specificCurve.Radius * 2 * Math.PI;
                            var length = specificCurve.Length;
                            // The swept angle is expressed as a multiple of π: length / (2πr) * 2.
                            // A full circle gives 2; with divisions 8 the per-step value is 0.25,
                            // so the loop sweeps angles 0, π/4, …, 2π.
                            var percent = 2 * length / Perimeter;
                            percent = percent / divisions;
                            var standardLine = CreateLine(app, center, firstPoint);
                            var rotationLine = CreateLine(app, center, center.Add(app.Application.Create.NewXYZ(0, 0, 10)));
                            // Runs to divisions: an unbound arc is a full circle, whose last
                            // step meets the start point again and closes it. A rotated line
                            // adds a point only when it meets the curve exactly once.
                            for (int i = 0; i <= divisions; i++) {
                                var angle = percent * i * Math.PI;
                                // This rotation is about the world Z axis through the centre,
                                // while the bound branch below rotates about plane.Normal.
                                var trans = GetRotation(center, app.Application.Create.NewXYZ(0, 0, 1), angle);
                                var st = GetTransformed(standardLine, trans);
                                IntersectionResultArray results = new IntersectionResultArray();
                                SetComparisonResult res = st.Intersect(c, out results);
                                if (res == SetComparisonResult.Overlap && results.IsEmpty == false && results.Size == 1) {
                                    XYZ point = app.Application.Create.NewXYZ(results.get_Item(0).XYZPoint);
                                    points.Add(point);
                                }
                            }
                            // Adjacent hit points are joined in the order they were found, so
                            // fewer than two hits produce no segment.
                            for (int i = 1; i < points.Count; i++) {
                                result.Add(CreateLine(app, points[i - 1], points[i]));
                            }
                        }

                    }
                }
                else {
                    if (c is Arc) {
                        Arc specificCurve = c as Arc;
                        if (null != specificCurve) {
                            var center = specificCurve.Center;
                            var temp = c.Tessellate();
                            // A bound arc has real end points, so the radius line runs to the
                            // arc's own start.
                            var firstPoint = GetEndPoint(specificCurve, 0);
                            var lastPoint = GetEndPoint(specificCurve, 1);
                            var Perimeter = specificCurve.Radius * 2 * Math.PI;
                            var length = specificCurve.Length;
                            var percent = 2 * length / Perimeter;
                            percent = percent / divisions;
                            var standardLine = CreateLine(app, center, firstPoint);
                            var rotationLine = CreateLine(app, center, center.Add(app.Application.Create.NewXYZ(0, 0, 10)));
                            // The loop runs one step past divisions. Example: a half circle of
                            // radius 1 has percent 1; with divisions 4 the angles are 0, π/4, …,
                            // π, and then 1.25π. That last line lies beyond the arc, so it
                            // normally adds nothing, because only a line that meets the arc
                            // exactly once adds a point.
                            for (int i = 0; i <= divisions + 1; i++) {
                                var angle = percent * i * Math.PI;
                                // The rotation runs about the plane normal, so its sign follows
                                // the arc's winding; otherwise the rotated lines would sweep away
                                // from the arc and find no hits.
                                if (!isClockwise(app, specificCurve)) {
                                    angle *= -1;
                                }
                                var trans = GetRotation(center, plane.Normal, angle);
                                var st = GetTransformed(standardLine, trans);

                                IntersectionResultArray results = new IntersectionResultArray();
                                SetComparisonResult res = st.Intersect(c, out results);
                                if (res == SetComparisonResult.Overlap && results.IsEmpty == false && results.Size == 1) {
                                    XYZ point = app.Application.Create.NewXYZ(results.get_Item(0).XYZPoint);
                                    points.Add(point);
                                }
                            }
                            for (int i = 1; i < points.Count; i++) {
                                result.Add(CreateLine(app, points[i - 1], points[i]));
                            }

                            // If no rotated line hit the arc, it is sampled again with the
                            // opposite angle about the plane normal.
                            if (points.Count == 0) {
                                // This retry negates every angle and does not check the winding.
                                for (int i = 0; i <= divisions + 1; i++) {
                                    var angle = -(percent * i) * Math.PI;
                                    var trans = GetRotation(center, plane.Normal, angle);
                                    var st = GetTransformed(standardLine, trans);

                                    IntersectionResultArray results = new IntersectionResultArray();
                                    SetComparisonResult res = st.Intersect(c, out results);
                                    if (res == SetComparisonResult.Overlap && results.IsEmpty == false && results.Size == 1) {
                                        XYZ point = app.Application.Create.NewXYZ(results.get_Item(0).XYZPoint);
                                        points.Add(point);
                                    }
                                }
                                for (int i = 1; i < points.Count; i++) {
                                    result.Add(CreateLine(app, points[i - 1], points[i]));
                                }
                            }
                        }

                    }
                    else {
                        double step = 1.0 / divisions;
                        // The loop stops at divisions before the end point is added. Example:
                        // divisions 4 gives parameters 0, 0.25, 0.5, 0.75 and 1, and so four
                        // segments.
                        for (int i = 0; i < divisions; i++) {
                            points.Add(c.Evaluate(i * step, true));
                        }
                        points.Add(c.Evaluate(1, true));
                        for (int i = 1; i < points.Count; i++) {
                            result.Add(CreateLine(app, points[i - 1], points[i]));
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Flattens every loop into one array, keeping the first curve of each group that
        /// ContainsExact treats as equal. Curves keep the order in which they first appear, and
        /// each new curve is compared with all the curves kept so far.
        /// </summary>
        public static CurveArray GetUniqueCurves(CurveArrArray inputCurvesList) {
            List<Curve> lines = new List<Curve>();
            foreach (CurveArray ca in inputCurvesList) {
                foreach (Curve c in ca) {
                    if (!ContainsExact(ref lines, c)) {
                        lines.Add(c);
                    }
                }
            }

            CurveArray result = new CurveArray();
            foreach (Curve c in lines) {
                result.Append(c);
            }
            return result;
        }

        /// <summary>
        /// Same first-occurrence filtering as the loop-array overload, for a single array.
        /// </summary>
        public static CurveArray GetUniqueCurves(CurveArray inputCurves) {
            List<Curve> lines = new List<Curve>();
            foreach (Curve c in inputCurves) {
                if (!ContainsExact(ref lines, c)) {
                    lines.Add(c);
                }
            }

            CurveArray result = new CurveArray();
            foreach (Curve c in lines) {
                result.Append(c);
            }
            return result;
        }

        /// <summary>
        /// Returns only the points where the curves cross strictly inside both of them. Any hit
        /// that coincides with one of the four end points is dropped. Example: two lines forming an
        /// X give their crossing point, and two lines that only share a corner give an empty list.
        /// </summary>
        public static List<XYZ> GetInnerIntersectionResults(Curve curve1, Curve curve2) {
            List<XYZ> result = new List<XYZ>();
            IntersectionResultArray results = new IntersectionResultArray();
            SetComparisonResult intRes = curve1.Intersect(curve2, out results);
            // When the result is not Overlap, or the array is empty, the empty list is returned.
            if (intRes == SetComparisonResult.Overlap && results.IsEmpty == false) {
                foreach (IntersectionResult res in results) {
                    if (
                        null != res.XYZPoint &&
                        !res.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve1, 0)) &&
                        !res.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve1, 1)) &&
                        !res.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve2, 0)) &&
                        !res.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve2, 1)) &&
                        !result.Contains(res.XYZPoint)
                       ) {
                        result.Add(res.XYZPoint);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Gathers both end points of every curve in the ring and reduces them to distinct points
        /// with ContainsCirca. It then keeps each distinct point for which ContainsCirca, called
        /// with the extra argument 2 against the full endpoint list, returns false.
        /// </summary>
        public static List<XYZ> GetEndings(UIApplication app, CurveArray ring) {
            List<XYZ> endings = new List<XYZ>();
            List<XYZ> points = new List<XYZ>();
            List<XYZ> rawPoints = new List<XYZ>();
            foreach (Curve curve in ring) {
                points.Add(app.Application.Create.NewXYZ(GetEndPoint(curve, 0)));
                points.Add(app.Application.Create.NewXYZ(GetEndPoint(curve, 1)));
            }
            foreach (XYZ pt in points) {
                if (!ContainsCirca(ref rawPoints, pt)) {
                    rawPoints.Add(pt);
                }
            }
            foreach (XYZ rp in rawPoints) {
                if (!ContainsCirca(ref points, rp, 2)) {
                    endings.Add(rp);
                }
            }
            return endings;
        }

        /// <summary>
        /// Two curves match when their end points agree in either direction and their midpoints
        /// also agree. The midpoint test keeps apart, for example, a line and an arc that share end
        /// points, or two arcs that bulge to opposite sides.
        /// </summary>
        public static bool ContainsExact(ref List<Curve> lines, Curve inputLine) {
            foreach (Curve c in lines) {
                XYZ m1 = c.Evaluate(0.5, true);
                XYZ m2 = inputLine.Evaluate(0.5, true);
                if (
                    (AlmostEqual(GetEndPoint(c, 0), GetEndPoint(inputLine, 0)) &&
                        AlmostEqual(GetEndPoint(c, 1), GetEndPoint(inputLine, 1))) ||
                    (AlmostEqual(GetEndPoint(c, 0), GetEndPoint(inputLine, 1)) &&
                        AlmostEqual(GetEndPoint(c, 1), GetEndPoint(inputLine, 0)))
                ) {
                    if (AlmostEqual(m1, m2)) {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Groups match when their direction vectors agree after rounding to 3 decimals, either as
        /// they are or with one of them negated. Example: (1,0,0) matches (-1,0,0), and
        /// (0.7071,0.7071,0) matches (0.70712,0.70708,0) because both round to 0.707.
        /// </summary>
        public static bool Contains(ref List<CurveDirectionGroup> inputGroups, CurveDirectionGroup inputGroup) {
            int rounding = 3;
            foreach (CurveDirectionGroup v in inputGroups) {
                if (AlmostEqual(v.vector, inputGroup.vector, rounding) || AlmostEqual(v.vector, inputGroup.vector.Negate(), rounding)) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Linear search that stops at the first match; an empty list gives false.
        /// </summary>
        public static bool Contains(ref List<XYZ> points, XYZ inputPoint) {
            foreach (XYZ pt in points) {
                if (AlmostEqual(pt, inputPoint)) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Unlike ContainsExact, direction matters and midpoints are not compared. A→B does not
        /// match B→A, while an arc and a line with the same ordered end points do match.
        /// </summary>
        public static bool Contains(ref List<Curve> lines, Curve inputLine) {
            foreach (Curve c in lines) {
                if (
                    AlmostEqual(GetEndPoint(c, 0), GetEndPoint(inputLine, 0)) &&
                    AlmostEqual(GetEndPoint(c, 1), GetEndPoint(inputLine, 1))
                ) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Rounds each coordinate on its own, so closeness alone does not decide the result. At 3
        /// digits, 0.0004 and 0.0006 become 0.000 and 0.001 and do not match, while 0.0006 and
        /// 0.0014 both become 0.001 and do match.
        /// </summary>
        public static bool AlmostEqual(XYZ p1, XYZ p2, int rounding) {
            return (Math.Round(p1.X, rounding) == Math.Round(p2.X, rounding) &&
                Math.Round(p1.Y, rounding) == Math.Round(p2.Y, rounding) &&
                Math.Round(p1.Z, rounding) == Math.Round(p2.Z, rounding));
        }

        public static bool AlmostEqual(XYZ p1, XYZ p2, double tolerance) {
            return isAlmostEqualIn3D(p1, p2, tolerance);
        }

        /// <summary>
        /// Keeps the first group for each direction, with opposite directions counted as the same.
        /// It builds a new list and leaves the input list unchanged.
        /// </summary>
        public static List<CurveDirectionGroup> GetUniqueLinearGroups(ref List<CurveDirectionGroup> inputGroups) {
            List<CurveDirectionGroup> lines = new List<CurveDirectionGroup>();
            foreach (CurveDirectionGroup c in inputGroups) {
                if (!Contains(ref lines, c)) {
                    lines.Add(c);
                }
            }
            return lines;
        }

        /// <summary>
        /// Computes an axis-aligned box over all curves. An empty list leaves min at 1,000,000 and
        /// max at -1,000,000 on every axis, so min ends up greater than max.
        /// </summary>
        public static void GetBoundingBox(UIApplication app, List<Curve> patternLines, out XYZ min, out XYZ max, out XYZ center) {
            // https://forums.autodesk.com/t5/revit-api-forum/bounding-box-of-a-curved-side-of-a-solid/td-p/7934072 問題発生時の参考資料
            double minX = 1000000, minY = 1000000, minZ = 1000000;
            double maxX = -1000000, maxY = -1000000, maxZ = -1000000;
            double width = 0, height = 0;
            foreach (Curve c in patternLines) {
                XYZ start = app.Application.Create.NewXYZ();
                XYZ end = app.Application.Create.NewXYZ();
                // Arcs, ellipses and splines are flagged because their extremes can lie between
                // their end points. A half circle from (1,0,0) through (0,1,0) to (-1,0,0) has end
                // points with maximum Y 0, but its tessellation reaches Y 1.
                bool isSpecial = false;

                if (c is Ellipse) {
                    Ellipse specificCurve = c as Ellipse;
                    if (null != specificCurve) {
                        isSpecial = true;
                    }
                }
                if (c is Arc) {
                    Arc specificCurve = c as Arc;
                    if (null != specificCurve) {
                        isSpecial = true;
                    }
                }
                if (c is NurbSpline) {
                    NurbSpline specificCurve = c as NurbSpline;
                    if (null != specificCurve) {
                        isSpecial = true;
                    }
                }
                if (c is HermiteSpline) {
                    HermiteSpline specificCurve = c as HermiteSpline;
                    if (null != specificCurve) {
                        isSpecial = true;
                    }
                }

                // For straight curves both end points are checked against each bound, one axis at
                // a time.
                if (!isSpecial) {
                    start = app.Application.Create.NewXYZ(GetEndPoint(c, 0));
                    end = app.Application.Create.NewXYZ(GetEndPoint(c, 1));
                    if (start.X < minX) {
                        minX = start.X;
                    }
                    if (end.X < minX) {
                        minX = end.X;
                    }
                    if (start.Y < minY) {
                        minY = start.Y;
                    }
                    if (end.Y < minY) {
                        minY = end.Y;
                    }
                    if (start.Z < minZ) {
                        minZ = start.Z;
                    }
                    if (end.Z < minZ) {
                        minZ = end.Z;
                    }

                    if (start.X > maxX) {
                        maxX = start.X;
                    }
                    if (end.X > maxX) {
                        maxX = end.X;
                    }
                    if (start.Y > maxY) {
                        maxY = start.Y;
                    }
                    if (end.Y > maxY) {
                        maxY = end.Y;
                    }
                    if (start.Z > maxZ) {
                        maxZ = start.Z;
                    }
                    if (end.Z > maxZ) {
                        maxZ = end.Z;
                    }
                }
                else {
                    // Curved types contribute every tessellated point, so the box follows Revit's
                    // tessellation of the curve.
                    IList<XYZ> pts = c.Tessellate();
                    foreach (var pt in pts) {
                        if (pt.X < minX) {
                            minX = pt.X;
                        }
                        if (pt.Y < minY) {
                            minY = pt.Y;
                        }
                        if (pt.Z < minZ) {
                            minZ = pt.Z;
                        }

                        if (pt.X > maxX) {
                            maxX = pt.X;
                        }
                        if (pt.Y > maxY) {
                            maxY = pt.Y;
                        }
                        if (pt.Z > maxZ) {
                            maxZ = pt.Z;
                        }
                    }

                }
            }
            width = maxX - minX;
            height = maxY - minY;
            // The centre holds only half the width and height with Z 0, which is measured from
            // min. Example: min (10,20) and max (14,26) give a centre of (2,3,0).
            center = app.Application.Create.NewXYZ(width / 2, height / 2, 0);
            min = app.Application.Create.NewXYZ(minX, minY, minZ);
            max = app.Application.Create.NewXYZ(maxX, maxY, maxZ);
        }

        /// <summary>
        /// Approximates the curve by joining every steps-th tessellated point. Steps is first
        /// reduced until integer division leaves at least three chunks. Example: 10 points with
        /// steps 5 gives 10/5=2, so steps drops to 4 (still 2) and then to 3. Segments then join
        /// points 0–3 and 3–6, and a last segment runs from 6 to point 9, or back to point 0 when
        /// the curve is closed.
        /// </summary>
        public static List<Line> GetStraightLinesFromSimplifiedCurve(UIApplication app, Curve c, int steps) {
            List<Line> result = new List<Line>();
            IList<XYZ> pointsList = c.Tessellate();
            // The curve counts as closed when its first and last tessellated points coincide. The
            // closing segment then returns to point 0.
            bool isClosed = pointsList[0].IsAlmostEqualTo(pointsList[pointsList.Count - 1]);
            while (pointsList.Count / steps < 3) {
                steps--;
            }
            int index = steps;
            for (; index < pointsList.Count - steps; index += steps) {
                result.Add(CreateLine(app, pointsList[index - steps], pointsList[index]));
            }

            if (isClosed) {
                result.Add(CreateLine(app, pointsList[index - steps], pointsList[0]));
            }
            else {
                result.Add(CreateLine(app, pointsList[index - steps], pointsList[pointsList.Count - 1]));
            }
            return result;
        }

        /// <summary>
        /// Copies the array into a list and delegates to the list overload.
        /// </summary>
        public static Image GetImageFromCurves(UIApplication app, CurveArray patternLines, int width, int height) {
            List<Curve> curveList = new List<Curve>();
            foreach (Curve c in patternLines) {
                curveList.Add(c);
            }
            return GetImageFromCurves(app, curveList, width, height);
        }
        /// <summary>
        /// Draws the curves in black on a white bitmap of (width+1)×(height+1). Geometry is shifted
        /// so that its bounding-box minimum lands on the origin and is scaled uniformly, and the
        /// image is mirrored left-right before it is returned.
        /// </summary>
        public static Image GetImageFromCurves(UIApplication app, List<Curve> patternLines, int width, int height) {
            System.Drawing.Color c = System.Drawing.Color.FromArgb(0, 0, 0);
            Pen pen = new Pen(c);
            pen.Width = 2;
            pen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            pen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            XYZ min = app.Application.Create.NewXYZ(0, 0, 0);
            XYZ max = app.Application.Create.NewXYZ(1, 1, 0);
            XYZ middle = app.Application.Create.NewXYZ(0.5, 0.5, 0);
            // Only min and max are used afterwards: min for the shift and the extents for the
            // scale.
            GetBoundingBox(app, patternLines, out min, out max, out middle);

            double deltaX = max.X - min.X;
            double deltaY = max.Y - min.Y;
            double currentFR = deltaX / deltaY;
            currentFR = deltaY / deltaX;

            // The geometry's X/Y ratio is compared with the bitmap's ratio, so the limiting side
            // fills the image. Example: geometry 10×5 (ratio 2) into 200×200 (ratio 1) fits the
            // width, giving scale 20 and a 200×100 drawing.
            double minFR = deltaX / deltaY;
            double maxFR = (double)width / (double)height;

            double scale = 1;
            if (minFR < maxFR) {
                scale = height / deltaY;
            }
            else {
                scale = width / deltaX;
            }
            // One extra pixel on each side keeps points that scale to exactly width or height
            // inside the bitmap.
            Bitmap bmp = new Bitmap(width + 1, height + 1);
            System.Drawing.Graphics gr = System.Drawing.Graphics.FromImage((System.Drawing.Image)bmp);
            gr.Clear(System.Drawing.Color.White);
            gr.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor;
            // Arcs and ellipses keep every 2nd tessellated point and splines every 5th, subject to
            // the three-chunk minimum in GetStraightLinesFromSimplifiedCurve.
            int divisions_curve = 2;
            int divisions = 5;
            // Both checks apply to wide images: 2 becomes 4 above 500, and 16 above 1000.
            if (width > 500) {
                pen.Width *= 2;
            }
            if (width > 1000) {
                pen.Width *= 4;
            }
            List<Line> lines = new List<Line>();
            foreach (Curve c2 in patternLines) {
                bool isSpecial = false;
                if (c2 is Ellipse) {
                    Ellipse specificCurve = c2 as Ellipse;
                    if (null != specificCurve) {
                        isSpecial = true;
                        // Translating by −min moves the bounding-box minimum to the origin, so the
                        // scaled coordinates start at 0.
                        lines.AddRange(GetStraightLinesFromSimplifiedCurve(app, GetTransformed(c2, GetTranslation(min.Negate())), divisions_curve));
                    }
                }
                if (c2 is Arc) {
                    Arc specificCurve = c2 as Arc;
                    if (null != specificCurve) {
                        isSpecial = true;
                        lines.AddRange(GetStraightLinesFromSimplifiedCurve(app, GetTransformed(c2, GetTranslation(min.Negate())), divisions_curve));
                    }
                }
                if (c2 is NurbSpline) {
                    NurbSpline specificCurve = c2 as NurbSpline;
                    if (null != specificCurve) {
                        isSpecial = true;
                        lines.AddRange(GetStraightLinesFromSimplifiedCurve(app, GetTransformed(c2, GetTranslation(min.Negate())), divisions));
                    }
                }
                if (c2 is HermiteSpline) {
                    HermiteSpline specificCurve = c2 as HermiteSpline;
                    if (null != specificCurve) {
                        isSpecial = true;
                        lines.AddRange(GetStraightLinesFromSimplifiedCurve(app, GetTransformed(c2, GetTranslation(min.Negate())), divisions));
                    }
                }
                if (!isSpecial) {
                    // Straight curves become one line between their shifted end points.
                    Line line = CreateLine(app, GetEndPoint(c2, 0).Add(min.Negate()), GetEndPoint(c2, 1).Add(min.Negate()));
                    lines.Add(line);
                }
            }
            foreach (Line l in lines) {
                System.Drawing.PointF p1 = new System.Drawing.PointF();
                System.Drawing.PointF p2 = new System.Drawing.PointF();
                XYZ startPoint = app.Application.Create.NewXYZ(GetEndPoint(l, 0));
                XYZ endPoint = app.Application.Create.NewXYZ(GetEndPoint(l, 1));
                p1.X = (float)(startPoint.X * scale);
                // Bitmap rows grow downward, so Y is subtracted from the height to keep model "up"
                // at the top of the image.
                p1.Y = height - (float)(startPoint.Y * scale);
                p2.X = (float)(endPoint.X * scale);
                p2.Y = height - (float)(endPoint.Y * scale);
                gr.DrawLine(pen, p1, p2);
            }
            Bitmap result = bmp;
            // The drawn bitmap is mirrored horizontally in place before being returned.
            result.RotateFlip(RotateFlipType.RotateNoneFlipX);
            return result;
        }

        /// <summary>
        /// Returns the openings hosted by the given wall whose to-room or from-room is the given
        /// room, compared by integer id. The from-room is looked up only when the to-room is
        /// missing or different. Openings with no host are skipped.
        /// </summary>
        public static List<FamilyInstance> GetElementsByBothWallAndRoom(ElementId roomId, ElementId wallId, ref List<FamilyInstance> allOpenings, ref List<Phase> phases) {
            List<FamilyInstance> results = new List<FamilyInstance>();
            for (int i = 0; i < allOpenings.Count; i++) {
                if (null != allOpenings[i].Host && allOpenings[i].Host.Id.IntegerValue == wallId.IntegerValue) {
                    Room toRoom = GetToRoom(allOpenings[i], phases);
                    if (null != toRoom) {
                        if (toRoom.Id.IntegerValue == roomId.IntegerValue) {
                            results.Add(allOpenings[i]);
                        }
                        else {
                            Room fromRoom = GetFromRoom(allOpenings[i], phases);
                            if (null != fromRoom && fromRoom.Id.IntegerValue == roomId.IntegerValue) {
                                results.Add(allOpenings[i]);
                            }
                        }
                    }
                    else {
                        Room fromRoom = GetFromRoom(allOpenings[i], phases);
                        if (null != fromRoom && fromRoom.Id.IntegerValue == roomId.IntegerValue) {
                            results.Add(allOpenings[i]);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Rotates a direction 90° counterclockwise about Z and leaves Z unchanged. Example:
        /// (1,0,0) becomes (0,1,0), and (0,1,0) becomes (-1,0,0).
        /// </summary>
        public static XYZ GetLeftDirection2 (XYZ direction) {
            double x = -direction.Y;
            double y = direction.X;
            double z = direction.Z;
            return new XYZ(x, y, z);
        }

        /// <summary>
        /// Offsets the curve's parameter midpoint by stepInRoom toward the left of its start-to-end
        /// chord. Example: a line from (0,0,0) to (4,0,0) with a step of 2 gives (2,2,0). For arcs
        /// the chord is used, not the tangent. The point falls inside the room only when the room
        /// lies to the left of the curve's direction.
        /// </summary>
        public static XYZ GetInnerPoint(UIApplication app, Curve c, double stepInRoom) {
            XYZ direction = (GetEndPoint(c, 1) - GetEndPoint(c, 0)).Normalize();
            XYZ d = stepInRoom * GetLeftDirection2(direction);
            XYZ localResult = c.Evaluate(0.5, true) + d;
            return localResult;
        }

        /// <summary>
        /// Returns the first top-level Solid in the roof's geometry that has at least one face and
        /// one edge, or null. Objects nested inside geometry instances are not examined.
        /// </summary>
        public static Solid GetSolidFromRoof(UIApplication app, RoofBase elem) {
            List<PlanarFace> result = new List<PlanarFace>();
            Autodesk.Revit.DB.Options opt = app.Application.Create.NewGeometryOptions();
            GeometryElement geomElem = elem.get_Geometry(opt);
            if (null != geomElem) {
                var ie = geomElem.GetEnumerator();
                if (ie != null)
                {
                    while (ie.MoveNext())
                    {
                        var geomObj = ie.Current;
                        Solid solid = geomObj as Solid;
                        // Equality operators group left to right, so this reads as (null == solid)
                        // == false, which means the solid is not null.
                        if (
                            null == solid == false &&
                            solid.Faces.Size > 0 &&
                            solid.Edges.Size > 0
                           )
                        {
                            return solid;
                        }

                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Finds roofs above a room. A ray is cast up from a point 2 units to the left of each
        /// boundary segment's midpoint. A roof is kept when the nearest roof hit lies farther than
        /// 1e-8 and closer than maxHeight + 0.01. Each roof is listed once, in the order it is
        /// first hit.
        /// </summary>
        public static List<RoofBase> GetRoofsByRoom(UIApplication app, Document doc, Room room, double maxHeight, View3D view3d) {
            // https://forums.autodesk.com/t5/revit-api-forum/place-hole-at-specific-position-within-a-wall/m-p/12865672/highlight/true#M54937
            // 上部に3Dビューは必要
            List<int> results_Ids = new List<int>();
            List<RoofBase> results = new List<RoofBase>();
            CurveArrArray room_Curves = GetCurvesFromRoom(room, SpatialElementBoundaryLocation.Finish, true);
            // The ray direction is straight up along +Z; maxHeight only scales this vector.
            XYZ rayMaxScreen = maxHeight * XYZ.BasisZ;
            double limitmin = 0.00000001;
            double limitmax = 0.01 + maxHeight;
            double shiftStep = 2;
            ElementFilter filter = new ElementCategoryFilter(BuiltInCategory.OST_Roofs);
            ReferenceIntersector ri = new ReferenceIntersector(filter, FindReferenceTarget.Element, view3d);
            // Roofs in linked models are not searched.
            ri.FindReferencesInRevitLinks = false;
            foreach(CurveArray ca in room_Curves) {
                foreach(Curve curve in ca) {
                    XYZ testPoint = GetInnerPoint(app, curve, shiftStep);
                    ReferenceWithContext rc = ri.FindNearest(testPoint, rayMaxScreen);
                    Reference reference = null;
                    // A hit at or beyond the upper limit, or one touching the start point, is
                    // ignored. Example: with maxHeight 10, a roof 10.02 above the test point is
                    // not returned.
                    if (null != rc && rc.Proximity > limitmin && rc.Proximity < limitmax) {
                        reference = rc.GetReference();
                        if (null != reference) {
                            RoofBase roof = doc.GetElement(reference) as RoofBase;
                            if (null != roof && !results_Ids.Contains(roof.Id.IntegerValue)) {
                                results_Ids.Add(roof.Id.IntegerValue);
                                results.Add(roof);
                            }
                        }
                    }
                }
            }
            return results;
        }

        #endregion
    }
}
