/*
 * Helpers for text-note alignment and grouping in the plugin class, plus small conversion helpers.
 * The alignment methods temporarily set a note's horizontal-alignment parameter, build a rectangle
 * from the note's Coord, the point GetCenter returns for its bounding box, and its base and up
 * directions, then either move the note or return one side of that rectangle. Because they set
 * parameters, regenerate the document and move elements, callers must already hold an open Revit
 * transaction. The grouping methods wrap TextNotes or ids in a new group type, and the remaining
 * helpers parse numeric strings and look up colors in acadColorDict.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.DB.ExtensibleStorage;
using Document = Autodesk.Revit.DB.Document;
using Transaction = Autodesk.Revit.DB.Transaction;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using System.Drawing;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

#endregion

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Snaps the last note of existingRow onto elongatedLine by moving it; textNoteToMove is
        /// not moved here. The note's rectangle gives three candidate lines: one edge, the centre
        /// line, and the opposite edge. Each line's midpoint, after extension, is projected onto
        /// elongatedLine. Whichever edge lies closer to its projection wins; a near tie picks the
        /// centre line. The note then moves so a chosen point lands on that projection.
        /// </summary>
        public static void AlignWithExistingRow(UIApplication app, TextNote textNoteToMove, ref Curve elongatedLine, bool adjustInnerAlignment, bool isHorizontalAlignment, ref List<TextNote> existingRow, double distance)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            // The bounding box below is read in the active graphical view, so the computed centre
            // depends on what that view displays.
            view = app.ActiveUIDocument.ActiveGraphicalView;

            // With an empty row there is nothing to align against and the method returns without
            // changes.
            if (existingRow.Count > 0)
            {
                // Only the most recently added note of the row is measured and moved.
                TextNote aboveTextNote = existingRow[existingRow.Count - 1];
                // get the origin of the above text note
                XYZ coordOfTextNote = (aboveTextNote as TextElement).Coord;
                var bbox = aboveTextNote.get_BoundingBox(view);
                XYZ center = GetCenter(app, bbox);
                var baseDir = (aboveTextNote as TextElement).BaseDirection;
                var upDir = (aboveTextNote as TextElement).UpDirection;

                // check if the note's horizontal alignment is [Center => 64]
                var aboveTextNoteHorizontalAlignment = GetParameterByName(aboveTextNote, BuiltInParameter.TEXT_ALIGN_HORZ).AsInteger();
                bool needRollBack = true;
                // Alignment 64, or WM_KEYDOWN, is used as-is; any other value is switched to 64
                // for the measurement and set to 128 afterwards.
                if (aboveTextNoteHorizontalAlignment == 64 || aboveTextNoteHorizontalAlignment == WM_KEYDOWN)
                {
                    needRollBack = false;
                }
                else
                {
                    // Changing the parameter moves the text's Coord, so the document is
                    // regenerated before Coord is read again; reading it before Regenerate would
                    // give the old position.
                    GetParameterByName(aboveTextNote, BuiltInParameter.TEXT_ALIGN_HORZ).Set(64);
                    // we should use regenerate to refresh text information in model
                    app.ActiveUIDocument.Document.Regenerate();
                    coordOfTextNote = (aboveTextNote as TextElement).Coord;
                }

                // Reflects Coord through the box centre to get the opposite corner, e.g. Coord
                // (0,0,0) and centre (2,1,0) give (4,2,0).
                var vecFromCoordToOrigin = app.Application.Create.NewXYZ(center.Subtract(coordOfTextNote));
                var vecFromCoordCenterToAboveCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Add(vecFromCoordToOrigin.Multiply(2)));
                // Probe points lie Width*10 either side of Coord along BaseDirection, and Width*10
                // either side of the opposite corner along UpDirection. They are long enough to
                // cross each other.
                var vecFromBaseCenterToAboveCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Add(baseDir.Multiply(aboveTextNote.Width * 10)));
                var vecFromBaseCenterToAboveEndPoint = app.Application.Create.NewXYZ(vecFromCoordCenterToAboveCenterPoint.Add(upDir.Multiply(aboveTextNote.Width * 10)));
                var vecFromBaseCenterToAboveReverseCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Subtract(baseDir.Multiply(aboveTextNote.Width * 10)));
                var vecFromBaseReverseCenterToAboveEndPoint = app.Application.Create.NewXYZ(vecFromCoordCenterToAboveCenterPoint.Subtract(upDir.Multiply(aboveTextNote.Width * 10)));

                // The first probe runs along the base direction through Coord, the second along
                // the up direction through the opposite corner.
                var aboveTextLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromBaseCenterToAboveReverseCenterPoint, vecFromBaseCenterToAboveCenterPoint);
                var aboveTextReverseLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromBaseReverseCenterToAboveEndPoint, vecFromBaseCenterToAboveEndPoint);

                // When no crossing point comes back, no rectangle can be built and nothing is
                // moved.
                var results = GetInnerIntersectionResults(aboveTextLine, aboveTextReverseLine);
                bool needJudgeUpDir = true;
                if (results.Count > 0)
                {
                    // Corners: Coord, the first crossing point, that point reflected through the
                    // centre, and the reflected Coord.
                    var aboveReverseCenterPoint = coordOfTextNote;
                    var firstInnerPoint = results[0];
                    var vecFromCoordTofirstInner = app.Application.Create.NewXYZ(center.Subtract(firstInnerPoint));
                    var vecFromfirstInnerTofirstInnerCenterPoint = app.Application.Create.NewXYZ(firstInnerPoint.Add(vecFromCoordTofirstInner.Multiply(2)));
                    var aboveCenterPoint = vecFromCoordCenterToAboveCenterPoint;

                    // Sides are named left, bottom, right and up; the two branches below pick
                    // different pairs of them.
                    var leftline = ExtensionMethods.NewLineBound(app.Application.Create, vecFromfirstInnerTofirstInnerCenterPoint, aboveReverseCenterPoint);
                    var bottomLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveReverseCenterPoint, firstInnerPoint);
                    var rightline = ExtensionMethods.NewLineBound(app.Application.Create, firstInnerPoint, aboveCenterPoint);
                    var upLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveCenterPoint, vecFromfirstInnerTofirstInnerCenterPoint);

                    // For horizontal alignment, mid1 and mid2 are midpoints of the left and right
                    // sides, and the candidate edges are the bottom side and its opposite.
                    if (isHorizontalAlignment)
                    {
                        XYZ mid1 = leftline.Evaluate(0.5, true);
                        XYZ mid2 = rightline.Evaluate(0.5, true);
                        // The three candidates: the bottom side, the line joining the side
                        // midpoints, and the side opposite the bottom.
                        var aboveHorizontalCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveReverseCenterPoint, firstInnerPoint);
                        var aboveVerticalCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, mid1, mid2);
                        var aboveHorizontalReverseCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromfirstInnerTofirstInnerCenterPoint, aboveCenterPoint);

                        // Each candidate is extended by 1000 before its midpoint is taken for
                        // projection onto elongatedLine.
                        Line aboveHorizontalCenterLine_Elongated = GetElongatedLine(app, 1000, aboveHorizontalCenterLine) as Line;
                        Line aboveVerticalCenterLine_Elongated = GetElongatedLine(app, 1000, aboveVerticalCenterLine) as Line;
                        Line aboveHorizontalReverseCenterLine_Elongated = GetElongatedLine(app, 1000, aboveHorizontalReverseCenterLine) as Line;

                        // get project points respectively
                        XYZ aboveHorizontalCenterLineProjectedPoint = GetProjectedPoint(app, aboveHorizontalCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);
                        // The three projections come from GetProjectedPoint; any null result below
                        // skips the move altogether.
                        XYZ aboveVerticalCenterLineProjectedPoint = GetProjectedPoint(app, aboveVerticalCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);
                        XYZ aboveHorizontalCenterReverseLineProjectedPoint = GetProjectedPoint(app, aboveHorizontalReverseCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);

                        // align with center
                        if (aboveHorizontalCenterLineProjectedPoint != null && aboveVerticalCenterLineProjectedPoint != null && aboveHorizontalCenterReverseLineProjectedPoint != null)
                        {
                            // distances to different lines
                            var distanceToCenter = aboveHorizontalCenterLineProjectedPoint.DistanceTo(aboveHorizontalCenterLine.Evaluate(0.5, true));
                            // Each distance measures how far the projection of an edge's midpoint
                            // lies from that edge's own midpoint.
                            var distanceToReverseCenter = aboveHorizontalCenterReverseLineProjectedPoint.DistanceTo(aboveHorizontalReverseCenterLine.Evaluate(0.5, true));
                            // Within 0.0001 the two edges count as equally distant, and the note
                            // is aligned by its centre line instead of by either edge.
                            if (isAlmostEqual(distanceToCenter, distanceToReverseCenter, 0.0001))
                            {
                                // The candidates are the two side midpoints; GetNearestPoint picks
                                // one relative to the centre-line projection.
                                List<XYZ> list = new List<XYZ>();
                                list.Add(mid1);
                                list.Add(mid2);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveVerticalCenterLineProjectedPoint);
                                // Translation = projection minus chosen point, so the chosen point
                                // ends exactly on the projection.
                                var vecToMoveText1 = app.Application.Create.NewXYZ(aboveVerticalCenterLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText1);
                            }
                            else if (distanceToCenter < distanceToReverseCenter)
                            {
                                // The bottom edge is nearer, so one of its endpoints, Coord or the
                                // crossing point, is moved onto its projection.
                                List<XYZ> list = new List<XYZ>();
                                list.Add(aboveReverseCenterPoint);
                                list.Add(firstInnerPoint);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveHorizontalCenterLineProjectedPoint);
                                var vecToMoveText = app.Application.Create.NewXYZ(aboveHorizontalCenterLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText);
                            }
                            else
                            {
                                // The opposite edge is nearer, so one of its endpoints is moved
                                // onto that edge's projection.
                                List<XYZ> list = new List<XYZ>();
                                list.Add(vecFromfirstInnerTofirstInnerCenterPoint);
                                list.Add(aboveCenterPoint);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveHorizontalCenterReverseLineProjectedPoint);
                                var vecToMoveText2 = app.Application.Create.NewXYZ(aboveHorizontalCenterReverseLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText2);
                            }
                        }
                    }
                    else
                    {
                        // For vertical alignment, mid1 and mid2 are midpoints of the up and bottom
                        // sides, and the candidate edges are the left and right sides.
                        XYZ mid1 = upLine.Evaluate(0.5, true);
                        XYZ mid2 = bottomLine.Evaluate(0.5, true);
                        var aboveHorizontalCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromfirstInnerTofirstInnerCenterPoint, aboveReverseCenterPoint);
                        var aboveVerticalCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, mid1, mid2);
                        var aboveHorizontalReverseCenterLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveCenterPoint, firstInnerPoint);

                        Line aboveHorizontalCenterLine_Elongated = GetElongatedLine(app, 1000, aboveHorizontalCenterLine) as Line;
                        Line aboveVerticalCenterLine_Elongated = GetElongatedLine(app, 1000, aboveVerticalCenterLine) as Line;
                        Line aboveHorizontalReverseCenterLine_Elongated = GetElongatedLine(app, 1000, aboveHorizontalReverseCenterLine) as Line;

                        // get project points respectively
                        XYZ aboveHorizontalCenterLineProjectedPoint = GetProjectedPoint(app, aboveHorizontalCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);
                        XYZ aboveVerticalCenterLineProjectedPoint = GetProjectedPoint(app, aboveVerticalCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);
                        XYZ aboveHorizontalCenterReverseLineProjectedPoint = GetProjectedPoint(app, aboveHorizontalReverseCenterLine_Elongated.Evaluate(0.5, true), elongatedLine);

                        // align with center
                        if (aboveHorizontalCenterLineProjectedPoint != null && aboveVerticalCenterLineProjectedPoint != null && aboveHorizontalCenterReverseLineProjectedPoint != null)
                        {
                            // distances to different lines
                            var distanceToCenter = aboveHorizontalCenterLineProjectedPoint.DistanceTo(aboveHorizontalCenterLine.Evaluate(0.5, true));
                            var distanceToReverseCenter = aboveHorizontalCenterReverseLineProjectedPoint.DistanceTo(aboveHorizontalReverseCenterLine.Evaluate(0.5, true));
                            // Same three-way choice as the horizontal branch, with the left side
                            // playing the bottom edge's role and the right side the opposite
                            // edge's.
                            if (isAlmostEqual(distanceToCenter, distanceToReverseCenter, 0.0001))
                            {
                                List<XYZ> list = new List<XYZ>();
                                list.Add(mid1);
                                list.Add(mid2);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveVerticalCenterLineProjectedPoint);
                                var vecToMoveText1 = app.Application.Create.NewXYZ(aboveVerticalCenterLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText1);
                            }
                            else if (distanceToCenter < distanceToReverseCenter)
                            {
                                List<XYZ> list = new List<XYZ>();
                                list.Add(vecFromfirstInnerTofirstInnerCenterPoint);
                                list.Add(aboveReverseCenterPoint);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveHorizontalCenterLineProjectedPoint);
                                var vecToMoveText = app.Application.Create.NewXYZ(aboveHorizontalCenterLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText);
                            }
                            else
                            {
                                List<XYZ> list = new List<XYZ>();
                                list.Add(aboveCenterPoint);
                                list.Add(firstInnerPoint);
                                XYZ projNearestPoint = GetNearestPoint(app, ref list, aboveHorizontalCenterReverseLineProjectedPoint);
                                var vecToMoveText2 = app.Application.Create.NewXYZ(aboveHorizontalCenterReverseLineProjectedPoint.Subtract(projNearestPoint));
                                ElementTransformUtils.MoveElement(doc, aboveTextNote.Id, vecToMoveText2);
                            }
                        }
                    }
                    // Only a note whose alignment was switched to 64 above gets the parameter set,
                    // and the value written is 128.
                    if (needRollBack)
                    {
                        GetParameterByName(aboveTextNote, BuiltInParameter.TEXT_ALIGN_HORZ).Set(128);
                    }
                }
            }
        }

        /// <summary>
        /// Lengthens a curve at both ends by extensionLength along its start-to-end direction. For
        /// example, a line from (0,0,0) to (2,0,0) with 1000 becomes (-1000,0,0) to (1002,0,0).
        /// </summary>
        public static Curve GetElongatedLineOrCurve(UIApplication app, double extensionLength, Curve curve)
        {
            // Arcs come back unchanged, so the result is not always longer than the input.
            if (curve is Arc)
            {
                return curve as Curve;
            }

            // The unit direction from endpoint 0 to endpoint 1 is scaled by extensionLength. It is
            // subtracted from the start and added to the end.
            var vec = app.Application.Create.NewXYZ(curve.get_EndPoint(1).Subtract(curve.get_EndPoint(0)).Normalize().Multiply(extensionLength));
            var p1 = app.Application.Create.NewXYZ(curve.get_EndPoint(0).Subtract(vec));
            var p2 = app.Application.Create.NewXYZ(curve.get_EndPoint(1).Add(vec));
            var elongatedLine = CreateLine(app, p1, p2);
            return elongatedLine;
        }


        /// <summary>
        /// Returns the requested side of the note's rectangle extended by 1000 at each end, or null
        /// when GetAlignCurve finds no side.
        /// </summary>
        public static Line GetLongAlignCurve(UIApplication app, TextNote textNote, AlignMent alignment)
        {
            Line alignCurve = GetAlignCurve(app, textNote, alignment);
            if (alignCurve != null)
            {
                return GetElongatedLineOrCurve(app, 1000, alignCurve) as Line;
            }
            return null;
        }


        // get curve by alignment
        public static Line GetAlignCurve(UIApplication app, TextNote textNote, AlignMent alignment)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            view = app.ActiveUIDocument.ActiveGraphicalView;

            // get the origin of the above text note
            XYZ coordOfTextNote = (textNote as TextElement).Coord;
            // Builds the same rectangle as AlignWithExistingRow, but returns one side of it
            // instead of moving the note. Like that method, it needs an open transaction, since it
            // may set the alignment parameter and regenerate.
            var bbox = textNote.get_BoundingBox(view);
            XYZ center = GetCenter(app, bbox);
            var baseDir = (textNote as TextElement).BaseDirection;
            var upDir = (textNote as TextElement).UpDirection;

            // check if the note's horizontal alignment is [Center => 64]
            var aboveTextNoteHorizontalAlignment = GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_HORZ).AsInteger();
            bool needRollBack = true;
            if (aboveTextNoteHorizontalAlignment == 64 || aboveTextNoteHorizontalAlignment == WM_KEYDOWN)
            {
                needRollBack = false;
            }
            else
            {
                // Alignment is forced to 64 and the model regenerated so that Coord is re-read at
                // its centred position before the rectangle is built.
                GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_HORZ).Set(64);
                // we should use regenerate to refresh text information in model
                app.ActiveUIDocument.Document.Regenerate();
                coordOfTextNote = (textNote as TextElement).Coord;
            }

            // Corner construction matches AlignWithExistingRow: the reflection of Coord through
            // the centre, plus probe points Width*10 along the base and up directions.
            var vecFromCoordToOrigin = app.Application.Create.NewXYZ(center.Subtract(coordOfTextNote));
            var vecFromCoordCenterToAboveCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Add(vecFromCoordToOrigin.Multiply(2)));
            var vecFromBaseCenterToAboveCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Add(baseDir.Multiply(textNote.Width * 10)));
            var vecFromBaseCenterToAboveEndPoint = app.Application.Create.NewXYZ(vecFromCoordCenterToAboveCenterPoint.Add(upDir.Multiply(textNote.Width * 10)));
            var vecFromBaseCenterToAboveReverseCenterPoint = app.Application.Create.NewXYZ(coordOfTextNote.Subtract(baseDir.Multiply(textNote.Width * 10)));
            var vecFromBaseReverseCenterToAboveEndPoint = app.Application.Create.NewXYZ(vecFromCoordCenterToAboveCenterPoint.Subtract(upDir.Multiply(textNote.Width * 10)));

            // base
            var aboveTextLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromBaseCenterToAboveReverseCenterPoint, vecFromBaseCenterToAboveCenterPoint);
            // up
            var aboveTextReverseLine = ExtensionMethods.NewLineBound(app.Application.Create, vecFromBaseReverseCenterToAboveEndPoint, vecFromBaseCenterToAboveEndPoint);

            // All four sides stay null when no crossing point is found, so every alignment value
            // then yields null.
            var results = GetInnerIntersectionResults(aboveTextLine, aboveTextReverseLine);
            Line leftline = null;
            Line bottomLine = null;
            Line rightline = null;
            Line upLine = null;
            // Corners are Coord, the first crossing point, its reflection through the centre, and
            // the reflected Coord.
            if (results.Count > 0)
            {
                var aboveReverseCenterPoint = coordOfTextNote;
                var secondInnerPoint = results[0];
                var vecFromCoordTosecondInner = app.Application.Create.NewXYZ(center.Subtract(secondInnerPoint));
                var vecFromsecondInnerTosecondInnerCenterPoint = app.Application.Create.NewXYZ(secondInnerPoint.Add(vecFromCoordTosecondInner.Multiply(2)));
                var aboveCenterPoint = vecFromCoordCenterToAboveCenterPoint;

                leftline = ExtensionMethods.NewLineBound(app.Application.Create, vecFromsecondInnerTosecondInnerCenterPoint, aboveReverseCenterPoint);
                bottomLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveReverseCenterPoint, secondInnerPoint);
                rightline = ExtensionMethods.NewLineBound(app.Application.Create, secondInnerPoint, aboveCenterPoint);
                upLine = ExtensionMethods.NewLineBound(app.Application.Create, aboveCenterPoint, vecFromsecondInnerTosecondInnerCenterPoint);
            }
            // The parameter is reset before returning, whether or not a rectangle was built.
            if (needRollBack)
            {
                GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_HORZ).Set(128);
            }

            // Top returns the side through Coord and the crossing point, and Bottom returns the
            // side between the two reflected points. Any other value gives null.
            switch (alignment)
            {
                case AlignMent.Left:
                    return leftline;
                case AlignMent.Right:
                    return rightline;
                case AlignMent.Top:
                    return bottomLine;
                case AlignMent.Bottom:
                    return upLine;
                default:
                    return null;
            }
        }

        // get the elements per view
        public static List<Element> GetElementsPerView(View view, BuiltInCategory bic)
        {
            List<Element> list = new List<Element>();
            // Passing the view id limits the collector to elements visible in that view; the
            // category filter narrows it to bic.
            var collector = new FilteredElementCollector(view.Document, view.Id);
            collector.OfCategory(bic);
            list.AddRange(collector.ToElements());
            return list;
        }

        // get the mtext groups per view
        public static List<Group> GetMTextGroupsPerView(View view)
        {
            // Only detail groups in the view whose GetGInfoRole value equals stamp are kept.
            // Elements that are not Group instances are skipped.
            List<Group> list = new List<Group>();
            var groups = GetElementsPerView(view, BuiltInCategory.OST_IOSDetailGroups);
            foreach (var ele in groups)
            {
                var group = ele as Group;
                if (group != null)
                {
                    if (GetGInfoRole(group) == RevitTCPServerPlugin.stamp)
                    {
                        list.Add(group);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Groups the notes into a new group and tries to give its type the shared name. An empty
        /// list returns null without creating anything.
        /// </summary>
        public static Group GroupElements(Document doc, List<TextNote> elements)
        {
            if (elements.Count > 0)
            {
                ICollection<ElementId> ids = new List<ElementId>();
                foreach (var ele in elements)
                {
                    ids.Add(ele.Id);
                }
                // NewGroup creates a new group type along with the instance, and that type is what
                // gets renamed.
                var group = doc.Create.NewGroup(ids);
                // The first group type made here takes the shared type name; when that name is
                // already in use, the type keeps its generated name.
                try
                {
                    group.GroupType.Name = RTCPS.mTextGroupName;
                }
                catch (Autodesk.Revit.Exceptions.ArgumentException)
                {
                }
                return group;
            }
            return null;
        }

        /// <summary>
        /// Groups the ids under a new type named groupName; an empty set returns null.
        /// </summary>
        public static Group GroupElements(Document doc, List<ElementId> eleSet, String groupName)
        {
            if (eleSet.Count > 0)
            {
                var group = doc.Create.NewGroup(eleSet);
                // This rename is not wrapped in a try block, so a rejected name surfaces to the
                // caller after the group already exists.
                group.GroupType.Name = groupName;
                return group;
            }
            return null;
        }


        /// <summary>
        /// Parses an integer after stripping every "%" and trimming, so " 50% " gives 50. Failure
        /// returns defaultValue and logs the input. A null inputString throws at Replace.
        /// </summary>
        public static int GetIntRawValue(string inputString, int defaultValue)
        {
            int outputInt = 0;
            // TryParse here uses the current culture and integer style, so "5.0" fails and falls
            // back to defaultValue.
            if (!Int32.TryParse(inputString.Replace("%", "").Trim(), out outputInt))
            {
                outputInt = defaultValue;
                Log(new Exception("Cannot convert input to integer: " + inputString));
            }
            return outputInt;
        }


        /// <summary>
        /// Same scheme for doubles: "12.5%" gives 12.5 when the current culture uses "." as its
        /// decimal separator. Unparseable text returns defaultValue and is logged.
        /// </summary>
        public static double GetDoubleRawValue(string inputString, double defaultValue)
        {
            double outputDouble = 0;
            // Double.TryParse follows the current culture, so "2,5" and "2.5" parse differently on
            // different machines.
            if (!Double.TryParse(inputString.Replace("%", "").Trim(), out outputDouble))
            {
                outputDouble = defaultValue;
                Log(new Exception("Cannot convert input to double: " + inputString));
            }
            return outputDouble;
        }


        /// <summary>
        /// Maps a color index through acadColorDict. When the dictionary is null or lacks the
        /// index, all three channels stay 0 and the result is opaque black.
        /// </summary>
        public static System.Drawing.Color GetSystemColorFromAutoCADColor(int colorIndex)
        {
            int colorRed = 0;
            int colorGreen = 0;
            int colorBlue = 0;
            if (RevitTCPServerPlugin.acadColorDict != null && RevitTCPServerPlugin.acadColorDict.ContainsKey(colorIndex))
            {
                colorRed = RevitTCPServerPlugin.acadColorDict[colorIndex].R;
                colorGreen = RevitTCPServerPlugin.acadColorDict[colorIndex].G;
                colorBlue = RevitTCPServerPlugin.acadColorDict[colorIndex].B;
            }
            // The three-argument FromArgb sets alpha to 255, so the returned color is always fully
            // opaque.
            System.Drawing.Color outputColor = System.Drawing.Color.FromArgb(colorRed, colorGreen, colorBlue);
            return outputColor;
        }


    }




}
