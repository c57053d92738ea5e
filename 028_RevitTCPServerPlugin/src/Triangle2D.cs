/*
 * Holds a triangle projected onto the XY plane as three UV points and lays it out for a picture.
 * The constructor drops Z from the given XYZ points. GetFlattenedTriangle turns the triangle about
 * its center so that its longest side runs along the X axis, then shifts it so that side's first
 * vertex sits at the origin. GetImage draws that flattened triangle into a bitmap with a gray
 * fill, a line from the top vertex down to the base level, and width and height dimensions
 * labelled through GetDistInMeters, and returns both measured distances through out parameters.
 * The stored UIApplication is used to create the UV and XYZ values these steps need.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace RevitTCPServerPlugin
{
    public class Triangle2D
    {
        public Autodesk.Revit.DB.UV A;
        public Autodesk.Revit.DB.UV B;
        public Autodesk.Revit.DB.UV C;

        public TriangleGroup2D triangleGroup2D = null;

        /// <summary>
        /// Kept from construction because the edge-vector properties and GetImage create Revit
        /// values through it, so every instance needs a live application.
        /// </summary>
        Autodesk.Revit.UI.UIApplication app;

        /// <summary>
        /// Edge vectors are built fresh from the current vertices on every read, so changing A, B
        /// or C changes them too; GetFlattenedTriangle measures their angle to the X axis to choose
        /// its rotation.
        /// </summary>
        public Autodesk.Revit.DB.UV AB
        {
            get
            {
                return app.Application.Create.NewUV(B.Subtract(A));//the vector from A to B
            }
        }


        public Autodesk.Revit.DB.UV BC
        {
            get
            {
                return app.Application.Create.NewUV(C.Subtract(B));//the vector from B to C
            }
        }

        public Autodesk.Revit.DB.UV CA
        {
            get
            {
                return app.Application.Create.NewUV(A.Subtract(C));//the vector from C to A
            }
        }

        /// <summary>
        /// The length names follow the edge each one measures: a is AB, b is BC and c is CA, not
        /// the side opposite each vertex. This matches side indices 0, 1 and 2 in
        /// GetSideIndicesByLenght and the vectors AB, BC and CA.
        /// </summary>
        public double a
        {
            get
            {
                double result = A.DistanceTo(B);
                return result;
            }
        }

        public double b
        {
            get
            {
                double result = B.DistanceTo(C);
                return result;
            }
        }

        public double c
        {
            get
            {
                double result = C.DistanceTo(A);
                return result;
            }
        }


        /// <summary>
        /// Only X and Y of each point are kept and Z is dropped, so a 3D triangle becomes its
        /// projection on the XY plane; for example, (1,2,5) becomes UV (1,2).
        /// </summary>
        public Triangle2D(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.XYZ a, Autodesk.Revit.DB.XYZ b, Autodesk.Revit.DB.XYZ c)
        {
            this.app = app;
            this.A = new Autodesk.Revit.DB.UV(a.X, a.Y);
            this.B = new Autodesk.Revit.DB.UV(b.X, b.Y);
            this.C = new Autodesk.Revit.DB.UV(c.X, c.Y);
        }

        /// <summary>
        /// Each vertex is lifted to XYZ, mapped by t, and passed back through the constructor, so
        /// any Z the transform produces is discarded.
        /// </summary>
        public Triangle2D GetTransformedTriangle(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Transform t)
        {
            return new Triangle2D(app, t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, A)), t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, B)), t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, C)));
        }

        public Triangle2D GetFlattenedTriangle(Autodesk.Revit.UI.UIApplication app)
        {
            Autodesk.Revit.DB.UV extendVector = Autodesk.Revit.DB.UV.BasisU;//X-AXIS

            // Element 0 is the index of the longest side. It picks both the edge that is turned
            // onto the X axis and the vertex that becomes the origin below.
            System.Collections.Generic.List<int> sideIndices = this.GetSideIndicesByLenght();


            // UV.AngleTo is measured counterclockwise from the side to the X axis (0 to 2 PI), so
            // turning by it lays the side on the X axis whatever its orientation.
            double angle = 0;
            if (sideIndices[0] == 0)
            {
                angle = AB.AngleTo(extendVector);
            }
            else if (sideIndices[0] == 1)
            {
                angle = BC.AngleTo(extendVector);
            }
            else
            {
                angle = CA.AngleTo(extendVector);
            }

            // Rotating about the triangle's own center around Z turns it without moving it far;
            // the translation further down then fixes its final position.
            Autodesk.Revit.DB.UV center = RevitTCPServerPlugin.GetCenter(app, A, B, C);
            Autodesk.Revit.DB.XYZ center3D = app.Application.Create.NewXYZ(center.U, center.V, 0d);

            Autodesk.Revit.DB.Transform t = PXTransform.get_Rotation(center3D, Autodesk.Revit.DB.XYZ.BasisZ, angle);
            Triangle2D tr = new Triangle2D(app, t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, A)), t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, B)), t.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, C)));

            Autodesk.Revit.DB.XYZ start;
            Autodesk.Revit.DB.XYZ end;
            Autodesk.Revit.DB.XYZ extend;
            RevitTCPServerPlugin.GetExtends(app, tr, out start, out end, out extend);

            double width = end.X - start.X;
            double height = end.Y - start.Y;

            // The longest side's first vertex becomes the origin: A for AB, B for BC, and C for CA
            // as the default. Together with the rotation, that side then starts at (0,0) and runs
            // along positive X.
            Autodesk.Revit.DB.UV globalOrigin = tr.C;
            if (sideIndices[0] == 0)
            {
                globalOrigin = tr.A;
            }
            else if (sideIndices[0] == 1)
            {
                globalOrigin = tr.B;
            }

            Autodesk.Revit.DB.XYZ globalOrigin3D = RevitTCPServerPlugin.GetAsXYZ(app, globalOrigin);
            // Translating by the negated origin point moves that vertex to (0,0); for example, an
            // origin at (3,2) shifts every vertex by (-3,-2).
            Autodesk.Revit.DB.XYZ v = app.Application.Create.NewXYZ(globalOrigin3D.Negate());

            Autodesk.Revit.DB.Transform t2 = PXTransform.get_Translation(v);

            Triangle2D tr2 = new Triangle2D(app, t2.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, tr.A)), t2.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, tr.B)), t2.OfPoint(RevitTCPServerPlugin.GetAsXYZ(app, tr.C)));


            return tr2;
        }

        /// <summary>
        /// GetImage uses this as its scale reference, so the longest side sets how many pixels one
        /// model unit spans.
        /// </summary>
        public double GetLongestSide()
        {
            double result = Math.Max(this.a, Math.Max(this.b, this.c));
            return result;
        }

        /// <summary>
        /// Returns the side indices ordered longest, middle, shortest. Because the indices 0, 1 and
        /// 2 sum to 3, the middle one is 3 minus the other two. For example, sides [5, 3, 4] give
        /// max index 0 and min index 1, so the middle is 2 and the result is [0, 2, 1]. When
        /// lengths tie, IndexOf returns the first match.
        /// </summary>
        private System.Collections.Generic.List<int> GetSideIndicesByLenght()
        {
            System.Collections.Generic.List<int> indices = new System.Collections.Generic.List<int>();
            System.Collections.Generic.List<double> sides = new System.Collections.Generic.List<double>();

            sides.Add(A.DistanceTo(B));
            sides.Add(B.DistanceTo(C));
            sides.Add(C.DistanceTo(A));

            double maxValue = sides.Max();
            double minValue = sides.Min();

            int indexOfMax = sides.IndexOf(maxValue);
            int indexOfMin = sides.IndexOf(minValue);

            indices.Add(indexOfMax);
            indices.Add(3 - (indexOfMax + indexOfMin));
            indices.Add(indexOfMin);

            return indices;
        }


        /// <summary>
        /// Delegates to the shared GetCenter helper, which gives the same point
        /// GetFlattenedTriangle rotates about.
        /// </summary>
        public Autodesk.Revit.DB.UV GetCenter2D()
        {
            return RevitTCPServerPlugin.GetCenter(this.app, this.A, this.B, this.C);
        }

        /// <summary>
        /// Draws the flattened triangle rather than the stored one, so the longest side is
        /// horizontal in the picture. widthInFeet and heightInFeet receive the same distances that
        /// the b and h labels show, before GetDistInMeters formatting. The caller owns the returned
        /// bitmap.
        /// </summary>
        public System.Drawing.Image GetImage(int width, int height, out double widthInFeet, out double heightInFeet)
        {
            Triangle2D t = this.GetFlattenedTriangle(app);

            System.Drawing.Color drawColor = System.Drawing.Color.FromArgb(0, 0, 0);
            System.Drawing.Pen drawPen = new System.Drawing.Pen(drawColor);
            drawPen.Width = 1.0F;
            drawPen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;


            System.Drawing.Color drawColor2 = System.Drawing.Color.FromArgb(255, 187, 187);
            System.Drawing.Pen drawPen2 = new System.Drawing.Pen(drawColor2);
            drawPen2.Width = 1.0F;
            drawPen2.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen2.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawPen2.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            System.Drawing.StringFormat stringFormat = new System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoClip);
            stringFormat.LineAlignment = System.Drawing.StringAlignment.Center;
            stringFormat.Alignment = System.Drawing.StringAlignment.Center;

            System.Drawing.SolidBrush blueBrush = new System.Drawing.SolidBrush(System.Drawing.Color.Blue);
            System.Drawing.SolidBrush lightRedBrush = new System.Drawing.SolidBrush(drawPen2.Color);
            System.Drawing.SolidBrush lightGrayBrush = new System.Drawing.SolidBrush(System.Drawing.Color.LightGray);
            System.Drawing.SolidBrush blackBrush = new System.Drawing.SolidBrush(System.Drawing.Color.Black);


            float borderThickness = 0F;
            System.Drawing.Font stringFont = null;


            int textSize = 10;
            try
            {
                // If creating Arial throws, the error is logged and stringFont stays null. That is
                // the only way the fallback fonts below are reached.
                stringFont = new System.Drawing.Font("Arial", textSize);
            }
            catch (Exception e1) { RevitTCPServerPlugin.Log("Error", e1); }

            if (stringFont == null)
            {
                stringFont = new System.Drawing.Font("Segoe", textSize);
            }

            if (stringFont == null)
            {
                stringFont = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, textSize);
            }


            Autodesk.Revit.DB.XYZ start;
            Autodesk.Revit.DB.XYZ end;
            Autodesk.Revit.DB.XYZ extend;
            RevitTCPServerPlugin.GetExtends(this.app, t, out start, out end, out extend);
            double triangleWidth = end.X - start.X;
            double triangleHeight = end.Y - start.Y;

            double ratio = t.GetLongestSide();

            System.Collections.Generic.List<Autodesk.Revit.DB.Line> horizontalDimensions = new System.Collections.Generic.List<Autodesk.Revit.DB.Line>();
            System.Collections.Generic.List<Autodesk.Revit.DB.Line> verticalDimensions = new System.Collections.Generic.List<Autodesk.Revit.DB.Line>();
            System.Collections.Generic.List<Autodesk.Revit.DB.Line> referenceLines = new System.Collections.Generic.List<Autodesk.Revit.DB.Line>();
            System.Collections.Generic.List<Autodesk.Revit.DB.Line> edges = new System.Collections.Generic.List<Autodesk.Revit.DB.Line>();


            Autodesk.Revit.DB.XYZ tripleDotVector = Autodesk.Revit.DB.XYZ.BasisX;
            Autodesk.Revit.DB.Transform translateDots = PXTransform.get_Translation(tripleDotVector);

            double magnification = 1.0;
            // Scales the drawing so the longest side spans the image width minus 40 px; for
            // example, width 440 and a longest side of 10 give 40 px per model unit.
            magnification = ((double)width - 40d) / ratio;

            int upDistance = 0;
            // Keeps the triangle's base 40 px above the bottom edge, which leaves room for the
            // horizontal dimension drawn there.
            int margin = 40;


            System.Drawing.Bitmap bitMap = new System.Drawing.Bitmap(width, height);
            System.Drawing.Graphics bitMapGraph = System.Drawing.Graphics.FromImage(bitMap);


            bitMapGraph.Clear(System.Drawing.Color.White);
            bitMapGraph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            int borderDist = 0;
            int plusXshift = 5;

            //translate triangle according to Image coordinates
            System.Drawing.Point pA = new System.Drawing.Point();
            System.Drawing.Point pB = new System.Drawing.Point();
            System.Drawing.Point pC = new System.Drawing.Point();

            Autodesk.Revit.DB.XYZ triangleA = RevitTCPServerPlugin.GetAsXYZ(app, t.A);
            Autodesk.Revit.DB.XYZ triangleB = RevitTCPServerPlugin.GetAsXYZ(app, t.B);
            Autodesk.Revit.DB.XYZ triangleC = RevitTCPServerPlugin.GetAsXYZ(app, t.C);
            System.Collections.Generic.List<Autodesk.Revit.DB.XYZ> trianglePoints = new System.Collections.Generic.List<Autodesk.Revit.DB.XYZ>();
            trianglePoints.Add(triangleA);
            trianglePoints.Add(triangleB);
            trianglePoints.Add(triangleC);
            // The flattened vertices are reassigned by position: pA gets the lower-left point, pB
            // the top point and pC the lower-right point. The drawing code below can then rely on
            // these left, top and right roles instead of on A, B and C.
            Autodesk.Revit.DB.XYZ leftmostPoint = RevitTCPServerPlugin.GetLowerLeftMostPoint(app, trianglePoints, true);
            Autodesk.Revit.DB.XYZ topPoint = RevitTCPServerPlugin.GetTopMostPoint(app, trianglePoints);
            Autodesk.Revit.DB.XYZ rightMostPoint = RevitTCPServerPlugin.GetLowerRightMostPoint(app, trianglePoints, true);
            // Sits at the top point's X and the leftmost point's Y, i.e. the foot of the line
            // dropped from the apex to the base level; its distance to topPoint is the reported
            // height.
            Autodesk.Revit.DB.XYZ lowerRightCorner = this.app.Application.Create.NewXYZ(topPoint.X, leftmostPoint.Y, 0);

            // X is scaled by magnification and shifted 5 px in from the image's left edge.
            pA.X = plusXshift + (int)Math.Round(leftmostPoint.X * magnification) + upDistance;
            // Image Y grows downward, so model Y is flipped; with height 300, a point at Y 0 lands
            // on row 300 - 0 - 1 - 40 = 259.
            pA.Y = height - (int)Math.Round(leftmostPoint.Y * magnification) - 1 - margin;

            pB.X = plusXshift + (int)Math.Round(topPoint.X * magnification) + upDistance;
            pB.Y = height - (int)Math.Round(topPoint.Y * magnification) - 1 - margin;

            pC.X = plusXshift + (int)Math.Round(rightMostPoint.X * magnification) + upDistance;
            pC.Y = height - (int)Math.Round(rightMostPoint.Y * magnification) - 1 - margin;


            System.Drawing.Point pD = new System.Drawing.Point();
            pD.X = plusXshift + (int)Math.Round(lowerRightCorner.X * magnification) + upDistance;
            pD.Y = height - (int)Math.Round(lowerRightCorner.Y * magnification) - 1 - margin;



            // The fill is drawn before the border lines so that the black outline stays on top of
            // the gray.
            System.Drawing.Point[] drawPoints = new System.Drawing.Point[3];
            drawPoints[0] = pA;
            drawPoints[1] = pB;
            drawPoints[2] = pC;

            //fill triangle
            bitMapGraph.FillPolygon(lightGrayBrush, drawPoints);

            //draw border
            bitMapGraph.DrawLine(drawPen, pA, pB);
            bitMapGraph.DrawLine(drawPen, pB, pC);
            bitMapGraph.DrawLine(drawPen, pC, pA);

            //draw extra line for height
            bitMapGraph.DrawLine(drawPen, pB, pD);

            // Each label is centered in an 80 px square, twice this half size, around an anchor
            // point, and borderDist 0 adds no padding. The "h" anchor sits 10 px right of the
            // height line and halfway along it.
            int pointHalfRectSize = 40;
            System.Drawing.PointF dimentionDotv = new System.Drawing.PointF(pD.X + 10, (pB.Y + pD.Y) / 2f);
            System.Drawing.Point pLow = new System.Drawing.Point((int)dimentionDotv.X - pointHalfRectSize, (int)dimentionDotv.Y - pointHalfRectSize);
            System.Drawing.Point pHigh = new System.Drawing.Point((int)dimentionDotv.X + pointHalfRectSize, (int)dimentionDotv.Y + pointHalfRectSize);
            System.Drawing.Rectangle rect = new System.Drawing.Rectangle(new System.Drawing.Point(pLow.X - borderDist, pLow.Y - borderDist), new System.Drawing.Size(2 * borderDist + pHigh.X - pLow.X, 2 * borderDist + pHigh.Y - pLow.Y));
            bitMapGraph.DrawString("h", stringFont, blueBrush, rect, stringFormat);


            //draw dimensions---------------------------------------


            int dim1LineLenghtY = 10;


            //lower horizontal dimension
            System.Drawing.Point dimension1IstPointA = new System.Drawing.Point(pA.X, height - (2));
            System.Drawing.Point dimension1IstPointB = new System.Drawing.Point(pA.X, height - (2 + dim1LineLenghtY));
            bitMapGraph.DrawLine(drawPen, dimension1IstPointA, dimension1IstPointB);

            System.Drawing.Point dimension1IIndPointA = new System.Drawing.Point(pC.X, height - (2));
            System.Drawing.Point dimension1IIndPointB = new System.Drawing.Point(pC.X, height - (2 + dim1LineLenghtY));
            bitMapGraph.DrawLine(drawPen, dimension1IIndPointA, dimension1IIndPointB);

            System.Drawing.Point dimension1IIIndPointA = new System.Drawing.Point(pA.X - dim1LineLenghtY / 2, height - (2 + dim1LineLenghtY / 2));
            System.Drawing.Point dimension1IIIndPointB = new System.Drawing.Point(pC.X + dim1LineLenghtY / 2, height - (2 + dim1LineLenghtY / 2));
            bitMapGraph.DrawLine(drawPen, dimension1IIIndPointA, dimension1IIIndPointB);


            //vertical right dimension
            System.Drawing.Point dimension2IstPointA = new System.Drawing.Point(width - (2 + dim1LineLenghtY), pA.Y);
            // Uses the same layout on the right edge: ticks at the rows of pA and pB span 2 to 12
            // px in from the edge, and the joining line at 7 px reaches 5 px beyond each tick.
            System.Drawing.Point dimension2IstPointB = new System.Drawing.Point(width - (2), pA.Y);

            System.Drawing.Point dimension2IIndPointA = new System.Drawing.Point(width - (2 + dim1LineLenghtY), pB.Y);
            System.Drawing.Point dimension2IIndPointB = new System.Drawing.Point(width - (2), pB.Y);

            System.Drawing.Point dimension2IIIndPointA = new System.Drawing.Point(width - (2 + dim1LineLenghtY / 2), pB.Y - dim1LineLenghtY / 2);
            System.Drawing.Point dimension2IIIndPointB = new System.Drawing.Point(width - (2 + dim1LineLenghtY / 2), pA.Y + dim1LineLenghtY / 2);

            bitMapGraph.DrawLine(drawPen, dimension2IstPointA, dimension2IstPointB);
            bitMapGraph.DrawLine(drawPen, dimension2IIndPointA, dimension2IIndPointB);
            bitMapGraph.DrawLine(drawPen, dimension2IIIndPointB, dimension2IIIndPointA);



            //draw dimension texts
            dimentionDotv = new System.Drawing.PointF((pA.X + pC.X) / 2f, dimension1IIIndPointA.Y - 10);
            // The width label is centered between pA and pC, 10 px above the dimension line, which
            // puts it 17 px above the bottom edge.
            pLow = new System.Drawing.Point((int)dimentionDotv.X - pointHalfRectSize, (int)dimentionDotv.Y - pointHalfRectSize);
            pHigh = new System.Drawing.Point((int)dimentionDotv.X + pointHalfRectSize, (int)dimentionDotv.Y + pointHalfRectSize);
            rect = new System.Drawing.Rectangle(new System.Drawing.Point(pLow.X - borderDist, pLow.Y - borderDist), new System.Drawing.Size(2 * borderDist + pHigh.X - pLow.X, 2 * borderDist + pHigh.Y - pLow.Y));
            bitMapGraph.DrawString("b = " + RevitTCPServerPlugin.GetDistInMeters(leftmostPoint.DistanceTo(rightMostPoint)), stringFont, blackBrush, rect, stringFormat);


            dimentionDotv = new System.Drawing.PointF(dimension2IIIndPointA.X - 10, (pA.Y + pB.Y) / 2f);
            pLow = new System.Drawing.Point((int)dimentionDotv.X - pointHalfRectSize, (int)dimentionDotv.Y - pointHalfRectSize);
            pHigh = new System.Drawing.Point((int)dimentionDotv.X + pointHalfRectSize, (int)dimentionDotv.Y + pointHalfRectSize);
            rect = new System.Drawing.Rectangle(new System.Drawing.Point(pLow.X - borderDist, pLow.Y - borderDist), new System.Drawing.Size(2 * borderDist + pHigh.X - pLow.X, 2 * borderDist + pHigh.Y - pLow.Y));
            // To write the height label vertically, the origin moves to its anchor, 10 px left of
            // the vertical dimension line and midway between the rows of pA and pB. The box is
            // rebuilt around (0,0), and the 270 degree rotation turns the text about its own
            // center so it reads upward. ResetTransform then restores plain pixel coordinates for
            // anything drawn later.
            bitMapGraph.TranslateTransform(dimentionDotv.X, dimentionDotv.Y);
            dimentionDotv = new System.Drawing.PointF(0, 0);
            pLow = new System.Drawing.Point((int)dimentionDotv.X - pointHalfRectSize, (int)dimentionDotv.Y - pointHalfRectSize);
            pHigh = new System.Drawing.Point((int)dimentionDotv.X + pointHalfRectSize, (int)dimentionDotv.Y + pointHalfRectSize);
            rect = new System.Drawing.Rectangle(new System.Drawing.Point(pLow.X - borderDist, pLow.Y - borderDist), new System.Drawing.Size(2 * borderDist + pHigh.X - pLow.X, 2 * borderDist + pHigh.Y - pLow.Y));
            bitMapGraph.RotateTransform((float)270);
            bitMapGraph.DrawString("h = " + RevitTCPServerPlugin.GetDistInMeters(topPoint.DistanceTo(lowerRightCorner)), stringFont, blackBrush, rect, stringFormat);
            bitMapGraph.ResetTransform();


            // These are the same raw distances used in the labels; the height runs from the top
            // point to the point under it at the leftmost point's Y.
            widthInFeet = leftmostPoint.DistanceTo(rightMostPoint);
            heightInFeet = topPoint.DistanceTo(lowerRightCorner);


            // Only the Graphics is disposed here; the bitmap it drew on is returned to the caller.
            bitMapGraph.Dispose();
            return bitMap;
        }
    }
}
