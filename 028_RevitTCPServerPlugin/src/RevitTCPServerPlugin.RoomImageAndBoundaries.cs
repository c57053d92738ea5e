/*
 * Renders a room's boundary as a flat line drawing and works out which walls or other elements
 * bound each stretch of that boundary. GetTouchingElementsFromRoom drives the main path. It draws
 * the whole room once and groups the boundary curves by bounding element through
 * GetRoomBoundaryDict. It then draws the room again for each group, with that group's curves in
 * red and a number beside them, and packs each picture into a TouchingElement. Segments for which
 * GetBoundElement yields no element are resolved by GetElementIdByRay, which casts a short
 * horizontal ray across the segment in a 3D view and accepts only a close wall hit.
 * GetRoomBoundaryDict_ is a list-based variant that samples three points per wall segment and,
 * when several walls answer, cuts the segment into the pieces that overlap each wall's sides.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Input;
using System.Collections.Concurrent;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.ApplicationServices;


using Microsoft.Win32;
using log4net;

using System.Drawing;
using Color = System.Drawing.Color;
using Point = System.Drawing.Point;
#endregion

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Projects the room's boundary, plus any curves to mark, into a white bitmap of xSize by
        /// ySize pixels. Curves are shifted by the bounding-box centre, turned about Z by
        /// angleZAxis degrees, tilted about X by 90 minus angleXAxis degrees and flattened to Z =
        /// 0. They are then scaled so the box's plan diagonal spans the shorter image side. Marked
        /// curves are drawn red and labelled number + 1 at their centre. The caller owns the
        /// returned image.
        /// </summary>
        public static Image GetImageFromRoom(UIApplication app, Room room,
            double angleXAxis, double angleZAxis, int xSize, int ySize, bool showElements, bool drawNumbers, int number = -1,
            List<Curve> curvesToMark = null)
        {
            // A null list means nothing is marked, so both mark loops below do no work and no red
            // lines or number label are drawn.
            if (curvesToMark == null)
            {
                curvesToMark = new List<Curve>(); ;
            }

            Color blackColor = Color.FromArgb(0, 0, 0);
            // Black 1 px pen for the room outline; the red 3 px pen below draws the marked curves
            // so they stand out over it.
            Pen drawPen = new Pen(blackColor);
            drawPen.Width = 1;
            drawPen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            Color redColor = Color.FromArgb(255, 0, 0);
            Pen drawPenRed = new Pen(redColor);
            drawPenRed.Width = 3;
            drawPenRed.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPenRed.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPenRed.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // Centres the label both ways inside its rectangle; NoClip lets text wider than the
            // small label box spill past it instead of being cut off.
            StringFormat stringFormat = new StringFormat(StringFormatFlags.NoClip);
            stringFormat.LineAlignment = StringAlignment.Center;
            stringFormat.Alignment = StringAlignment.Center;
            System.Drawing.SolidBrush fontBrush = new SolidBrush(System.Drawing.Color.Blue);
            System.Drawing.SolidBrush fontBrushRed = new SolidBrush(drawPenRed.Color);
            System.Drawing.SolidBrush fontBrushOutside = new SolidBrush(System.Drawing.Color.LightGray);

            // With 90 the tilt is 0 and the outline is a plain plan seen from above; with 60 the
            // tilt becomes 30 degrees about X.
            angleXAxis = 90 - angleXAxis;

            // Null asks for the room's model bounding box rather than one tied to a view; a null
            // result falls through to the blank image branch.
            BoundingBoxXYZ boundingBoxXYZ = room.get_BoundingBox(null);
            // Defaults kept only when the room has no bounding box; otherwise they are replaced by
            // the requested size before the bitmap is made.
            int xSize_mm = 100;
            int ySize_mm = 100;

            Bitmap bitmap = null;
            Graphics graphics = null;
            if (boundingBoxXYZ != null)
            {
                // Min and max are flattened to Z = 0 so the diagonal below measures only the plan
                // extent, while the centre keeps the box's mid height.
                XYZ minXYZ = app.Application.Create.NewXYZ(boundingBoxXYZ.Min.X, boundingBoxXYZ.Min.Y, 0.0);
                XYZ maxXYZ = app.Application.Create.NewXYZ(boundingBoxXYZ.Max.X, boundingBoxXYZ.Max.Y, 0.0);
                XYZ centerXYZ = app.Application.Create.NewXYZ(boundingBoxXYZ.Min.X + ((boundingBoxXYZ.Max.X - boundingBoxXYZ.Min.X) / 2.0),
                                                                 boundingBoxXYZ.Min.Y + ((boundingBoxXYZ.Max.Y - boundingBoxXYZ.Min.Y) / 2.0),
                                                                 boundingBoxXYZ.Min.Z + ((boundingBoxXYZ.Max.Z - boundingBoxXYZ.Min.Z) / 2.0));

                double sizeX = (maxXYZ.X - minXYZ.X);
                double sizeY = (maxXYZ.Y - minXYZ.Y);
                // Plan diagonal of the box, which sets the drawing scale further down. Example: a
                // 12 by 16 box gives 20.
                double lineCheckLength = maxXYZ.Subtract(minXYZ).GetLength();
                int markCount = (int)(lineCheckLength * Math.Max(sizeX, sizeY));

                // Step values handed to GetStraightLinesFromSimplifiedCurve: ellipses and arcs use
                // 2, NURBS splines use 5.
                int elementGeomCurveStep = 2; //точки в геометрии элемента
                int roomGeomCurveStep = 5;

                // Room boundary curves; each is turned into straight lines below because the
                // projection and drawing use only line endpoints.
                List<Curve> curveLoosps = GetBoundaryCurvesFromRoom(app, room, false);


                List<Line> listLines = new List<Line>();
                List<Line> listLinesE = new List<Line>();
                List<Line> listLinesM = new List<Line>();
                List<Line> listLinesMRed = new List<Line>();

                // The bounding-box centre is the shift applied to every curve before rotation; the
                // straight-line branches add it to the endpoints directly, and the curved branches
                // get it through translation.
                var offset = centerXYZ;
                var translation = PXTransform.get_Translation(offset);

                Transform transformCM, transformX, transformZ, transformMark;
                XYZ leftCornerCurrent, rightCornerCurrent, centerCorner, correction;
                Transform translationCurrent;
                double floorSizeX_mm, floorSizeY_mm;
                List<Line> listLinesMu;
                List<Line> listLinesMmRed;
                double elemSizeX, elemSizeY, windowSizeRatio;
                double txtQuarterSource;
                int y;
                List<Point> pointsE;

                #region Get Curves from Room
                // Ellipses, arcs and NURBS splines are cut into straight pieces; any other curve
                // type, lines included, becomes the straight chord between its two endpoints.
                foreach (var c in curveLoosps)
                {
                    bool skip = false;
                    if (c is Ellipse)
                    {
                        Ellipse cl = c as Ellipse;
                        if (cl != null)
                        {
                            skip = true;
                            listLines.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), elementGeomCurveStep));
                        }
                    }
                    if (c is Arc)
                    {
                        Arc cl = c as Arc;
                        if (cl != null)
                        {
                            skip = true;
                            listLines.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), elementGeomCurveStep));
                        }
                    }
                    if (c is NurbSpline)
                    {
                        NurbSpline cl = c as NurbSpline;
                        if (cl != null)
                        {
                            skip = true;
                            listLines.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), roomGeomCurveStep));
                        }
                    }
                    if (!skip)
                    {
                        var l = app.Application.Create.NewLineBound(c.get_EndPoint(0).Add(offset), c.get_EndPoint(1).Add(offset));
                        listLines.Add(l);
                    }
                } // foreach(var c in curveLoos)
                #endregion // Get Curves from Room

                #region Get Aura
                // Same conversion as above for the curves to mark, kept in a separate list so they
                // can be drawn red.
                foreach (var c in curvesToMark)
                {
                    bool skip = false;
                    if (c is Ellipse)
                    {
                        Ellipse cl = c as Ellipse;
                        if (cl != null)
                        {
                            skip = true;
                            listLinesMRed.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), elementGeomCurveStep));
                        }
                    }
                    if (c is Arc)
                    {
                        Arc cl = c as Arc;
                        if (cl != null)
                        {
                            skip = true;
                            listLinesMRed.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), elementGeomCurveStep));
                        }
                    }
                    if (c is NurbSpline)
                    {
                        NurbSpline cl = c as NurbSpline;
                        if (cl != null)
                        {
                            skip = true;
                            listLinesMRed.AddRange(GetStraightLinesFromSimplifiedCurve(app, c.get_Transformed(translation), roomGeomCurveStep));
                        }
                    }
                    if (!skip)
                    {
                        var l = app.Application.Create.NewLineBound(c.get_EndPoint(0).Add(offset), c.get_EndPoint(1).Add(offset));
                        listLinesMRed.Add(l);
                    }
                } // foreach(var c in curvesToMark)
                #endregion // Get Aura

                // Degrees become radians here; transformCM tilts about the X axis and transformX
                // turns about the Z axis, both through the origin.
                transformCM = PXTransform.get_Rotation(app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(1, 0, 0), angleXAxis / 180 * Math.PI);
                transformX = PXTransform.get_Rotation(app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(0, 0, 1), angleZAxis / 180 * Math.PI);

                // The shifted lines are moved aside so that listLines and listLinesMRed can be
                // refilled with their projected versions.
                listLinesE.AddRange(listLines);
                listLines.Clear();
                listLinesM.AddRange(listLinesMRed);
                listLinesMRed.Clear();
                // Revit's Multiply applies the right-hand transform first, so each point is turned
                // about Z before it is tilted about X.
                transformMark = transformCM.Multiply(transformX);
                foreach (var l in listLinesE)
                {
                    XYZ p0 = app.Application.Create.NewXYZ(l.get_Transformed(transformMark).get_EndPoint(0));
                    XYZ p1 = app.Application.Create.NewXYZ(l.get_Transformed(transformMark).get_EndPoint(1));
                    // With a zero tilt, only the Z turn is applied.
                    if (angleXAxis == 0)
                    {
                        p0 = app.Application.Create.NewXYZ(l.get_Transformed(transformX).get_EndPoint(0));
                        p1 = app.Application.Create.NewXYZ(l.get_Transformed(transformX).get_EndPoint(1));
                    }
                    // Dropping Z projects onto the image plane; under a tilt, model height shows
                    // up as an offset in image Y.
                    XYZ p2 = app.Application.Create.NewXYZ(p0.X, p0.Y, 0);
                    XYZ p3 = app.Application.Create.NewXYZ(p1.X, p1.Y, 0);
                    // Segments that shrink to a point in projection, such as an edge seen end-on,
                    // are skipped so that no zero-length line is built.
                    if (!p2.IsAlmostEqualTo(p3))
                        listLines.Add(app.Application.Create.NewLineBound(p2, p3));
                }
                foreach (var l in listLinesM)
                {
                    XYZ p0 = app.Application.Create.NewXYZ(l.get_Transformed(transformMark).get_EndPoint(0));
                    XYZ p1 = app.Application.Create.NewXYZ(l.get_Transformed(transformMark).get_EndPoint(1));
                    if (angleXAxis == 0)
                    {
                        p0 = app.Application.Create.NewXYZ(l.get_Transformed(transformX).get_EndPoint(0));
                        p1 = app.Application.Create.NewXYZ(l.get_Transformed(transformX).get_EndPoint(1));
                    }
                    XYZ p2 = app.Application.Create.NewXYZ(p0.X, p0.Y, 0);
                    XYZ p3 = app.Application.Create.NewXYZ(p1.X, p1.Y, 0);
                    if (!p2.IsAlmostEqualTo(p3))
                        listLinesMRed.Add(app.Application.Create.NewLineBound(p2, p3));
                }
                leftCornerCurrent = app.Application.Create.NewXYZ();
                rightCornerCurrent = app.Application.Create.NewXYZ();
                centerCorner = app.Application.Create.NewXYZ();
                // Extents come from the projected outline only, not the marked curves, so marks
                // are placed in the room's frame.
                GetExtends(app, ref listLines, out leftCornerCurrent, out rightCornerCurrent, out centerCorner);
                // Half the span from the left to the right corner. Every line, marked ones too, is
                // shifted by it, and centerCorner is subtracted when drawing, so a point p ends up
                // at p + correction - centerCorner.
                correction = rightCornerCurrent.Subtract(leftCornerCurrent).Multiply(0.5);
                translationCurrent = PXTransform.get_Translation(correction);
                // Span of the projected outline, used below as elemSizeX and elemSizeY to centre
                // the drawing in the image.
                floorSizeX_mm = rightCornerCurrent.X - leftCornerCurrent.X;
                floorSizeY_mm = rightCornerCurrent.Y - leftCornerCurrent.Y;
                listLinesMu = new List<Line>();
                listLinesMmRed = new List<Line>();


                // Rebuilds the outline lines with the shift applied, then copies them back into
                // listLines for drawing.
                foreach (var l in listLines)
                {
                    XYZ p0 = app.Application.Create.NewXYZ(l.get_Transformed(translationCurrent).get_EndPoint(0));
                    XYZ p1 = app.Application.Create.NewXYZ(l.get_Transformed(translationCurrent).get_EndPoint(1));
                    listLinesMu.Add(app.Application.Create.NewLineBound(p0, p1));
                }
                listLines.Clear();
                foreach (var l in listLinesMu)
                {
                    listLines.Add(l);
                }

                // The same shift is applied to the marked lines so they stay aligned with the
                // outline.
                foreach (var l in listLinesMRed)
                {
                    XYZ p0 = app.Application.Create.NewXYZ(l.get_Transformed(translationCurrent).get_EndPoint(0));
                    XYZ p1 = app.Application.Create.NewXYZ(l.get_Transformed(translationCurrent).get_EndPoint(1));
                    listLinesMmRed.Add(app.Application.Create.NewLineBound(p0, p1));
                }
                listLinesMRed.Clear();
                foreach (var l in listLinesMmRed)
                {
                    listLinesMRed.Add(l);
                }

                elemSizeX = floorSizeX_mm;
                elemSizeY = floorSizeY_mm;
                windowSizeRatio = xSize_mm / ySize_mm;
                txtQuarterSource = elemSizeX / elemSizeY;
                double factor = 1;
                if (txtQuarterSource < windowSizeRatio)
                {
                    factor = ySize_mm / floorSizeY_mm;
                }
                else
                {
                    factor = xSize_mm / floorSizeX_mm;
                }
                // From here on, the requested pixel size replaces the default of 100 by 100.
                xSize_mm = xSize;
                ySize_mm = ySize;
                // Scale is pixels per model unit, chosen so the bounding-box diagonal spans the
                // shorter side of the image. Any outline then fits either way it is rotated.
                // Example: a 20 ft diagonal with a 400 px shorter side gives 20 px per ft.
                factor = Math.Min(xSize_mm, ySize_mm) / lineCheckLength;
                // Margins that centre the outline's scaled span. Example: a 400 px wide image, a
                // span of 10 and 20 px per unit leave (400 - 200) / 2 = 100 px on each side.
                int dx = (int)((xSize_mm - elemSizeX * factor) / 2);
                int dy = (int)((ySize_mm - elemSizeY * factor) / 2);

                // Only the graphics object is disposed before returning; the bitmap goes back to
                // the caller.
                bitmap = new Bitmap(xSize_mm, ySize_mm);
                graphics = Graphics.FromImage(bitmap);

                graphics.Clear(Color.White);
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

                Font font = null;
                int fontSize = 10;
                // Arial is tried first; if creating it throws, the error is logged and a Segoe
                // font is made instead.
                try
                {
                    font = new Font("Arial", fontSize);
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
                if (font == null)
                {
                    font = new Font("Segoe", fontSize);
                }
                if (font == null)
                {
                    font = new Font(FontFamily.GenericSansSerif, fontSize);
                }

                y = 0;
                foreach (var l in listLines)
                {
                    ++y;
                    Point p0 = new Point();
                    Point p1 = new Point();
                    XYZ pp0 = app.Application.Create.NewXYZ(l.get_EndPoint(0).Subtract(centerCorner));
                    XYZ pp1 = app.Application.Create.NewXYZ(l.get_EndPoint(1).Subtract(centerCorner));
                    // Model to pixel: scale, add the centring margin and a 1 px inset. Y is
                    // subtracted from the bottom edge because bitmap rows grow downward while
                    // model Y grows upward. Example: height 400, dy 100 and a scaled Y of 50 give
                    // row 400 - 50 - 1 - 100 = 249.
                    p0.X = 1 + (int)Math.Round(pp0.X * factor) + dx;
                    p0.Y = ySize_mm - (int)Math.Round(pp0.Y * factor) - 1 - dy;
                    p1.X = 1 + (int)Math.Round(pp1.X * factor) + dx;
                    p1.Y = ySize_mm - (int)Math.Round(pp1.Y * factor) - 1 - dy;
                    graphics.DrawLine(drawPen, p0, p1);
                }
                pointsE = new List<Point>();
                y = 0;
                // Marked lines use the same mapping as the outline; their pixel endpoints are also
                // collected to place the label.
                foreach (var l in listLinesMRed)
                {
                    ++y;
                    Point p0 = new Point();
                    Point p1 = new Point();
                    XYZ pp0 = app.Application.Create.NewXYZ(l.get_EndPoint(0).Subtract(centerCorner));
                    XYZ pp1 = app.Application.Create.NewXYZ(l.get_EndPoint(1).Subtract(centerCorner));
                    p0.X = 1 + (int)Math.Round(pp0.X * factor) + dx;
                    p0.Y = ySize_mm - (int)Math.Round(pp0.Y * factor) - 1 - dy;
                    p1.X = 1 + (int)Math.Round(pp1.X * factor) + dx;
                    p1.Y = ySize_mm - (int)Math.Round(pp1.Y * factor) - 1 - dy;
                    graphics.DrawLine(drawPenRed, p0, p1);
                    pointsE.Add(p0);
                    pointsE.Add(p1);
                }
                // A label is drawn only when at least one marked line survived projection.
                if (pointsE.Count > 0)
                {
                    PointF leftCorner, rightCorner, centerCornerPoint;
                    int expandPoints = 0;
                    GetExtends(app, ref pointsE, out leftCorner, out rightCorner, out centerCornerPoint);
                    // The label box is 20 by 20 px around the centre of the marked endpoints;
                    // expandPoints is 0, so the box is not widened.
                    int markSize = 10;
                    System.Drawing.Point upperLeft = new System.Drawing.Point((int)centerCornerPoint.X - markSize, (int)centerCornerPoint.Y - markSize);
                    System.Drawing.Point bottomRight = new System.Drawing.Point((int)centerCornerPoint.X + markSize, (int)centerCornerPoint.Y + markSize);
                    System.Drawing.Rectangle textRectangle = new System.Drawing.Rectangle(new System.Drawing.Point(upperLeft.X - expandPoints, upperLeft.Y - expandPoints),
                                                                                                                       new System.Drawing.Size(2 * expandPoints + bottomRight.X - upperLeft.X,
                                                                                                                                               2 * expandPoints + bottomRight.Y - upperLeft.Y));
                    // Shows number + 1 in blue. GetTouchingElementsFromRoom passes 0, 1, 2 and so
                    // on, so its labels start at 1; with the default of -1, a mark would be
                    // labelled 0.
                    graphics.DrawString((number + 1).ToString(), font, fontBrush, textRectangle, stringFormat);
                }

                if (drawNumbers)
                {
                    y = 0;
                }

            }
            else
            {
                // Without a bounding box a blank white image of the default
                // size (100 x 100) is returned, and the requested size is not used.
                bitmap = new Bitmap(xSize_mm, ySize_mm);
                graphics = Graphics.FromImage(bitmap);

                graphics.Clear(Color.White);
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            }

            // Clean up
            graphics.Dispose();

            return bitmap;
        }


        /// <summary>
        /// Turns a direction a quarter turn counterclockwise about Z, keeping Z: (x, y, z) becomes
        /// (-y, x, z). Example: (1, 0, 0) becomes (0, 1, 0).
        /// </summary>
        public XYZ GetLeftDirection(XYZ direction)
        {
            double lx = -direction.Y;
            double ly = (direction.X);
            double lz = (direction.Z);
            return new XYZ(lx, ly, lz);
        }

        public XYZ GetRightDirection(XYZ direction)
        {
            // Negates, then turns left, giving (y, -x, -z). Example: (1, 0, 0) becomes (0, -1, 0);
            // a direction with a Z part comes back with that part negated.
            return GetLeftDirection(direction.Negate());
        }

        /// <summary>
        /// Looks for a wall at the curve from its left side. A ray starts 0.1 to the left of the
        /// curve's midpoint and 1 above it, aims right, and its nearest wall hit is kept only if it
        /// lies between 1e-8 and 0.11 away. Returns that element, or null when there is no such
        /// hit.
        /// </summary>
        public Element GetElementByRay(UIApplication app, Document doc, View3D view3d, Curve c)
        {
            double min = 0.00000001;
            double max = 0.01;
            double len = 1.0;
            double step = 0.1;
            // The accepted distance is the 0.1 start offset plus 0.01, so only a wall face within
            // 0.01 beyond the curve's line counts.
            max += step;
            XYZ NoraH = app.Application.Create.NewXYZ(c.GetEndPoint(1).Subtract(c.GetEndPoint(0)).Normalize());
            XYZ upH = app.Application.Create.NewXYZ((XYZ.BasisZ).Multiply(len));
            XYZ leftOffset = GetLeftDirection(NoraH).Multiply(step);
            // Normalized parameter 0.5 is the curve's middle whatever its length.
            XYZ midPointH = app.Application.Create.NewXYZ(c.Evaluate(0.5, true).Add(leftOffset));
            XYZ pointOnGlassTopH = app.Application.Create.NewXYZ(midPointH.Add(upH));
            var filter = new ElementCategoryFilter(BuiltInCategory.OST_Walls);
            var insideElementFinder = new ReferenceIntersector(filter, FindReferenceTarget.Element, view3d);
            // Walls inside linked models are not hit; only walls of this document count.
            insideElementFinder.FindReferencesInRevitLinks = false;
            XYZ invNormalH = GetRightDirection(NoraH);
            ReferenceWithContext closestFromPointH = insideElementFinder.FindNearest(pointOnGlassTopH, invNormalH);
            Reference ElementReferenceH = null;
            if (closestFromPointH != null)
            {
                if (closestFromPointH.Proximity > min && closestFromPointH.Proximity < max)
                {
                    ElementReferenceH = closestFromPointH.GetReference();
                    if (ElementReferenceH != null)
                    {
                        var element = doc.GetElement(ElementReferenceH);
                        return (element);
                    }
                }
            }
            return (null);
        }
        /// <summary>
        /// Static, id-returning counterpart of GetElementByRay that probes a chosen point on the
        /// curve. The ray starts wallOffset along normRight from that point and 1 above it, then
        /// aims along normLeft. The nearest wall hit is kept only if it is closer than step and is
        /// a Wall; otherwise the result is -1.
        /// </summary>
        public static int GetElementIdByRay(UIApplication app, Document doc, View3D view3d, Curve c, double evaluation = 0.5)
        {
            int result = -1;
            double min = 0.00000001;
            double max = Double.PositiveInfinity;
            double step = 0.01;
            double len = 1.0;
            double wallOffset = 0.1;
            // step becomes 0.11, the 0.1 start offset plus a 0.01 allowance; it is the largest hit
            // distance accepted below.
            step += wallOffset;
            XYZ p0 = GetEndPoint(c, 0);
            XYZ p1 = GetEndPoint(c, 1);
            XYZ NoraH = app.Application.Create.NewXYZ(p1.Subtract(p0).Normalize()); // Normalize directions
            XYZ normLeft = FindLeftDirection(app, NoraH); // Normal to curve in left direction "inside"
            XYZ normRight = FindRightDirection(app, NoraH).Multiply(wallOffset); // Normal to curve in right direction "outside"
            XYZ upH = app.Application.Create.NewXYZ((XYZ.BasisZ).Multiply(len)); // Up direction
            // evaluation is a normalized parameter; 0.5 is the middle, and GetRoomBoundaryDict_
            // also passes 0.005 and 0.995 to probe near each end.
            XYZ measurePoint = c.Evaluate(evaluation, true); // Point on curve (start of Ray)
            XYZ offsetPointHRight = app.Application.Create.NewXYZ(measurePoint.Add(normRight));
            XYZ pointOnTopRayH = app.Application.Create.NewXYZ(offsetPointHRight.Add(upH)); // Ray On level "inside" with Up direction
            var filter = new ElementCategoryFilter(BuiltInCategory.OST_Walls);
            var insideWallFinder = new ReferenceIntersector(filter, FindReferenceTarget.Element, view3d);
            insideWallFinder.FindReferencesInRevitLinks = false;

            ReferenceWithContext closestFromPoint = insideWallFinder.FindNearest(pointOnTopRayH, normLeft); // normLeft = inside X Line direction
            Reference wallReferenceH = null;
            if (closestFromPoint != null)
            {
                if (closestFromPoint.Proximity > min && closestFromPoint.Proximity < step)
                {
                    wallReferenceH = closestFromPoint.GetReference();
                    if (wallReferenceH != null)
                    {
                        var wall = doc.GetElement(wallReferenceH);
                        var wallCurve = wall as Wall;
                        if (wallCurve != null)
                        {
                            // Only a Wall yields an id; any other element hit in the Walls
                            // category, such as an in-place wall, leaves the result at -1.
                            result = (wallCurve.Id.IntegerValue);
                        }
                    }
                }
            }
            return (result);
        }
        /// <SUMMARY> 
        /// Gets the list of Room`s boundary pairs
        /// </SUMMARY>
        /// <param name="app">UI Application variable</param>
        /// <param name="room">Room to extract boundary info about</param>
        /// <returns>
        /// result is the list of BoundPair variables,
        /// each holding the bounding element id and the boundary curve
        /// </returns>
        public static List<BoundPair> GetRoomBoundaryDict_(UIApplication app, Room room)
        {
            // For each boundary segment, one or more pairs are added. A wall segment is probed at
            // three points: one wall found keeps the whole curve, while two or three found walls
            // cut it into the parts overlapping each wall's sides. Non-wall elements keep their
            // curve, and segments with no element take the wall a middle ray finds, if any.
            Document doc = room.Document;
            // Normalized distance from each end for the end probes, giving the parameters 0.005
            // and 0.995.
            double inOffset = 0.005;
            View3D view3d = Get3DView(app, doc);
            List<BoundPair> boundingsBoundPairs = new List<BoundPair>();

            SpatialElementBoundaryOptions opt = new SpatialElementBoundaryOptions();
            // Finish-face boundaries lie on wall surfaces, within the short reach
            // GetElementIdByRay accepts.
            opt.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            opt.StoreFreeBoundaryFaces = true;
            // One inner list per boundary loop; a null result leaves the returned list empty.
            IList<IList<BoundarySegment>> bounds = room.GetBoundarySegments(opt); //get Room boundary segments
            if (bounds != null)
            {
                foreach (IList<BoundarySegment> loop in bounds)
                {
                    foreach (BoundarySegment b in loop)
                    {
                        Curve c = GetBoundCurve(b);
                        Element theElement = GetBoundElement(room.Document, b);
                        if (theElement != null)
                        {
                            var curveWall = theElement as Wall;
                            if (curveWall != null)
                            {
                                // Mid height of the segment, used as the height at which wall
                                // sides are taken when a segment is cut.
                                double zH = c.Evaluate(0.5, true).Z;
                                List<int> founded = new List<int>();
                                // Three probes: near the start, at the middle and near the end.
                                // founded keeps each distinct wall id in the order first seen.
                                // Example: hits 5, 5, 7 give [5, 7].
                                int elementIdInt0 = GetElementIdByRay(app, doc, view3d, GetBoundCurve(b), inOffset);
                                #region GetElementIdByRay0
                                if ((elementIdInt0 != -1) && (founded.IndexOf(elementIdInt0) == -1))
                                {
                                    founded.Add(elementIdInt0);
                                }
                                #endregion //GetElementIdByRay0
                                int elementIdInt05 = GetElementIdByRay(app, doc, view3d, GetBoundCurve(b), 0.5);
                                #region GetElementIdByRay05
                                if ((elementIdInt05 != -1) && (founded.IndexOf(elementIdInt05) == -1))
                                {
                                    founded.Add(elementIdInt05);
                                }
                                #endregion //GetElementIdByRay05
                                int elementIdInt1 = GetElementIdByRay(app, doc, view3d, GetBoundCurve(b), (1.0 - inOffset));
                                #region GetElementIdByRay1
                                if ((elementIdInt1 != -1) && (founded.IndexOf(elementIdInt1) == -1))
                                {
                                    founded.Add(elementIdInt1);
                                }
                                #endregion //GetElementIdByRay1
                                // With exactly one wall, the whole curve is kept; if none of the
                                // three probes hits a wall, the segment adds no pair.
                                if (founded.Count == 1)
                                {
                                    // Классическая стена
                                    boundingsBoundPairs.Add(new BoundPair(theElement.Id.IntegerValue, GetBoundCurve(b)));
                                }
                                else if ((founded.Count == 2) || (founded.Count == 3))
                                {
                                    // Пересекающиеся стены
                                    List<Curve> houseWallSideFirst = GetWallSides(app, GetElement(doc, new ElementId(founded[0])) as Wall, zH);
                                    List<Curve> houseWallSideSecond = GetWallSides(app, GetElement(doc, new ElementId(founded[1])) as Wall, zH);

                                    // GetOverlappedCurve gives the part of c lying on the found
                                    // wall's sides, or null. Each pair still carries the segment's
                                    // own element id, and the found walls only decide how the
                                    // curve is cut, so one segment can add up to three pairs with
                                    // the same id.
                                    Curve overLPFirstWall = GetOverlappedCurve(app, ref houseWallSideFirst, ref c);
                                    if (overLPFirstWall != null)
                                    {
                                        boundingsBoundPairs.Add(new BoundPair(theElement.Id.IntegerValue, overLPFirstWall));
                                    }
                                    Curve overLPSecondWall = GetOverlappedCurve(app, ref houseWallSideSecond, ref c);
                                    if (overLPSecondWall != null)
                                    {
                                        boundingsBoundPairs.Add(new BoundPair(theElement.Id.IntegerValue, overLPSecondWall));
                                    }
                                    // A third piece is sought only when all three probes found
                                    // different walls.
                                    if (founded.Count == 3)
                                    {
                                        List<Curve> houseWallSideThird = GetWallSides(app, GetElement(doc, new ElementId(founded[2])) as Wall, zH);
                                        Curve overLPThirdWall = GetOverlappedCurve(app, ref houseWallSideThird, ref c);
                                        if (overLPThirdWall != null)
                                        {
                                            boundingsBoundPairs.Add(new BoundPair(theElement.Id.IntegerValue, overLPThirdWall));
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Bounding elements that are not walls keep the whole segment
                                // without any ray probes.
                                boundingsBoundPairs.Add(new BoundPair(theElement.Id.IntegerValue, GetBoundCurve(b)));
                            }
                        }
                        else
                        {
                            // No element: a single middle probe decides. If it finds a wall, the
                            // pair uses that wall's id; otherwise the segment is dropped.
                            int elementIdInt05 = GetElementIdByRay(app, doc, view3d, GetBoundCurve(b), 0.5); // Проверка на внутренний раздел
                            if (elementIdInt05 != -1)
                            {
                                boundingsBoundPairs.Add(new BoundPair(elementIdInt05, GetBoundCurve(b)));
                            }
                        }
                    }// foreach (BoundarySegment b in loop)
                } //foreach(IList<BoundarySegment> loop in bounds)
            } //if(bounds != null)
            return (boundingsBoundPairs);

        }

        /// <summary>
        /// Groups the room's finish-face boundary curves by the integer id of their bounding
        /// element, collecting that element's segments from every loop under one key. Segments
        /// without an element go under the wall a middle probe finds, or are dropped. Unlike
        /// GetRoomBoundaryDict_, wall segments are never cut here.
        /// </summary>
        public static Dictionary<int, List<Curve>> GetRoomBoundaryDict(UIApplication app, Room room)
        {
            Document doc = room.Document;
            View3D view3d = Get3DView(app, doc);
            Dictionary<int, List<Curve>> result = new Dictionary<int, List<Curve>>();

            SpatialElementBoundaryOptions opt = new SpatialElementBoundaryOptions();
            opt.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            opt.StoreFreeBoundaryFaces = true;
            IList<IList<BoundarySegment>> bounds = room.GetBoundarySegments(opt); //get Room boundary segments
            if (bounds != null)
            {
                foreach (IList<BoundarySegment> loop in bounds)
                {
                    foreach (BoundarySegment b in loop)
                    {
                        Element theElement = GetBoundElement(room.Document, b);
                        if (theElement != null)
                        {
                            // The first segment for an id creates its list and later ones append,
                            // so every segment of one element merges under a single key.
                            if (!result.ContainsKey(theElement.Id.IntegerValue))
                            {
                                result.Add(theElement.Id.IntegerValue, new List<Curve>());
                            }
                            result[theElement.Id.IntegerValue].Add(GetBoundCurve(b));
                        }
                        else
                        {
                            // A wall found by a probe shares its key with segments reported
                            // directly for that wall, so both kinds can land in one list.
                            int elementIdInt05 = GetElementIdByRay(app, doc, view3d, GetBoundCurve(b), 0.5); // Проверка на внутренний раздел
                            if (elementIdInt05 != -1)
                            {
                                if (!result.ContainsKey(elementIdInt05))
                                {
                                    result.Add(elementIdInt05, new List<Curve>());
                                }
                                result[elementIdInt05].Add(GetBoundCurve(b));
                            }
                        }
                    }// foreach (BoundarySegment b in loop)
                } //foreach(IList<BoundarySegment> loop in bounds)
            } //if(bounds != null)
            return (result);

        }

        /// <SUMMARY> 
        /// Gets the List of touching boundary curves of the room with picture from room
        /// </SUMMARY>
        /// <param name="app">UI Application variable</param>
        /// <param name="room">Room to define</param>
        /// <param name="roomImage">Picture of the whole room</param>
        /// <param name="picWidth">Width of the room picture</param>
        /// <param name="picHeight">Height of the room picture</param>
        /// <returns> 
        /// touchingCurves is the list of TouchingElement entities with room geometry and pictures
        /// </returns>
        public static List<TouchingElement> GetTouchingElementsFromRoom(UIApplication app, Room room, out Image roomImage, int picWidth, int picHeight)
        {
            Document doc = room.Document;
            List<TouchingElement> touchingElements = new List<TouchingElement>();
            // Whole-room picture: angles 90 and 0 give an unrotated plan, and with no marked
            // curves there are no red lines or label.
            roomImage = GetImageFromRoom(app, room, 90, 0, picWidth, picHeight, false, true);
            // One entry per bounding element id; each becomes one TouchingElement.
            Dictionary<int, List<Curve>> boundingSides = GetRoomBoundaryDict(app, room);
            int codeNumber = 0;
            foreach (var b in boundingSides)
            {
                // The key may come from a probe hit rather than from the boundary itself; either
                // way, it is an element id in this document.
                Element theElement = GetElement(doc, new ElementId(b.Key));
                // Each picture redraws the whole room with this element's curves in red and the
                // label codeNumber + 1, so N bounding elements cost N + 1 full renders.
                Image image = GetImageFromRoom(app, room, 90, 0, picWidth, picHeight, false, false, codeNumber, b.Value);
                TouchingElement newTouchingElement = new TouchingElement(room, image, b.Value, theElement);
                touchingElements.Add(newTouchingElement);
                codeNumber++;
            }
            // The list order follows the enumeration of boundingSides, the same order in which the
            // labels were numbered.
            return (touchingElements);
        }
    }
}
