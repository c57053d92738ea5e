/*
 * Collects helper routines that the server's command handlers share. They cover filtering views
 * and mapping view titles to view types, resolving elements, groups, arrays, levels and worksets,
 * wrapping the Revit geometry constructors, applying colour and pattern overrides in a view,
 * reading a journal file through a temporary copy, and measuring wall face areas. The group
 * helpers feed the array helpers: an array's members are flattened to non-group elements before an
 * element or group is matched against them. The wall-area methods change the model inside
 * transactions that are always rolled back, so they need a document with no transaction already
 * open.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

// These are our own implemented functions to avoid the freak dublications of basically each _Server* file
// including similar functions like CreateArc, GetElement, etc...
namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Decides whether the server works with a view: plan, ceiling, area plan, elevation,
        /// section, detail, sheet and drafting views pass, while schedules, reports, legends,
        /// walkthroughs, renderings and internal views fail. Any view type not named in the switch
        /// keeps the initial false, because there is no default branch.
        /// </summary>
        private static bool IsValidView(View view)
        {
            bool result = false;

            switch (view.ViewType)
            {
                case ViewType.FloorPlan:
                case ViewType.CeilingPlan:
                case ViewType.Elevation:
                case ViewType.DrawingSheet:
                case ViewType.DraftingView:

                case ViewType.AreaPlan:
                case ViewType.Section:
                case ViewType.Detail:
                    {
                        result = true;
                        break;
                    }

                case ViewType.Undefined:

                case ViewType.Schedule:
                case ViewType.Report:
                case ViewType.Legend:

                case ViewType.EngineeringPlan:
                case ViewType.CostReport:
                case ViewType.LoadsReport:
                case ViewType.PresureLossReport:
                case ViewType.ColumnSchedule:
                case ViewType.PanelSchedule:
                case ViewType.Walkthrough:
                case ViewType.Rendering:

                case ViewType.Internal:
                    {
                        result = false;
                        break;
                    }

                case ViewType.ThreeD:
                    {
                        // Only a 3D view whose name is exactly "{3D}" passes. The comparison is
                        // case-sensitive, so every other 3D view is rejected.
                        if (view.Name == "{3D}")
                        {
                            result = true;
                        }
                        else
                        {
                            result = false;
                        }
                        break;
                    }

                // ProjectBrowser leaves result at its initial false.
                case ViewType.ProjectBrowser:
                    {
                        break;
                    }
            }

            return result;
        }

        /// <summary>
        /// Maps a view title to a ViewType by exact, case-sensitive match, and each type accepts
        /// two spellings: "Section" and "Schnitt" both give ViewType.Section. Any other title,
        /// including a different case or extra spaces, takes the default branch and yields
        /// ViewType.Internal, which IsValidView rejects. A null title also takes the default
        /// branch, because a C# string switch does not throw on null.
        /// </summary>
        public static ViewType GetViewTypeByViewTitle(string viewTitle)
        {
            switch (viewTitle)
            {
                case "Elevation":
                case "Ansicht":
                {
                    return ViewType.Elevation;
                }
                case "Section":
                case "Schnitt":
                {
                    return ViewType.Section;
                }
                case "Floor Plan":
                case "Grundriss":
                {
                    return ViewType.FloorPlan;
                }
                case "3D View":
                case "3D-Ansicht":
                {
                    return ViewType.ThreeD;
                }
                case "Reflected Ceiling Plan":
                case "Deckenplan":
                {
                    return ViewType.CeilingPlan;
                }
                case "Sheet":
                case "Plan":
                {
                    return ViewType.DrawingSheet;
                }
                case "Schedule":
                case "Bauteilliste":
                {
                    return ViewType.Schedule;
                }
                case "Drafting View":
                case "Zeichenansicht":
                {
                    return ViewType.DraftingView;
                }
                default:
                {
                    return ViewType.Internal;
                }
            }
        }

        /// <summary>
        /// Searches doc.Settings.Categories linearly, comparing names exactly. The first match
        /// wins, and null comes back when nothing matches. Although the name says BuiltInCategory,
        /// the result is a Category object, and callers must check it for null.
        /// </summary>
        public static Category GetBuiltInCategoryByName(Document doc, string categoryName)
        {
            foreach (Category cat in doc.Settings.Categories)
            {
                if (cat.Name == categoryName)
                {
                    return cat;
                }
            }
            return null;
        }

        /// <summary>
        /// Passes the string to Document.GetElement, which looks it up as an element's unique id. A
        /// string that matches no element gives null.
        /// </summary>
        public static Element GetElement(Document doc, string guidValue)
        {
            Element returnValue = null;
            returnValue = doc.GetElement(guidValue);
            return returnValue;
        }

        /// <summary>
        /// Gives null when the id does not resolve to an element of this document.
        /// </summary>
        public static Element GetElement(Document doc, ElementId elemID)
        {
            Element returnValue = null;
            returnValue = doc.GetElement(elemID);
            return returnValue;
        }

        /// <summary>
        /// Resolves a reference to an element of this document. A reference into a linked model
        /// carries a valid LinkedElementId, and for those null is returned rather than the link
        /// instance. As a result, only host-document elements come back.
        /// </summary>
        public static Element GetReferencedElement(Document doc, Reference objectReference)
        {
            Element returnValue = null;
            if (objectReference.LinkedElementId != null && objectReference.LinkedElementId != ElementId.InvalidElementId)
            {
                return null;
            }
            returnValue = doc.GetElement(objectReference.ElementId);
            return returnValue;
        }

        /// <summary>
        /// Flattens a possibly nested group into its non-group elements and appends them to the
        /// caller's list. Groups are descended into but never added themselves, and a plain element
        /// is appended as is. The list is shared through the whole recursion, so a non-empty list
        /// passed in keeps its earlier contents. Example: group A holding wall W and a nested group
        /// B with door D appends W and D, but neither A nor B.
        /// </summary>
        public static void GetGroupMembers(Element elementOrGroup, ref List<Element> elementsWithoutGroups)
        {
            Group grp = elementOrGroup as Group;
            if (grp != null)
            {
                // Uses the Document overload to turn member ids into elements, then recurses on
                // each member, which handles nesting at any depth.
                List<Element> elems = GetGroupMembers(elementOrGroup.Document, grp);
                // dive deeper into recursion...
                foreach (Element el in elems)
                {
                    GetGroupMembers(el, ref elementsWithoutGroups);
                }
            }
            else
            {
                elementsWithoutGroups.Add(elementOrGroup);
            }
        }

        /// <summary>
        /// Collects the non-group elements behind an array's copied members, the copies rather than
        /// the originals. Any grouped member is expanded through GetGroupMembers.
        /// </summary>
        public static List<Element> GetCopiedArrayElements(Document doc, BaseArray baseArray)
        {
            List<Element> copied_arrayElements = new List<Element>();
            ICollection<ElementId> array_elem_ids = baseArray.GetCopiedMemberIds();
            foreach (ElementId elem_id in array_elem_ids)
            {
                GetGroupMembers(GetElement(doc, elem_id), ref copied_arrayElements);
            }
            return copied_arrayElements;
        }

        /// <summary>
        /// Does the same as GetCopiedArrayElements for the array's original members.
        /// GetArrayFromGroup checks this list first and the copied list second.
        /// </summary>
        public static List<Element> GetOriginalArrayElements(Document doc, BaseArray baseArray)
        {
            List<Element> original_arrayElements = new List<Element>();
            ICollection<ElementId> array_elem_ids = baseArray.GetOriginalMemberIds();
            foreach (ElementId elem_id in array_elem_ids)
            {
                GetGroupMembers(GetElement(doc, elem_id), ref original_arrayElements);
            }
            return original_arrayElements;
        }

        /// <summary>
        /// Expands one level only: it returns the elements for the group's direct member ids, and
        /// nested groups stay as Group elements. The recursive overload above does the deeper walk.
        /// </summary>
        public static List<Element> GetGroupMembers(Document doc, Group group)
        {
            List<Element> groupMembers = new List<Element>();
            ICollection<ElementId> memberIds = group.GetMemberIds();
            foreach (ElementId id in memberIds)
            {
                groupMembers.Add(GetElement(doc, id));
            }
            return groupMembers;
        }

        /// <summary>
        /// Finds the group that holds the element through GetGroup, then searches the caller's
        /// candidate arrays for that group. It returns null when the element is not in a group or
        /// when no array matches.
        /// </summary>
        public static BaseArray GetArrayFromElement(UIApplication app, Element element, ref List<BaseArray> allArrays)
        {
            Group group = GetGroup(element);
            if (group != null)
            {
                return GetArrayFromGroup(app, element.Document, group, ref allArrays);
            }
            return null;
        }

        /// <summary>
        /// Scans the candidate arrays in list order. It returns the first array whose flattened
        /// original members, or failing that its flattened copied members, include an element with
        /// the group's integer id, and null if none does. Every array is flattened again on every
        /// call, so the cost grows with the number of arrays and their members.
        /// </summary>
        public static BaseArray GetArrayFromGroup(UIApplication app, Document doc, Group group, ref List<BaseArray> allArrays)
        {
            foreach (BaseArray array in allArrays)
            {
                List<Element> original = GetOriginalArrayElements(doc, array);
                foreach (Element elem in original)
                {
                    // Ids are compared by IntegerValue, not by ElementId reference, so two
                    // separate ElementId objects for the same element still match.
                    if (elem.Id.IntegerValue == group.Id.IntegerValue)
                    {
                        return array;
                    }
                }

                List<Element> copied = GetCopiedArrayElements(doc, array);
                foreach (Element elem in copied)
                {
                    if (elem.Id.IntegerValue == group.Id.IntegerValue)
                    {
                        return array;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns true only when the element has a valid group id that resolves to a Group.
        /// </summary>
        public static bool isElementMemberOfGroup(Element element)
        {
            Group group = GetGroup(element);
            return (group != null);
        }

        /// <summary>
        /// Returns true when GetArrayFromGroup finds a candidate array that matches the group.
        /// </summary>
        public static bool isElementMemberOfArray(UIApplication app, Document doc, Group group, ref List<BaseArray> allArrays)
        {
            BaseArray array = GetArrayFromGroup(app, doc, group, ref allArrays);
            return (array != null);
        }

        /// <summary>
        /// Returns the active workset of a workshared document. A document without worksharing
        /// gives null, so callers must handle that case.
        /// </summary>
        public static Workset GetActiveWorkset(Document doc)
        {
            if (doc.IsWorkshared)
            {
                WorksetTable wTable = doc.GetWorksetTable();
                WorksetId activeId = wTable.GetActiveWorksetId();
                Workset activeWorkset = wTable.GetWorkset(activeId);
                return activeWorkset;
            }
            return null;
        }

        /// <summary>
        /// Projects both endpoints onto a horizontal plane at the given elevation, keeping X and Y
        /// and replacing Z, then builds a new bound line. Example: (0,0,5)-(10,0,8) at elevation 0
        /// gives (0,0,0)-(10,0,0). A vertical line collapses to a single point, which
        /// Line.CreateBound rejects, so such input throws.
        /// </summary>
        public static Line GetLine2D(UIApplication app, Line line, double elevation = 0)
        {
            XYZ startPoint2D = GetPoint2D(app, GetEndPoint(line, 0), elevation);
            XYZ endPoint2D = GetPoint2D(app, GetEndPoint(line, 1), elevation);
            return CreateLine(app, startPoint2D, endPoint2D);
        }

        public static XYZ GetPoint2D(UIApplication app, XYZ point3D, double elevation = 0)
        {
            // Example: (3,4,12) at elevation 2 becomes (3,4,2).
            return app.Application.Create.NewXYZ(point3D.X, point3D.Y, elevation);
        }

        /// <summary>
        /// Evaluates the wall's location curve at a normalized parameter, where 0 is the start, 1
        /// is the end and the default 0.5 is the midpoint, then drops the point to the elevation.
        /// The wall's Location must be a LocationCurve: otherwise lcWall is null and the next line
        /// throws.
        /// </summary>
        public static XYZ GetWallLocationPoint(UIApplication app, Wall wall, double elevation, double value = 0.5)
        {
            LocationCurve lcWall = wall.Location as LocationCurve;
            XYZ pPoint = lcWall.Curve.Evaluate(value, true);
            return GetPoint2D(app, pPoint, elevation);
        }

        public static Line CreateLine(UIApplication app, XYZ p1, XYZ p2)
        {
            return Autodesk.Revit.DB.Line.CreateBound(p1, p2);
        }

        /// <summary>
        /// This helper takes origin first, while Transform.CreateRotationAtPoint takes axis, angle
        /// and then origin. The angle is in radians.
        /// </summary>
        public static Transform GetRotation(XYZ origin, XYZ axis, double angle)
        {
            return Autodesk.Revit.DB.Transform.CreateRotationAtPoint(axis, angle, origin);
        }

        /// <summary>
        /// Returns a new, transformed curve and leaves inputCurve unchanged.
        /// </summary>
        public static Curve GetTransformed(Curve inputCurve, Transform transform)
        {
            return inputCurve.CreateTransformed(transform);
        }

        /// <summary>
        /// Index 0 is the start point and 1 is the end point, so the default returns the end.
        /// </summary>
        public static XYZ GetEndPoint(Curve inputCurve, int index = 1)
        {
            return inputCurve.GetEndPoint(index);
        }

        /// <summary>
        /// SetCategoryHidden expects a hidden flag, so the visibility flag is negated. Like any
        /// change to a view, this needs an open transaction.
        /// </summary>
        public static void SetVisibility(View view, Category category, bool isVisible)
        {
            view.SetCategoryHidden(category.Id, !isVisible);
        }

        public static SketchPlane CreateSketchPlane(Document doc, Plane plane)
        {
            return SketchPlane.Create(doc, plane);
        }

        /// <summary>
        /// Copies the TextNoteType elements returned by GetElements&lt;TextNoteType&gt; into a new
        /// list.
        /// </summary>
        public static List<TextNoteType> GetTextNoteTypes(UIApplication app, Document doc)
        {
            List<TextNoteType> textNoteTypes = new List<TextNoteType>();
            textNoteTypes.AddRange(GetElements<TextNoteType>(app, doc));
            return textNoteTypes;
        }

        /// <summary>
        /// Colours the graphics of each listed element in the view. Each element's existing
        /// override is read first and only the colour fields are changed, so its other override
        /// settings stay as they were. ViewStandard.Cut targets cut patterns and cut lines, and
        /// every other ViewStandard value targets surface patterns and projection lines. The view
        /// is modified, so this needs an open transaction.
        /// </summary>
        public static void SetColorOverridingForElement(View view, List<ElementId> redIds, ViewStandard viewStandard, Autodesk.Revit.DB.Color color)
        {
            // A null colour is replaced by Color.InvalidColorValue, so the setters below never
            // receive null.
            if (color == null)
            {
                color = Autodesk.Revit.DB.Color.InvalidColorValue;
            }

            foreach (ElementId id in redIds)
            {
                OverrideGraphicSettings currentOverride = view.GetElementOverrides(id);
                if (viewStandard == ViewStandard.Cut)
                {
                    currentOverride.SetCutForegroundPatternColor(color);
                    currentOverride.SetCutBackgroundPatternColor(color);
                    currentOverride.SetCutLineColor(color);
                }
                else
                {
                    currentOverride.SetSurfaceForegroundPatternColor(color);
                    currentOverride.SetSurfaceBackgroundPatternColor(color);
                    currentOverride.SetProjectionLineColor(color);
                }
                // The changed settings reach the view only through SetElementOverrides, once per
                // element.
                view.SetElementOverrides(id, currentOverride);
            }
        }

        /// <summary>
        /// Works like the overload above, but also assigns fillPatternElementId to both the
        /// foreground and background patterns of the chosen side. It then makes both patterns
        /// visible, so the colour appears as that fill pattern.
        /// </summary>
        public static void SetColorOverridingForElement(View view, List<ElementId> redIds, ViewStandard viewStandard, Autodesk.Revit.DB.Color color, ElementId fillPatternElementId)
        {
            if (color == null)
            {
                color = Autodesk.Revit.DB.Color.InvalidColorValue;
            }

            foreach (ElementId id in redIds)
            {
                OverrideGraphicSettings currentOverride = view.GetElementOverrides(id);
                if (viewStandard == ViewStandard.Cut)
                {
                    currentOverride.SetCutLineColor(color);
                    currentOverride.SetCutForegroundPatternColor(color);
                    currentOverride.SetCutBackgroundPatternColor(color);
                    currentOverride.SetCutForegroundPatternId(fillPatternElementId);
                    currentOverride.SetCutBackgroundPatternId(fillPatternElementId);
                    currentOverride.SetCutForegroundPatternVisible(true);
                    currentOverride.SetCutBackgroundPatternVisible(true);
                }
                else
                {
                    currentOverride.SetProjectionLineColor(color);
                    currentOverride.SetSurfaceForegroundPatternColor(color);
                    currentOverride.SetSurfaceBackgroundPatternColor(color);
                    currentOverride.SetSurfaceForegroundPatternId(fillPatternElementId);
                    currentOverride.SetSurfaceBackgroundPatternId(fillPatternElementId);
                    currentOverride.SetSurfaceForegroundPatternVisible(true);
                    currentOverride.SetSurfaceBackgroundPatternVisible(true);
                }
                view.SetElementOverrides(id, currentOverride);
            }
        }

        /// <summary>
        /// Arc.Create treats p1 and p2 as the arc's endpoints and p3 as a point on the arc between
        /// them. Three collinear points cannot form an arc.
        /// </summary>
        public static Arc CreateArc(UIApplication app, XYZ p1, XYZ p2, XYZ p3)
        {
            return Arc.Create(p1, p2, p3);
        }

        /// <summary>
        /// The arc lies in the given plane, and its start and end angles are in radians.
        /// </summary>
        public static Arc CreateArc(UIApplication app, Plane plane, double radius, double startAngle, double endAngle)
        {
            return Arc.Create(plane, radius, startAngle, endAngle);
        }

        /// <summary>
        /// Builds the plane from the centre and two in-plane direction vectors through
        /// ExtensionMethods.NewPlane, then creates the arc as in the overload above.
        /// </summary>
        public static Arc CreateArc(UIApplication app, XYZ center, XYZ xVec, XYZ yVec, double radius, double startAngle, double endAngle)
        {
            Plane plane = ExtensionMethods.NewPlane(app.Application.Create, xVec, yVec, center);
            return Arc.Create(plane, radius, startAngle, endAngle);
        }

        /// <summary>
        /// Builds the plane from a normal and the centre, then creates the arc as in the overloads
        /// above.
        /// </summary>
        public static Arc CreateArc(UIApplication app, XYZ center, XYZ normal, double radius, double startAngle, double endAngle)
        {
            Plane plane = ExtensionMethods.NewPlane(app.Application.Create, normal, center);
            return Arc.Create(plane, radius, startAngle, endAngle);
        }

        /// <summary>
        /// Wraps Ellipse.CreateCurve. xAxis and yAxis set the directions of the two radii, and the
        /// two parameters bound the part of the ellipse that is created.
        /// </summary>
        public static Curve CreateEllipse(UIApplication app, XYZ center, double xRadius, double yRadius, XYZ xAxis, XYZ yAxis, double startParameter, double endParameter)
        {
            return Ellipse.CreateCurve(center, xRadius, yRadius, xAxis, yAxis, startParameter, endParameter);
        }

        /// <summary>
        /// Returns the group that holds the element. It returns null when GroupId is null or
        /// invalid, when the id does not resolve, or when the resolved element is not a Group.
        /// </summary>
        public static Group GetGroup(Element element)
        {
            if (element.GroupId != null && element.GroupId.IntegerValue != ElementId.InvalidElementId.IntegerValue)
            {
                Element group = element.Document.GetElement(element.GroupId);
                if (group != null)
                {
                    return group as Group;
                }
            }
            return null;
        }

        public static Transform GetTranslation(XYZ translationVector)
        {
            return Transform.CreateTranslation(translationVector);
        }

        /// <summary>
        /// Resolves the element's level in two steps: first through LevelId, then, if that gives no
        /// element, through the integer from GetLevelIDValue, where -1 means no level. An invalid
        /// LevelId makes GetElement return null, which triggers the second step. If the first step
        /// finds an element that is not a Level, the method returns null without trying the second
        /// step.
        /// </summary>
        public static Level GetLevel(Element element)
        {
            Element level = null;
            if (element.LevelId != null)
            {
                level = element.Document.GetElement(element.LevelId);
            }
            if (level == null)
            {
                int levelID = GetLevelIDValue(element);
                if (levelID != -1)
                {
                    ElementId elemID = new ElementId(levelID);
                    Element levelElement = GetElement(element.Document, elemID);
                    if (levelElement != null)
                    {
                        return levelElement as Level;
                    }
                }
                return null;
            }
            return level as Level;
        }

        /// <summary>
        /// Returns the journal text with every non-empty line concatenated and the line breaks
        /// dropped: lines "a", "", "b" give "ab". The file is read through a copy at a fixed temp
        /// path, which is deleted afterwards. ReadTemplatePathFromJournalFile uses the same path,
        /// so the two methods must not run at the same time. A read error is logged, and the text
        /// read so far is returned.
        /// </summary>
        public static string GetJournalFileContent(string filePath)
        {
            string fileContent = "";
            string copyFilePath = (System.IO.Path.GetTempPath() + "\\" + "JournalFileCopyForGInfoPlugin.txt");

            // if a copy already exist, delete it
            if (System.IO.File.Exists(copyFilePath))
            {
                try
                {
                    System.IO.File.Delete(copyFilePath);
                }
                catch (Exception ex)
                {
                    // A failed delete is only logged. The File.Copy that follows then throws,
                    // because the target still exists.
                    Log("Error", ex);
                }
            }

            // and create a copy from source journal file
            System.IO.File.Copy(filePath, copyFilePath);

            // An exception from File.Copy is not caught here, so a missing source file or a
            // blocked target leaves the method with that exception.
            if (System.IO.File.Exists(copyFilePath))
            {
                string line = "";

                try
                {
                    System.IO.StreamReader file = new System.IO.StreamReader(copyFilePath);
                    while ((line = file.ReadLine()) != null)
                    {
                        if (line.Length > 0)
                        {
                            fileContent += line;
                        }
                    }

                    file.Close();
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }

                try
                {
                    // The copy is removed after reading. A failure is only logged, and the next
                    // call tries the delete again.
                    System.IO.File.Delete(copyFilePath);
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }
            return fileContent;
        }

        /// <summary>
        /// Builds the path of "GInfoDummy.rvt" in the user's Personal folder. It only builds the
        /// path; no file is created or checked.
        /// </summary>
        public static string GetRevitTempFilePath()
        {
            return System.IO.Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                "GInfoDummy.rvt");
        }

        /// <summary>
        /// Scans the journal, through the same temp copy as GetJournalFileContent, for quoted paths
        /// ending in .rte or .RTE and returns one with its quotes. Each match overwrites the
        /// previous one, so the last matching line in the file wins. An empty string means no
        /// match, and read errors are logged.
        /// </summary>
        public static string ReadTemplatePathFromJournalFile(string filePath)
        {
            string filePathResult = "";
            string copyFilePath = (System.IO.Path.GetTempPath() + "\\" + "JournalFileCopyForGInfoPlugin.txt");

            // if a copy already exist, delete it
            if (System.IO.File.Exists(copyFilePath))
            {
                try
                {
                    System.IO.File.Delete(copyFilePath);
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }

            // and create a copy from source journal file
            System.IO.File.Copy(filePath, copyFilePath);

            if (System.IO.File.Exists(copyFilePath))
            {
                string line = "";

                try
                {
                    System.IO.StreamReader file = new System.IO.StreamReader(copyFilePath);
                    while ((line = file.ReadLine()) != null)
                    {
                        if (line.Length > 0)
                        {
                            // Result: Dim Result_ = CreateApplication("", "Local Dir", CreateNewView, "C:\Users\<user>\AppData\Local\Temp\rvtD5BA.tmp.rte", DefaultTemplate)
                            //         Result_ = CreateApplication("", "English-Imperial.rte", CreateNewView, "F:\Revit 2018 Template\Template 51-01a EN\English-Imperial.rte", DefaultTemplate)
                            int suffixIdx = line.LastIndexOf(".rte\"");
                            // Only an all-lowercase or an all-uppercase suffix followed directly
                            // by a closing quote is found, so a mixed-case ".Rte" is missed.
                            if (suffixIdx == -1)
                            {
                                suffixIdx = line.LastIndexOf(".RTE\"");
                            }
                            if (suffixIdx > -1)
                            {
                                // The start is the last quote before the suffix, so earlier
                                // quoted arguments on the line, as in the samples above, are
                                // skipped.
                                int tokenStart = line.LastIndexOf('"', suffixIdx);
                                if (tokenStart > -1)
                                {
                                    // Adding 5 covers the five characters of the suffix and the
                                    // closing quote, so both quotes stay in the result. For the
                                    // line X("", "D:\T\a.rte", Y) the result is "D:\T\a.rte" with
                                    // its quotes, not the bare path.
                                    filePathResult = line.Substring(tokenStart, suffixIdx - tokenStart + 5);
                                }
                            }
                        }
                    }

                    file.Close();
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }

                try
                {
                    System.IO.File.Delete(copyFilePath);
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }
            return filePathResult;
        }

        ///<summary>
        ///Returns the area of the external faces of all walls in the model
        ///</summary>
        public static Dictionary<int, UV> GetExteriorWallArea(UIApplication app, Document doc)
        {
            // Keys are wall ids as IntegerValue. V holds the exterior side face area, and U holds
            // the same face's area measured again after the wall's associated elements are
            // deleted.
            Dictionary<int, UV> returnDictionary = new Dictionary<int, UV>();

            bool useOpenings = true;
            bool useJoinedRemovedJoins = true;
            bool warnings = false;
            // Maps each wall id to the ids of the elements deleted before the second measurement.
            // The flags turn openings and joins on and warnings off.
            Dictionary<int, List<int>> elementsPerWall = GetElementsPerHostDict(app, doc, useOpenings, useJoinedRemovedJoins, warnings);

            List<Element> walls = GetElementsByCategory(app, doc, BuiltInCategory.OST_Walls);
            List<HostObject> hostedWalls = new List<HostObject>();
            // Elements in the walls category that are not HostObjects are logged and skipped.
            foreach (Element wallElement in walls)
            {
                HostObject wall = wallElement as HostObject;
                if (wall != null)
                {
                    hostedWalls.Add(wall);
                }
                else
                {
                    Log("GetExteriorWallArea", new Exception("wallElement " + wallElement.Id + " is not a valid wall"));
                }
            }

            List<int> wallIDs = new List<int>();
            // First pass: records each wall's exterior face area as V, with U set to 0. A wall
            // without an exterior side face, or whose reference does not give a Face, gets no
            // entry and is skipped by the second pass.
            foreach (HostObject wall in hostedWalls) //every wall in model
            {
                int ID = wall.Id.IntegerValue;
                wallIDs.Add(ID);
                if (!returnDictionary.ContainsKey(ID))
                { 
                    IList<Reference> faceList = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior);
                    if (faceList.Count > 0)
                    { 
                        // Only the first exterior side face is measured.
                        Reference r = faceList[0];
                        GeometryObject geob = wall.GetGeometryObjectFromReference(r);
                        Face face = geob as Face;

                        if (face != null)
                        {
                            double area = face.Area;
                            double depth = 0;
                            returnDictionary.Add(ID, app.Application.Create.NewUV(depth, area));
                        }
                        else
                        {
                            Log("GetExteriorWallArea", new Exception("wallElement " + wall.Id + " is a valid wall, but GetGeometryObjectFromReference gets no valid Face"));
                        }
                    }
                }
            } //wall in doc

            int i = 0;
            // Second pass: opens one transaction per wall, deletes that wall's elements,
            // regenerates, measures again and rolls back. Each measurement therefore sees the
            // model with only that wall's elements removed, and the document ends unchanged.
            foreach (HostObject wall in hostedWalls) //every wall in model
            {
                if (wall.IsValidObject)
                {
                    int wallID = wall.Id.IntegerValue;

                    if (returnDictionary.ContainsKey(wallID))
                    {
                        IList<Reference> faceList = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior);
                        if (faceList.Count > 0)
                        {
                            Reference r = faceList[0];
                            GeometryObject geob = wall.GetGeometryObjectFromReference(r);
                            Face face = geob as Face;
                            if (face != null)
                            {
                                //Transaction to remove "element members" and determine the interior wall area without interuption by openings and adjoining walls
                                using (Transaction t = new Transaction(doc, RTCPS.calculateWallAreas))
                                {
                                    // Start throws if another transaction is already open on the
                                    // document, so this method must be called outside any
                                    // transaction.
                                    t.Start();
                                    if (elementsPerWall.ContainsKey(wallID) && elementsPerWall[wallID].Count > 0)
                                    {
                                        foreach (int deleteID in elementsPerWall[wallID])
                                        {
                                            try
                                            {
                                                // An id that fails to delete is logged and skipped,
                                                // and the remaining deletions still run.
                                                doc.Delete(new ElementId(deleteID));
                                            }
                                            catch (Exception ex)
                                            {
                                                Log("GetExteriorWallArea: wallElement " + deleteID + " is not present", ex);
                                            }
                                        }
                                        // Regenerate updates the geometry, so the face read next
                                        // reflects the deletions.
                                        doc.Regenerate();
                                    }

                                    // Resolves the same reference r again after regeneration. V is
                                    // carried over from the first pass.
                                    Face interiorFace = wall.GetGeometryObjectFromReference(r) as Face;
                                    double interiorArea = interiorFace.Area;
                                    returnDictionary[wallID] = app.Application.Create.NewUV(interiorArea, returnDictionary[wallID].V);
                                    // Rolling back restores every deleted element before the next
                                    // wall is processed.
                                    t.RollBack();
                                }
                            }
                            else
                            {
                                Log("GetExteriorWallArea", new Exception("wallElement " + wallID + " is a valid wall, but GetGeometryObjectFromReference gets no valid Face"));
                            }

                        }
                    }
                }
                else
                {
                    // wallIDs and hostedWalls were filled in the same order, so i gives the id of
                    // this wall without reading it from an object that is no longer valid.
                    Log("GetExteriorWallArea", new Exception("wallElement " + wallIDs[i] + " is a valid wall, but GetGeometryObjectFromReference gets no valid Face"));
                }
                i++;
            } //every wall in model

            return returnDictionary;
        }

        /// <summary>
        /// Single-pass variant: for each wall it measures the exterior face area as V. Inside a
        /// rolled-back transaction it deletes the wall's hosted elements from GetHostedElements and
        /// measures the same face again as U. Unlike GetExteriorWallArea, a failing delete is not
        /// caught, and the exception leaves the method.
        /// </summary>
        public static Dictionary<int, UV> GetExteriorWallArea_bk(UIApplication app, Document doc)
        {
            //build return dictionary
            Dictionary<int, UV> returnDictionary = new Dictionary<int, UV>();

            List<Element> walls = GetElementsByCategory(app, doc, BuiltInCategory.OST_Walls);
            foreach (Element wallElement in walls) //every wall in model
            {
                HostObject wall = wallElement as HostObject;
                if (wall != null)
                {
                    int ID = wall.Id.IntegerValue;
                    if (!returnDictionary.ContainsKey(ID))
                    { 
                        IList<Reference> faceList = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior);
                        if (faceList.Count > 0)
                        { 
                            Reference r = faceList[0];
                            GeometryObject geob = wall.GetGeometryObjectFromReference(r);
                            Face face = geob as Face;

                            if (face != null)
                            {
                                double area = face.Area;
                                double interiorArea;
                                //Transaction to remove "element members" and determine the interior wall area without interuption by openings and adjoining walls
                                using (Transaction t = new Transaction(doc, RTCPS.calculateWallAreas))
                                {
                                    t.Start();
                                    List<Element> deleteList = GetHostedElements(doc, wall);
                                    foreach (Element e in deleteList)
                                    {
                                        // No try block here, so one failed delete ends the whole
                                        // run.
                                        doc.Delete(e.Id);
                                    }
                                    doc.Regenerate();
                                    Face interiorFace = wall.GetGeometryObjectFromReference(r) as Face;
                                    interiorArea = interiorFace.Area;
                                    t.RollBack();
                                }

                                ////Add to Dictionary
                                returnDictionary.Add(ID, app.Application.Create.NewUV(interiorArea, area));
                            }
                            else
                            {
                                Log("GetExteriorWallArea", new Exception("wallElement " + wallElement.Id + " is a valid wall, but GetGeometryObjectFromReference gets no valid Face"));
                            }
                        }
                    }
                }
                else
                {
                    Log("GetExteriorWallArea", new Exception("wallElement " + wallElement.Id + " is not a valid wall"));
                }
            } //wall in doc
            return returnDictionary;
        }

        /// <summary>
        /// Turns each edge loop of the face into a CurveArray, keeping the order of EdgeLoops. With
        /// sort set, AsCurveFollowingFace orients each curve to follow the face's loops; without
        /// it, AsCurve keeps each edge's own direction. A null face gives an empty result, and an
        /// exception is logged while the loops converted before it are still returned.
        /// </summary>
        public static CurveArrArray GetEdgesFromFace(UIApplication app, Face face, bool sort = true)
        {
            CurveArrArray curveArrArray = new CurveArrArray();

            try
            {
                if (face != null && face.EdgeLoops != null)
                {
                    EdgeArrayArray eArrArray = face.EdgeLoops;
                    foreach (EdgeArray eArr in eArrArray)
                    {
                        CurveArray curveArr = new CurveArray();
                        for (int j = 0; j < eArr.Size; j++)
                        {
                            if (sort)
                            {
                                curveArr.Append(eArr[j].AsCurveFollowingFace(face));
                            }
                            else
                            {
                                curveArr.Append(eArr[j].AsCurve());
                            }
                        }
                        // A loop is appended only after all its edges are converted, so an error
                        // partway through a loop drops that loop entirely.
                        curveArrArray.Append(curveArr);
                    }
                }
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }

            return curveArrArray;
        }
    }
}
