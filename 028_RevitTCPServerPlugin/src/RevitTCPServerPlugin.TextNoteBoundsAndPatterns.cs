/*
 * Works out rectangles in a view's plane for laying out text notes, groups notes into a stamp, and
 * turns parsed hatch definitions into Revit fill patterns. GetBoundingBoxInView builds a four-edge
 * outline (bottom-left, top-left, top-right, bottom-right) from an element's box. GetMTextBounds
 * places a box against that outline, and GetTextNoteTargetBox stacks each note's outline from
 * corner 1 of such a box. The first GetTextNoteTargetBox overload carries running totals through
 * ref parameters, so notes must go through it in index order with the same totals. Pattern names
 * are uppercased when the dictionary is built and again on lookup, so lookups ignore case.
 */
using System.Collections.Generic;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using System.Linq;
using Autodesk.Revit.Attributes;
using System;
using System.Text;
using System.Globalization;
using System.Drawing.Imaging;
using log4net;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;


namespace RevitTCPServerPlugin {
    // ################################
    // Texts
    // ################################

    public partial class RevitTCPServerPlugin : IExternalApplication {

        // #####################
        // Text
        // #####################

        public static List<Line> GetTextNoteTargetBox(UIApplication app, Document doc, View view, int innerTextAlignment, bool isColumnTextAlignment,
            ref List<XYZ> mTextBox, out XYZ center, int currentIndex, int count, ref List<Line> dummyTextNoteBounds, double maxDummyWidth, double maxDummyHeight, double spacingHori, double spacingVert,
            double spacing, ref double currentHeight, ref double currentWidth, double paddingXInPercent, double paddingYInPercent, double paddingBetweenInPercent) {
            // No branch here sets center, so callers always get null back and must find the note's
            // center some other way.
            center = null;
            // we need to calculate where to place the text notes vertically next to each other
            double width = dummyTextNoteBounds[1].Length;
            double height = dummyTextNoteBounds[0].Length;

            // The spacing arguments passed in are ignored and replaced by percentages of this
            // note's own size. Example: paddingXInPercent 10 and width 2 ft give spacingHori 0.2
            // ft. The gap between notes scales with height even in row mode.
            spacingHori = (paddingXInPercent / 100.0) * width;
            spacingVert = (paddingYInPercent / 100.0) * height;
            spacing = (paddingBetweenInPercent / 100.0) * height;
            // That's all in feet
            XYZ nRight = (view.RightDirection.Normalize());
            XYZ nUp = (view.UpDirection.Normalize());
            // Corner 1 of mTextBox is the anchor. In the point lists GetMTextBounds returns,
            // corner 1 is the upper-left corner, so the origin moves right by the horizontal
            // padding and down by the vertical padding, into the box.
            XYZ newOrigin = app.Application.Create.NewXYZ(mTextBox[1].Add((app.Application.Create.NewXYZ(nRight.Multiply(spacingHori)))).Add(app.Application.Create.NewXYZ(nUp.Multiply(-spacingVert))));
            XYZ p0 = null;
            XYZ p1 = null;
            XYZ p2 = null;
            XYZ p3 = null;
            List<Line> bounds = new List<Line>();
            // Stays 0 for left alignment (case 0). Cases 1 and 2 replace it with an offset
            // measured against the widest dummy note.
            double textAlignOffset = 0;
            XYZ pointCorrectTextAlign = null;
            if (isColumnTextAlignment) {
                // Column mode moves down by the heights already placed plus one gap per note.
                // Example: currentIndex 1, currentHeight 0.5 and spacing 0.05 put this note's top
                // 0.6 ft below newOrigin.
                double upToStack = currentHeight + (currentIndex + 1) * spacing;
                XYZ upShift = app.Application.Create.NewXYZ(nUp.Multiply(-upToStack));
                XYZ textOrigin = app.Application.Create.NewXYZ(newOrigin.Add(upShift));
                switch (innerTextAlignment) {
                    case 0:
                    // The corners are built in the same order as GetBoundingBoxInView: p0
                    // bottom-left, p1 top-left, p2 top-right, p3 bottom-right. Notes grow down and
                    // to the right from the top-left point.
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 1:
                    // Centers this note inside a slot as wide as the widest dummy note. Example:
                    // maxDummyWidth 3 ft and width 2 ft give an offset of 0.5 ft to the right.
                    textAlignOffset = (maxDummyWidth - width) / 2.0;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 2:
                    // Right-aligns the note within the widest slot. Example: maxDummyWidth 3 ft
                    // and width 2 ft shift it 1 ft right, so its right edge lines up with the
                    // widest note.
                    textAlignOffset = maxDummyWidth - width;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    // Any alignment other than 0, 1 or 2 leaves p0 null. The method then returns
                    // an empty list, but it still adds to the running totals below.
                    default:
                    break;
                }
            } else {
                // Row mode moves right by the widths already placed plus one gap per note. The
                // alignment offset still shifts horizontally, so it moves the note within its slot
                // of the row.
                double rightToStack = currentWidth + (currentIndex + 1) * spacing;
                XYZ rightShift = app.Application.Create.NewXYZ(nRight.Multiply(rightToStack));
                XYZ textOrigin = app.Application.Create.NewXYZ(newOrigin.Add(rightShift));
                switch (innerTextAlignment) {
                    case 0:
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 1:
                    textAlignOffset = (maxDummyWidth - width) / 2.0;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 2:
                    textAlignOffset = maxDummyWidth - width;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    default:
                    break;
                }
            }
            // The four edges close the rectangle in corner order, so callers can read edge 0 as
            // the left side and edge 1 as the top, the same as the method's own input.
            if (p0 != null) {
                bounds.Add(CreateLine(app, p0, p1));
                bounds.Add(CreateLine(app, p1, p2));
                bounds.Add(CreateLine(app, p2, p3));
                bounds.Add(CreateLine(app, p3, p0));
            }
            // Both totals grow on every call, whichever mode is used. Column mode reads only
            // currentHeight and row mode reads only currentWidth, so a caller must pass the same
            // variables for every note of one stamp and reset them to 0 for a new one.
            currentWidth = currentWidth + width;
            currentHeight = currentHeight + height;
            return bounds;
        }
        /// <summary>
        /// Fixed-pitch variant: every note sits in a slot the size of the largest dummy note, so it
        /// needs no running totals. The spacing arguments are used as given, in feet, rather than
        /// derived from percentages.
        /// </summary>
        public static List<Line> GetTextNoteTargetBox(UIApplication app, Document doc, View view, int innerTextAlignment, bool isColumnTextAlignment,
            ref List<XYZ> mTextBox, out XYZ center, int currentIndex, int count, ref List<Line> dummyTextNoteBounds, double maxDummyWidth, double maxDummyHeight, double spacingHori, double spacingVert,
            double spacing) {
            center = null;
            // we need to calculate where to place the text notes vertically next to each other
            double width = dummyTextNoteBounds[1].Length;
            // As in the other overload, edge 0 gives the height and edge 1 the width, which
            // depends on the edge order GetBoundingBoxInView produces.
            double height = dummyTextNoteBounds[0].Length;
            // That's all in feet
            XYZ nRight = (view.RightDirection.Normalize());
            XYZ nUp = (view.UpDirection.Normalize());
            // Offsets corner 1 of mTextBox, the upper-left corner in GetMTextBounds output, right
            // by spacingHori and down by spacingVert.
            XYZ newOrigin = app.Application.Create.NewXYZ(mTextBox[1].Add((app.Application.Create.NewXYZ(nRight.Multiply(spacingHori)))).Add(app.Application.Create.NewXYZ(nUp.Multiply(-spacingVert))));
            XYZ p0 = null;
            XYZ p1 = null;
            XYZ p2 = null;
            XYZ p3 = null;
            List<Line> bounds = new List<Line>();
            double textAlignOffset = 0;
            XYZ pointCorrectTextAlign = null;
            if (isColumnTextAlignment) {
                // Unlike the other overload, index 0 sits exactly at newOrigin with no leading
                // gap. Example: currentIndex 2, maxDummyHeight 0.4 ft and spacing 0.1 ft move the
                // note 1.0 ft down.
                double upToStack = currentIndex * (maxDummyHeight + spacing);
                XYZ upShift = app.Application.Create.NewXYZ(nUp.Multiply(-upToStack));
                XYZ textOrigin = app.Application.Create.NewXYZ(newOrigin.Add(upShift));
                switch (innerTextAlignment) {
                    case 0:
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 1:
                    // Centers the note in its slot of width maxDummyWidth. Example: widths 3 ft
                    // and 2 ft give a 0.5 ft offset.
                    textAlignOffset = (maxDummyWidth - width) / 2.0;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 2:
                    // Right-aligns the note within its slot, so every right edge in the column
                    // falls on the same line.
                    textAlignOffset = maxDummyWidth - width;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    default:
                    break;
                }
            } else {
                // In row mode each slot is the widest dummy note plus one gap. Example:
                // currentIndex 3, maxDummyWidth 2 ft and spacing 0.25 ft move the note 6.75 ft
                // right.
                double rightToStack = currentIndex * (maxDummyWidth + spacing);
                XYZ rightShift = app.Application.Create.NewXYZ(nRight.Multiply(rightToStack));
                XYZ textOrigin = app.Application.Create.NewXYZ(newOrigin.Add(rightShift));
                switch (innerTextAlignment) {
                    case 0:
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 1:
                    textAlignOffset = (maxDummyWidth - width) / 2.0;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    case 2:
                    textAlignOffset = maxDummyWidth - width;
                    pointCorrectTextAlign = app.Application.Create.NewXYZ(textOrigin.Add(nRight.Multiply(textAlignOffset)));
                    p0 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nUp.Multiply(-height)));
                    p1 = app.Application.Create.NewXYZ(pointCorrectTextAlign);
                    p2 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)));
                    p3 = app.Application.Create.NewXYZ(pointCorrectTextAlign.Add(nRight.Multiply(width)).Add(nUp.Multiply(-height)));
                    break;
                    // An alignment other than 0 to 2 returns an empty list. This overload keeps no
                    // totals, so nothing else changes.
                    default:
                    break;
                }
            }
            // The edges are added in corner order: left side, top, right side, bottom.
            if (p0 != null) {
                bounds.Add(CreateLine(app, p0, p1));
                bounds.Add(CreateLine(app, p1, p2));
                bounds.Add(CreateLine(app, p2, p3));
                bounds.Add(CreateLine(app, p3, p0));
            }
            return bounds;
        }

        /// <summary>
        /// Collects the given notes into one group and tags its role as a stamp before returning
        /// it. The group is not null-checked before the role and name are set.
        /// </summary>
        public static Group GetMText(UIApplication app, Document doc, ref List<TextNote> groupParts) {
            Group grpOut = null;
            grpOut = GroupElements(doc, groupParts);
            SetGInfoRole(grpOut, stamp);
            // The first stamp's group type takes the shared name; when that name is already in
            // use, the type keeps its generated name.
            try {
                grpOut.GroupType.Name = RTCPS.mumStamp;
            } catch (Autodesk.Revit.Exceptions.ArgumentException) {
            }
            return grpOut;
        }

        /// <summary>
        /// Returns four corners (bottom-left, top-left, top-right, bottom-right) of a box boxWidth
        /// by boxHeight. Alignment 0 centers the box on center; alignments 1 to 4 attach it to the
        /// top-left, top-right, bottom-left or bottom-right corner of bounds. All four entries of
        /// bounds are read before the switch, so the list must hold four lines even for alignment
        /// 0, and center must be non-null for alignment 0.
        /// </summary>
        public static List<XYZ> GetMTextBounds(UIApplication app, Document doc, View view, Element element, XYZ center, ref List<Line> bounds, int textAlignment, bool isInnerTextAlignment, double boxWidth, double boxHeight) {
            List<XYZ> retPoints = new List<XYZ>();
            XYZ nRight = (view.RightDirection.Normalize());
            XYZ nUp = (view.UpDirection.Normalize());
            // Each edge's start point is one corner, because the edges run in corner order: edge 0
            // starts bottom-left, edge 1 top-left, edge 2 top-right and edge 3 bottom-right.
            XYZ p0 = GetEndPoint(bounds[0], 0);
            XYZ p1 = GetEndPoint(bounds[1], 0);
            XYZ p2 = GetEndPoint(bounds[2], 0);
            XYZ p3 = GetEndPoint(bounds[3], 0);
            XYZ pm0 = null;
            XYZ pm1 = null;
            XYZ pm2 = null;
            XYZ pm3 = null;
            switch (textAlignment) {
                case 0:
                // Half the width and half the height are measured each way from center. Example: a
                // 4 by 2 ft box puts pm0 2 ft left of center and 1 ft below it.
                pm0 = center.Add(nRight.Multiply(-boxWidth / 2.0).Add(nUp.Multiply(-boxHeight / 2.0)));
                pm1 = center.Add(nRight.Multiply(-boxWidth / 2.0).Add(nUp.Multiply(boxHeight / 2.0)));
                pm2 = center.Add(nRight.Multiply(boxWidth / 2.0).Add(nUp.Multiply(boxHeight / 2.0)));
                pm3 = center.Add(nRight.Multiply(boxWidth / 2.0).Add(nUp.Multiply(-boxHeight / 2.0)));
                break;
                case 1:
                // Inside placement keeps the box within the outline, sharing the corner. Outside
                // placement puts it diagonally beyond the corner, here up and to the left of the
                // top-left corner, touching it only at that point.
                if (isInnerTextAlignment) {
                    pm0 = p1.Add(nUp.Multiply(-boxHeight));
                    pm1 = app.Application.Create.NewXYZ(p1);
                    pm2 = p1.Add(nRight.Multiply(boxWidth));
                    pm3 = p1.Add(nRight.Multiply(boxWidth)).Add(nUp.Multiply(-boxHeight));
                } else {
                    // The top-left corner p1 becomes the box's bottom-right corner (pm3), so the
                    // box sits above and left of the outline.
                    pm0 = p1.Add(nRight.Multiply(-boxWidth));
                    pm1 = p1.Add(nRight.Multiply(-boxWidth).Add(nUp.Multiply(boxHeight)));
                    pm2 = p1.Add(nUp.Multiply(boxHeight));
                    pm3 = app.Application.Create.NewXYZ(p1);
                }
                break;
                case 2:
                if (isInnerTextAlignment) {
                    // Inside the outline, hanging down and left from the top-right corner, which
                    // becomes pm2.
                    pm0 = p2.Add(nRight.Multiply(-boxWidth)).Add(nUp.Multiply(-boxHeight));
                    pm1 = p2.Add(nRight.Multiply(-boxWidth));
                    pm2 = app.Application.Create.NewXYZ(p2);
                    pm3 = p2.Add(nUp.Multiply(-boxHeight));
                } else {
                    // Outside placement makes the top-right corner the box's bottom-left, so the
                    // box extends up and to the right.
                    pm0 = app.Application.Create.NewXYZ(p2);
                    pm1 = p2.Add(nUp.Multiply(boxHeight));
                    pm2 = p2.Add(nRight.Multiply(boxWidth)).Add(nUp.Multiply(boxHeight));
                    pm3 = p2.Add(nRight.Multiply(boxWidth));
                }
                break;
                case 3:
                if (isInnerTextAlignment) {
                    // Inside placement grows up and right from the bottom-left corner, which
                    // becomes pm0.
                    pm0 = app.Application.Create.NewXYZ(p0);
                    pm1 = p0.Add(nUp.Multiply(boxHeight));
                    pm2 = p0.Add(nRight.Multiply(boxWidth)).Add(nUp.Multiply(boxHeight));
                    pm3 = p0.Add(nRight.Multiply(boxWidth));
                } else {
                    // Outside placement makes the bottom-left corner the box's top-right (pm2), so
                    // the box lies below and left.
                    pm0 = p0.Add(nRight.Multiply(-boxWidth).Add(nUp.Multiply(-boxHeight)));
                    pm1 = p0.Add(nRight.Multiply(-boxWidth));
                    pm2 = app.Application.Create.NewXYZ(p0);
                    pm3 = p0.Add(nUp.Multiply(-boxHeight));
                }
                break;
                case 4:
                if (isInnerTextAlignment) {
                    // Inside placement grows up and left from the bottom-right corner, which
                    // becomes pm3.
                    pm0 = p3.Add(nRight.Multiply(-boxWidth));
                    pm1 = p3.Add(nRight.Multiply(-boxWidth)).Add(nUp.Multiply(boxHeight));
                    pm2 = p3.Add(nUp.Multiply(boxHeight));
                    pm3 = app.Application.Create.NewXYZ(p3);
                } else {
                    // Outside placement makes the bottom-right corner the box's top-left (pm1), so
                    // the box lies below and right.
                    pm0 = p3.Add(nUp.Multiply(-boxHeight));
                    pm1 = app.Application.Create.NewXYZ(p3);
                    pm2 = p3.Add(nRight.Multiply(boxWidth));
                    pm3 = p3.Add(nRight.Multiply(boxWidth)).Add(nUp.Multiply(-boxHeight));
                }
                break;
                default:
                break;
            }
            // Any alignment outside 0 to 4 returns an empty list. Callers that index corner 1,
            // such as GetTextNoteTargetBox, need one of the valid alignments.
            if (pm0 != null) {
                retPoints.Add(pm0);
                retPoints.Add(pm1);
                retPoints.Add(pm2);
                retPoints.Add(pm3);
            }
            return retPoints;
        }

        /// <summary>
        /// Outlines an element's box in the given view as four edges, in the order bottom-left,
        /// top-left, top-right, bottom-right. When the element has no box in that view, it returns
        /// an empty list with center left null.
        /// </summary>
        public static List<Line> GetBoundingBoxInView(UIApplication app, Document doc, View view, Element element, out XYZ center) {
            List<Line> retLines = new List<Line>();
            XYZ nRight = (view.RightDirection.Normalize());
            XYZ nUp = (view.UpDirection.Normalize());
            center = null;
            BoundingBoxXYZ bbox = element.get_BoundingBox(view);
            if (bbox != null) {
                center = GetCenter(app, bbox);
                // Width and height are world X and Y extents. They are laid out from Min along the
                // view's right and up directions, so the outline matches the box only when those
                // directions are world X and Y, as in a plan view.
                double width = bbox.Max.X - bbox.Min.X;
                double height = bbox.Max.Y - bbox.Min.Y;
                XYZ offsetH = app.Application.Create.NewXYZ(nRight.Multiply(width));
                XYZ offsetV = app.Application.Create.NewXYZ(nUp.Multiply(height));
                XYZ pRU = app.Application.Create.NewXYZ(bbox.Min.Add(offsetV));
                XYZ pLD = app.Application.Create.NewXYZ((bbox.Min.Add(offsetH)));
                // The edge order sets which edge callers read as the height (edge 0) and which as
                // the width (edge 1).
                retLines.Add(CreateLine(app, bbox.Min, pRU));
                retLines.Add(CreateLine(app, pRU, bbox.Max));
                retLines.Add(CreateLine(app, bbox.Max, pLD));
                retLines.Add(CreateLine(app, pLD, bbox.Min));
            }
            return retLines;
        }

        /// <summary>
        /// Finds the largest width and the largest height separately, so the pair can come from two
        /// different notes. Example: notes of 3 by 0.5 ft and 2 by 0.8 ft give (3, 0.8). Elements
        /// with no box in the view are skipped, and an empty list gives (0, 0).
        /// </summary>
        public static UV GetMaximumExtends(UIApplication app, Document doc, View view, ref List<Element> textNotes) {
            double maxWidth = 0;
            double maxHeight = 0;
            foreach (Element tn in textNotes) {
                BoundingBoxXYZ bbox = tn.get_BoundingBox(view);
                if (bbox != null) {
                    double width = bbox.Max.X - bbox.Min.X;
                    double height = bbox.Max.Y - bbox.Min.Y;
                    if (width > maxWidth) maxWidth = width;
                    if (height > maxHeight) maxHeight = height;
                }
            }
            UV retUV = app.Application.Create.NewUV(maxWidth, maxHeight);
            return retUV;
        }
        public static UV GetMaximumElement(UIApplication app, Document doc, View view, ref List<TextElement> textElements) {
            // Copies the text elements into a list of elements so the shared overload can measure
            // them. The ref on that overload then refers to this local copy, not the caller's
            // list.
            List<Element> textNotes = new List<Element>();
            foreach (TextElement el in textElements) {
                textNotes.Add(el);
            }
            return GetMaximumElement(app, doc, view, ref textNotes);
        }

        /// <summary>
        /// The same width and height maximum as GetMaximumExtends, taken separately over any
        /// elements' world X and Y extents in the view.
        /// </summary>
        public static UV GetMaximumElement(UIApplication app, Document doc, View view, ref List<Element> elements) {
            double maxWidth = 0;
            double maxHeight = 0;
            foreach (Element el in elements) {
                BoundingBoxXYZ bbox = el.get_BoundingBox(view);
                if (bbox != null) {
                    double width = bbox.Max.X - bbox.Min.X;
                    double height = bbox.Max.Y - bbox.Min.Y;
                    if (width > maxWidth) maxWidth = width;
                    if (height > maxHeight) maxHeight = height;
                }
            }
            UV retUV = app.Application.Create.NewUV(maxWidth, maxHeight);
            return retUV;
        }

        /// <summary>
        /// The same separate maxima taken over text notes. Notes with no box in the view add
        /// nothing.
        /// </summary>
        public static UV GetMaximumTextNote(UIApplication app, Document doc, View view, ref List<TextNote> textNotes) {
            double maxWidth = 0;
            double maxHeight = 0;
            foreach (TextNote tn in textNotes) {
                BoundingBoxXYZ bbox = tn.get_BoundingBox(view);
                if (bbox != null) {
                    double width = bbox.Max.X - bbox.Min.X;
                    double height = bbox.Max.Y - bbox.Min.Y;
                    if (width > maxWidth) maxWidth = width;
                    if (height > maxHeight) maxHeight = height;
                }
            }
            UV retUV = app.Application.Create.NewUV(maxWidth, maxHeight);
            return retUV;
        }


        public static List<TextNoteType> GetTextNoteTypes(Document doc) {
            return doc.GetTextNoteTypes();
        }

        public static Parameter GetParameterByName(Element element, BuiltInParameter bip) {
            return element.GetParameterByName(bip);
        }
        public static Parameter GetParameterByName(Element element, string parameterName) {
            return element.GetParameterByName(parameterName);
        }

        private List<Phase> GetPhasesSorted(List<Phase> unsortedPhases, bool latestFirst = false) {
            // latestFirst just swaps the compared pair, so phases run from the highest
            // SequenceNumber to the lowest. List.Sort is not stable, so phases with equal numbers
            // can come back in any order.
            Comparison<Phase> phaseComparer = (phase1, phase2) => latestFirst ? phase2.SequenceNumber.CompareTo(phase1.SequenceNumber) : phase1.SequenceNumber.CompareTo(phase2.SequenceNumber);

            // Sorts a copy, so the caller's list keeps its order.
            List<Phase> ret = new List<Phase>();
            ret.AddRange(unsortedPhases);
            ret.Sort(phaseComparer);
            return ret;
        }

        // #####################
        // Text tags
        // #####################


        public static ElementSet GetAnnotationSymbolsInView(UIApplication app, View view, AnnotationSymbolType annoType) {
            ElementSet elSetOut = new ElementSet();
            Document doc = app.ActiveUIDocument.Document;
            int visId = view.Id.IntegerValue;
            List<Element> annots = GetElementsNotTypes(doc, BuiltInCategory.OST_GenericAnnotation);
            foreach (Element el in annots) {
                if (el is AnnotationSymbol) {
                    AnnotationSymbol annoSymb = el as AnnotationSymbol;
                    // Type and view are matched by integer id value, so an instance counts only
                    // when both its type and its owner view match.
                    if (annoSymb.Symbol.Id.IntegerValue == annoType.Id.IntegerValue) {
                        if (annoSymb.OwnerViewId != null && annoSymb.OwnerViewId.IntegerValue == visId) {
                            elSetOut.Insert(annoSymb);
                        }
                    }
                }
            }
            return elSetOut;
        }
        /// <summary>
        /// Returns every annotation symbol in the generic annotation category, from any view,
        /// skipping elements in that category that are not annotation symbols.
        /// </summary>
        public static List<AnnotationSymbol> GetAnnotationSymbols(UIApplication app, Document doc) {
            List<AnnotationSymbol> elSetOut = new List<AnnotationSymbol>();
            List<Element> annots = GetElementsNotTypes(doc, BuiltInCategory.OST_GenericAnnotation);
            foreach (Element el in annots) {
                if (el is AnnotationSymbol) {
                    AnnotationSymbol annoSymb = el as AnnotationSymbol;
                    elSetOut.Add(annoSymb);
                }
            }
            return elSetOut;
        }

        /// <summary>
        /// Builds a key from the layout settings: eight fields joined by underscores, then each
        /// text format's string appended with no separator. Example: 1, 0, true, false, 0.5, 0.25,
        /// 0.1, 2 give "1_0_True_False_0.5_0.25_0.1_2_" followed by the format strings.
        /// </summary>
        public static string GetStringFromFormat(int innerTextAlign, int align, bool isInner, bool isVerticallyStacked, double spacingV, double spacingH, double spacingBetween, double scale, List<TextFormat> textFormats) {

            StringBuilder sb = new StringBuilder();
            // The doubles are formatted with the en-US culture, so the decimal mark is always a
            // point whatever the machine's culture. A comma would be ambiguous next to other keys
            // that split on punctuation.
            CultureInfo format = new CultureInfo("en-US");
            // 1
            sb.Append(innerTextAlign.ToString());
            sb.Append("_");
            // 2
            sb.Append(align.ToString());
            sb.Append("_");
            // 3
            sb.Append(isInner.ToString());
            sb.Append("_");
            // 4
            sb.Append(isVerticallyStacked.ToString());
            sb.Append("_");
            // 5
            sb.Append(spacingV.ToString(format));
            sb.Append("_");
            // 6
            sb.Append(spacingH.ToString(format));
            sb.Append("_");
            // 7 
            sb.Append(spacingBetween.ToString(format));
            sb.Append("_");
            // 8
            sb.Append(scale.ToString(format));
            sb.Append("_");
            // The format strings follow the trailing underscore in list order, so the same formats
            // in a different order give a different key.
            foreach (TextFormat tf in textFormats) {
                sb.Append(GetFormatString(tf));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Maps each detail component family to the format value it reports. Families that report
        /// an empty string are skipped, and when two families report the same value the first one
        /// found is kept.
        /// </summary>
        public static Dictionary<string, Family> GetAvailableFormatFamilies(UIApplication app, Document doc) {
            Dictionary<string, Family> dictOut = new Dictionary<string, Family>();
            List<Family> families = GetFamilies(doc, BuiltInCategory.OST_DetailComponents);
            foreach (Family fam in families) {
                string paramValue = GetAvailableFormat(fam);
                if (paramValue != "" && !dictOut.ContainsKey(paramValue)) {
                    dictOut.Add(paramValue, fam);
                }
            }
            return dictOut;
        }
        /// <summary>
        /// Creates a dictionary from available ACAD patterns
        /// </summary>
        /// <returns>Returns the a dictionary with patterns names as keys and pattern as values</returns>
        public static Dictionary<string, PatternDefinition> GetAvailablePatternDict(string patternFilePath) {

            // Keys are uppercased, and only the first definition of a name is kept, so a later
            // pattern with the same name in any case is dropped. The patterns come from
            // GetAcadPatterns; patternFilePath is not read here.
            Dictionary<string, PatternDefinition> dictOut = new Dictionary<string, PatternDefinition>();
            List<string> lines = GetAcadPatterns();
            MultiPatternDefinition mPatDef = new MultiPatternDefinition(lines);
            foreach (PatternDefinition patternDefinition in mPatDef.patternDefinitions) {
                string name = patternDefinition.name.ToUpper();
                if (!dictOut.ContainsKey(name)) {
                    dictOut.Add(name, patternDefinition);
                }
            }
            return dictOut;
        }

        public static FillPattern GetAcadFillPatternByName(UIApplication app, Document doc, string patternName, ref Dictionary<string, PatternDefinition> dict, double scale, View view = null) {
            // Uppercasing the name matches the keys built by GetAvailablePatternDict, so lookups
            // ignore case. The created pattern still takes the name as passed.
            string keyName = patternName.ToUpper();
            if (dict.ContainsKey(keyName)) {
                double scaleFit = 1;
                // A scale of zero or less falls back to 1, so every length is still multiplied by
                // a positive factor.
                if (scale > 0) scaleFit = scale;
                FillPatternTarget fPatTarget = FillPatternTarget.Drafting;
                FillPatternHostOrientation fPatOrient = FillPatternHostOrientation.ToView;
                // Every length from the pattern definition is multiplied by this factor. Example:
                // scale 2 turns a length of 10 into 10 × 2 × 0.0032808398950131233 ≈ 0.0656 ft.
                double convert = scaleFit * 0.0032808398950131233;
                FillPattern fPatOut = new FillPattern(patternName, fPatTarget, fPatOrient);
                List<FillGrid> fillGrids = new List<FillGrid>();
                // Each line definition becomes one fill grid, in the order the definition lists
                // them.
                foreach (LineDefinition lPattern in dict[keyName].lines) {
                    FillGrid fill = new FillGrid();
                    // Units transformation
                    double angle = GetRadiansFromDegrees(lPattern.angle);
                    double x = lPattern.xPos * convert;
                    double y = lPattern.yPos * convert;
                    double shift = lPattern.shift * convert;
                    double offset = lPattern.offset * convert;
                    List<double> visibleSegements = new List<double>();
                    // The visible and hidden parts of each dash are added as a pair of positive
                    // lengths, so a sign in the source never reaches SetSegments.
                    foreach (InterruptedLine iLine in lPattern.linePattern) {
                        visibleSegements.Add(Math.Abs(iLine.visibleLength) * convert);
                        visibleSegements.Add(Math.Abs(iLine.hiddenLength) * convert);
                    }
                    fill.Angle = angle;
                    fill.Origin = app.Application.Create.NewUV(x, y);
                    // The value read as shift becomes the grid's Offset, the distance between
                    // parallel lines, so a zero there is replaced by 0.01 ft before it is
                    // assigned.
                    if (shift == 0) {
                        shift = 0.01;
                    }
                    fill.Offset = shift;
                    fill.Shift = offset;
                    // A grid with no dash data gets the single segment 0. The Count check below
                    // therefore always passes, and every line definition adds a grid.
                    if (visibleSegements.Count == 0) visibleSegements.Add(0);
                    if (visibleSegements.Count > 0) {
                        fill.SetSegments(visibleSegements);
                        fillGrids.Add(fill);
                    }
                }
                // The grids are set once, after all of them are built. The method returns null,
                // not an empty pattern, when the name is not in the dictionary.
                fPatOut.SetFillGrids(fillGrids);
                return fPatOut;
            } else {
                return null;
            }
        }
    }
}
