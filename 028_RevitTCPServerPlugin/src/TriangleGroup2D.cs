/*
 * Holds a list of 2D triangles together with a Revit UIApplication, and renders them into a
 * bitmap. GetImage scales the group's extents to the image width. It fills and outlines each
 * triangle, optionally numbers them, and can highlight one triangle chosen by index. It then draws
 * a width and a height dimension with labels derived from the outer corner points. The Triangles
 * list must be filled before GetImage is called. Sort reorders that same list by the distance of
 * each triangle's 2D center from a far lower-left reference point, so the order the numbers are
 * drawn in follows it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using System.IO.Pipes;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Group of 2D triangles that can be drawn as an image
    /// </summary>
    public class TriangleGroup2D
    {
        /// <summary>
        /// Passed to every RevitTCPServerPlugin helper and used to create XYZ and UV values, so it
        /// must be set before GetImage or Sort runs.
        /// </summary>
        public Autodesk.Revit.UI.UIApplication app;

        /// <summary>
        /// If subtraction is used or not
        /// </summary>
        public bool subtract;

        /// <summary>
        /// List of triangles in this group
        /// </summary>
        public List<Triangle2D> Triangles = new List<Triangle2D>();

        /// <summary>
        /// Constructorwith paramters
        /// </summary>
        /// <param name="app"></param>
        /// <param name="subtract"></param>
        public TriangleGroup2D(Autodesk.Revit.UI.UIApplication app, bool subtract)
        {
            this.app = app;
            this.subtract = subtract;
        }

        /// <summary>
        /// Gets the image of a triangle group
        /// </summary>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <returns></returns>
        public System.Drawing.Image GetImage(int width, int height, int index = -1, bool drawNumbers = false)
        {
            // The black pen draws triangle outlines, dimension ticks and dimension bars.
            var blackColor = System.Drawing.Color.FromArgb(0, 0, 0);
            var blackpen = new System.Drawing.Pen(blackColor);

            blackpen.Width = 1.0F;
            blackpen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            blackpen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            blackpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // Only this pen's color is used later, to build the pale fill brush for the
            // highlighted triangle.
            var redColor = System.Drawing.Color.FromArgb(255, 187, 187);
            var redpen = new System.Drawing.Pen(redColor);

            redpen.Width = 1.0F;
            redpen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            redpen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            redpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // Centering on both axes with NoClip places each label in the middle of its layout
            // rectangle and lets longer text spill past its edges.
            var format = new System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoClip);
            format.LineAlignment = System.Drawing.StringAlignment.Center;
            format.Alignment = System.Drawing.StringAlignment.Center;


            var fontpen = new System.Drawing.SolidBrush(System.Drawing.Color.Blue);
            var redpenbrush = new System.Drawing.SolidBrush(redpen.Color);
            var filpenbrush = new System.Drawing.SolidBrush(System.Drawing.Color.LightGray);

            // With gap at zero, every label rectangle is exactly 2 * circlerad square around its
            // center point.
            int gap = 0;

            System.Drawing.Font fnt = null;

            int fontSize = 10;

            // If creating Arial throws, the error is logged and Segoe is tried next; the generic
            // sans-serif family is reached only if fnt is still null after that.
            try
            {
                fnt = new System.Drawing.Font("Arial", fontSize);
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }
            if (fnt == null)
            {
                fnt = new System.Drawing.Font("Segoe", fontSize);
            }

            if (fnt == null)
            {
                fnt = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, fontSize);
            }

            var allpoints = new List<XYZ>();
            // GetExtends supplies corner points of the whole group; only bottompoint and toppoint
            // feed the scale below.
            RevitTCPServerPlugin.GetExtends(this.app, this, out XYZ bottompoint, out XYZ toppoint, out XYZ leftpoint); ;

            double XL = toppoint.X - bottompoint.X;
            double YL = toppoint.Y - bottompoint.Y;
            double BL = toppoint.Subtract(bottompoint).GetLength();

            // A translation by the zero vector, handed to every GetTransformedTriangle call.
            XYZ shiftx = XYZ.Zero;
            var moveTransform = PXTransform.get_Translation(shiftx);

            double Scale = 1;
            // Pixels per model unit: the width minus a 40 px margin, divided by the bottom-to-top
            // diagonal length, so the diagonal fits the width. Example: width 440 and BL 20 give
            // Scale 20.
            Scale = ((double)width - 40) / BL;
            int padleft = 0;
            int padbottom = 40;
            // Every point is mapped as x = 5 + round(X * Scale) and y = height - round(Y * Scale)
            // - 1 - 40. This flips Y because bitmap rows grow downward and keeps a 40 px strip
            // free at the bottom for the width dimension. Example: height 300, Y 2 and Scale 20
            // give y = 300 - 40 - 1 - 40 = 219.
            int halfpad = 5;

            var bitmap = new System.Drawing.Bitmap(width, height);
            var graphics = System.Drawing.Graphics.FromImage(bitmap);
            graphics.Clear(System.Drawing.Color.White);
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            int counter = 0;
            foreach (var t in this.Triangles)
            {
                var triangle = t.GetTransformedTriangle(this.app, moveTransform);
                System.Drawing.Point p1 = new System.Drawing.Point();
                System.Drawing.Point p2 = new System.Drawing.Point();
                System.Drawing.Point p3 = new System.Drawing.Point();
                var xyza = RevitTCPServerPlugin.GetAsXYZ(app, triangle.A);
                var xyzb = RevitTCPServerPlugin.GetAsXYZ(app, triangle.B);
                var xyzc = RevitTCPServerPlugin.GetAsXYZ(app, triangle.C);
                // The transformed corners of every triangle are collected here, and the dimension
                // step at the end reads its extreme points from them.
                allpoints.Add(xyza);
                allpoints.Add(xyzb);
                allpoints.Add(xyzc);

                p1.X = halfpad + (int)Math.Round(xyza.X * Scale) + padleft;
                p1.Y = height - (int)Math.Round(xyza.Y * Scale) - 1 - padbottom;

                p2.X = halfpad + (int)Math.Round(xyzb.X * Scale) + padleft;
                p2.Y = height - (int)Math.Round(xyzb.Y * Scale) - 1 - padbottom;

                p3.X = halfpad + (int)Math.Round(xyzc.X * Scale) + padleft;
                p3.Y = height - (int)Math.Round(xyzc.Y * Scale) - 1 - padbottom;

                var shape = new System.Drawing.Point[]
                {
                p1,p2,p3
                };

                // The fill comes before the three edges so the black outline stays visible on top
                // of the gray.
                graphics.FillPolygon(filpenbrush, shape);
                graphics.DrawLine(blackpen, p1, p2);
                graphics.DrawLine(blackpen, p2, p3);
                graphics.DrawLine(blackpen, p3, p1);

                int circlerad = 10;

                // Labels are 1-based, in list order, and centered on the triangle's barycenter
                // inside a 20 x 20 px box.
                if (drawNumbers)
                {
                    var p4 = RevitTCPServerPlugin.GetBaryCenter2D(this.app, p1, p2, p3);
                    System.Drawing.Point tl = new System.Drawing.Point((int)p4.X - circlerad, (int)p4.Y - circlerad);
                    System.Drawing.Point br = new System.Drawing.Point((int)p4.X + circlerad, (int)p4.Y + circlerad);
                    System.Drawing.Rectangle r = new System.Drawing.Rectangle(
                    new System.Drawing.Point(tl.X - gap, tl.Y - gap),
                    new System.Drawing.Size(2 * gap + br.X - tl.X,
                                            2 * gap + br.Y - tl.Y));

                    graphics.DrawString((counter + 1).ToString(), fnt, fontpen,
                         r, format);
                }

                counter++;
            }

            // The highlight is drawn after all triangles so it lies on top of them. An index of -1
            // or one past the list end skips it. Its label is drawn even when drawNumbers is
            // false.
            if (index > -1 && this.Triangles.Count > index)
            {
                var thirdriangle = this.Triangles[index].GetTransformedTriangle(this.app, moveTransform);
                System.Drawing.Point q1 = new System.Drawing.Point();
                System.Drawing.Point q2 = new System.Drawing.Point();
                System.Drawing.Point q3 = new System.Drawing.Point();
                var xyza = RevitTCPServerPlugin.GetAsXYZ(app, thirdriangle.A);
                var xyzb = RevitTCPServerPlugin.GetAsXYZ(app, thirdriangle.B);
                var xyzc = RevitTCPServerPlugin.GetAsXYZ(app, thirdriangle.C);

                q1.X = halfpad + (int)Math.Round(xyza.X * Scale) + padleft;
                q1.Y = height - (int)Math.Round(xyza.Y * Scale) - 1 - padbottom;

                q2.X = halfpad + (int)Math.Round(xyzb.X * Scale) + padleft;
                q2.Y = height - (int)Math.Round(xyzb.Y * Scale) - 1 - padbottom;

                q3.X = halfpad + (int)Math.Round(xyzc.X * Scale) + padleft;
                q3.Y = height - (int)Math.Round(xyzc.Y * Scale) - 1 - padbottom;

                var shape = new System.Drawing.Point[]
                {
                q1,q2,q3
                };

                graphics.DrawLine(blackpen, q1, q2);
                graphics.DrawLine(blackpen, q2, q3);
                graphics.DrawLine(blackpen, q3, q1);
                graphics.FillPolygon(redpenbrush, shape);

                int circlerad = 10;

                var p4 = RevitTCPServerPlugin.GetBaryCenter2D(this.app, q1, q2, q3);
                System.Drawing.Point tl = new System.Drawing.Point((int)p4.X - circlerad, (int)p4.Y - circlerad);
                System.Drawing.Point br = new System.Drawing.Point((int)p4.X + circlerad, (int)p4.Y + circlerad);
                System.Drawing.Rectangle r = new System.Drawing.Rectangle(
                new System.Drawing.Point(tl.X - gap, tl.Y - gap),
                new System.Drawing.Size(2 * gap + br.X - tl.X,
                                        2 * gap + br.Y - tl.Y));

                graphics.DrawString((index + 1).ToString(), fnt, fontpen,
                     r, format);
            }

            // This step runs only if at least one triangle added points; otherwise the image holds
            // just the triangles, or is plain white for an empty group.
            if (allpoints.Count > 0)
            {
                System.Drawing.Point s1 = new System.Drawing.Point();
                System.Drawing.Point s2 = new System.Drawing.Point();
                System.Drawing.Point s3 = new System.Drawing.Point();

                var bottomleft = RevitTCPServerPlugin.GetLowerLeftMostPoint(this.app, allpoints, false);
                var topleft = RevitTCPServerPlugin.GetTopMostPoint(this.app, allpoints);
                var bottomright = RevitTCPServerPlugin.GetLowerRightMostPoint(this.app, allpoints, false);
                // Built from topleft.X and bottomleft.Y with Z set to 0. Its distance from topleft
                // is the height measured on the topleft vertical.
                var topright = this.app.Application.Create.NewXYZ(topleft.X, bottomleft.Y, 0);

                s1.X = halfpad + (int)Math.Round(bottomleft.X * Scale) + padleft;
                s1.Y = height - (int)Math.Round(bottomleft.Y * Scale) - 1 - padbottom;

                s2.X = halfpad + (int)Math.Round(topleft.X * Scale) + padleft;
                s2.Y = height - (int)Math.Round(topleft.Y * Scale) - 1 - padbottom;

                s3.X = halfpad + (int)Math.Round(bottomright.X * Scale) + padleft;
                s3.Y = height - (int)Math.Round(bottomright.Y * Scale) - 1 - padbottom;

                System.Drawing.Point s4 = new System.Drawing.Point();

                s4.X = halfpad + (int)Math.Round(topright.X * Scale) + padleft;
                s4.Y = height - (int)Math.Round(topright.Y * Scale) - 1 - padbottom;

                var rednpen = new System.Drawing.SolidBrush(System.Drawing.Color.Black);

                int circlerad = 40;

                // staffWid is the tick length in pixels. The width dimension sits 2 px above the
                // bottom edge with ticks at the bottomleft and bottomright columns. Its bar runs
                // at mid-tick height and overshoots each tick by 5 px.
                int staffWid = 10;

                var b1 = new System.Drawing.Point(s1.X, height - 2);
                var b2 = new System.Drawing.Point(s1.X, height - (2 + staffWid));
                var b11 = new System.Drawing.Point(s3.X, height - 2);
                var b22 = new System.Drawing.Point(s3.X, height - (2 + staffWid));

                graphics.DrawLine(blackpen, b1, b2);
                graphics.DrawLine(blackpen, b11, b22);
                var bwidth1 = new System.Drawing.Point(s1.X - (int)staffWid / 2, height - (2 + staffWid / 2));
                var bwidth2 = new System.Drawing.Point(s3.X + (int)staffWid / 2, height - (2 + staffWid / 2));
                graphics.DrawLine(blackpen, bwidth1, bwidth2);

                // The height dimension hugs the right image edge, with ticks at the pixel rows of
                // bottomleft and topleft and a vertical bar overshooting each by 5 px.
                var h1 = new System.Drawing.Point(width - (2 + staffWid), s1.Y);
                var h2 = new System.Drawing.Point(width - 2, s1.Y);
                var h11 = new System.Drawing.Point(width - (2 + staffWid), s2.Y);
                var h12 = new System.Drawing.Point(width - 2, s2.Y);
                graphics.DrawLine(blackpen, h1, h2);
                graphics.DrawLine(blackpen, h11, h12);
                var hwidth1 = new System.Drawing.Point(width - (2 + staffWid / 2), s2.Y - (int)staffWid / 2);
                var hwidth2 = new System.Drawing.Point(width - (2 + staffWid / 2), s1.Y + (int)staffWid / 2);
                graphics.DrawLine(blackpen, hwidth2, hwidth1);



                // The b label is centered 10 px above the width bar, midway between its ticks, in
                // an 80 x 80 px box since circlerad is 40.
                System.Drawing.PointF console3 = new System.Drawing.PointF((float)(s1.X + s3.X) / 2, (float)(bwidth1.Y - 10));
                System.Drawing.Point tl = new System.Drawing.Point((int)console3.X - circlerad, (int)console3.Y - circlerad);
                System.Drawing.Point br = new System.Drawing.Point((int)console3.X + circlerad, (int)console3.Y + circlerad);
                System.Drawing.Rectangle r = new System.Drawing.Rectangle(
                new System.Drawing.Point(tl.X - gap, tl.Y - gap),
                new System.Drawing.Size(2 * gap + br.X - tl.X,
                                        2 * gap + br.Y - tl.Y));

                // The width text is the 3D distance bottomleft to bottomright, formatted by
                // GetDistInMeters.
                graphics.DrawString("b = " + RevitTCPServerPlugin.GetDistInMeters(bottomleft.DistanceTo(bottomright)), fnt, rednpen,
                     r, format);

                // The h label anchor is 10 px left of the vertical bar, midway between its ticks.
                console3 = new System.Drawing.PointF((float)(hwidth1.X - 10), (float)(s1.Y + s2.Y) / 2);
                tl = new System.Drawing.Point((int)console3.X - circlerad, (int)console3.Y - circlerad);
                br = new System.Drawing.Point((int)console3.X + circlerad, (int)console3.Y + circlerad);
                r = new System.Drawing.Rectangle(
                new System.Drawing.Point(tl.X - gap, tl.Y - gap),
                new System.Drawing.Size(2 * gap + br.X - tl.X,
                                        2 * gap + br.Y - tl.Y));
                // The origin is moved to the anchor and the rectangle rebuilt around (0,0), so the
                // 270 degree rotation turns the text about its own center, reading bottom to top.
                graphics.TranslateTransform(console3.X, console3.Y);
                console3 = new System.Drawing.PointF(0, 0);
                tl = new System.Drawing.Point((int)console3.X - circlerad, (int)console3.Y - circlerad);
                br = new System.Drawing.Point((int)console3.X + circlerad, (int)console3.Y + circlerad);
                r = new System.Drawing.Rectangle(
                new System.Drawing.Point(tl.X - gap, tl.Y - gap),
                new System.Drawing.Size(2 * gap + br.X - tl.X,
                                        2 * gap + br.Y - tl.Y));

                graphics.RotateTransform(270);

                graphics.DrawString("h = " + RevitTCPServerPlugin.GetDistInMeters(topleft.DistanceTo(topright)), fnt, rednpen,
                     r, format);

                // Clears the translation and rotation so no later drawing on this Graphics
                // inherits them.
                graphics.ResetTransform();
            }

            // Only the Graphics object is released here; the returned bitmap belongs to the
            // caller.
            graphics.Dispose();
            return bitmap;
        }

        /// <summary>
        /// Sorts traiangles by distance from left bottom corner
        /// </summary>
        public void Sort()
        {
            // The reference point (-1000, -1000) lies far below and left of typical coordinates,
            // so order runs roughly from the lower-left outward. Example: centers (0,0) and (10,0)
            // are about 1414.21 and 1421.30 away, so (0,0) sorts first. List.Sort is not stable,
            // so triangles at equal distance may end up in any order.
            var tmpPoint = app.Application.Create.NewUV(-1000, -1000);
            this.Triangles.Sort(
                (wp1, wp2) =>
                                    wp1.GetCenter2D().DistanceTo(tmpPoint).CompareTo
                                    (wp2.GetCenter2D().DistanceTo(tmpPoint))
                                    );
        }
    }
}
