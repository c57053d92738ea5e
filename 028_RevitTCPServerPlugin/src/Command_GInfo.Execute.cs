/*
 * Serves one pending request from a TCP client inside Revit. Execute reads the shared
 * RevitTCPServerPlugin.command, prepares the parameter lists, picks a non-template 3D view and
 * then dispatches on the command text to a handler. Handlers leave their reply in
 * RevitTCPServerPlugin.result, and the shared isBusy and isCompleted flags mark the run. The
 * helpers build exchange objects by element kind, find the area that holds a point, map storage
 * types to exchange types and filter elements by runtime type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using RevitObjects;

namespace RevitTCPServerPlugin
{
    [Transaction(TransactionMode.Manual)]
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Set at the start of Execute; GetLevelElements reads it, so that helper works only once
        /// Execute has run on this instance.
        /// </summary>
        private UIApplication m_revit;
        /// <summary>
        /// Assigned only when an active document exists: the first 3D view that is not a template,
        /// or null if the document has none.
        /// </summary>
        private View3D m_v3d = null;
        /// <summary>
        /// Reads the plugin-wide flag on every access, so a change there is seen at once.
        /// </summary>
        private static bool isMetric { get { return RevitTCPServerPlugin.isMetric; } }

        private static bool isAbstract(Element element)
        {
            return RevitTCPServerPlugin.isAbstract(element);
        }

        private static bool isEquipmentCategory(Category category)
        {
            return RevitTCPServerPlugin.isEquipmentCategory(category);
        }

        /// <summary>
        /// Passes on only the application, so the IExternalCommand entry point and direct calls
        /// with a UIApplication share one dispatch.
        /// </summary>
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            return Execute(commandData.Application);
        }

        /// <summary>
        /// Runs the pending client command (RevitTCPServerPlugin.command) on Revit's API thread.
        /// Every handler leaves its reply in RevitTCPServerPlugin.result.
        /// </summary>
        public Result Execute(UIApplication revit)
        {
            RevitTCPServerPlugin.Log("Executing Command_GInfo");
            // Marks the server busy and not completed before any work; the finally block resets
            // both flags even when a handler throws.
            RevitTCPServerPlugin.isBusy = true;
            RevitTCPServerPlugin.isCompleted = false;
            m_revit = revit;
            // A null pending command makes the next lines throw NullReferenceException inside the
            // try, so the client receives an error message with code -1.
            RevitCommand command = RevitTCPServerPlugin.command;
            try
            {
                // The lists are initialised first, then filled: a null CADParamGroupList means no
                // groups were requested and every parameter is exported.
                InitParamLists();
                if (command.CADParamGroupList == null)
                {
                    SetFullParams();
                }
                else
                {
                    SetRequestedParams();
                }
                if (revit.ActiveUIDocument != null)
                {
                    m_v3d = new FilteredElementCollector(revit.ActiveUIDocument.Document).OfClass(typeof(View3D)).Cast<View3D>().FirstOrDefault(v => !v.IsTemplate);
                }
                // The match on the text is exact and case-sensitive. Several texts share one
                // handler and differ only in its flags, e.g. GET_TREE and
                // UDL_SYNC_FROM_REVIT_TO_DATABASE differ only in the second argument of
                // ExportHierarchy.
                switch (command.text)
                {
                    case "LIST_DOCUMENTS": ListDocuments(revit); break;
                    case "SYNC_FROM_REVIT_TO_DATABASE": SyncElementsFromRevitToClient(revit); break;
                    case "GET_TREE": ExportHierarchy(revit, false, false, true); break;
                    case "UDL_SYNC_FROM_REVIT_TO_DATABASE": ExportHierarchy(revit, true, false, true); break;
                    case "SAVE_FILE": SaveFile(revit); break;
                    case "SAVE_IMAGE_FILE": SaveImageFile(revit); break;
                    case "CLOSE_FILE_WITH_SAVING": CloseFile(revit, true); break;
                    case "CLOSE_FILE_WITHOUT_SAVING": CloseFile(revit, false); break;
                    case "OPEN_FILE_HIDDEN": OpenFileHidden(revit); break;
                    case "GET_ELEMENTS_BY_TYPE": GetElementsByType(revit); break;
                    case "GET_ELEMENTS_BY_RECTANGULAR_SELECTION": GetElementsByRectangularSelection(revit); break;
                    case "GET_WINDOWS_AND_DOORS_BY_ROOM": GetWindowsAndDoorsByRoom(revit); break;
                    case "GET_INVENTORY_BY_ROOM": GetInventoryByRoom(revit); break;
                    case "CHECK_ELEMENT_EXISTENCE": GetElementStatus(revit); break;
                    case "GET_SIMILAR_OBJECTS": GetSimilarObjects(revit); break;
                    case "GET_FURNITURE_EQUIPMENT_BY_USER_PARAM":
                        // An unparsable or missing treeLevel becomes -10: "3" gives 3, while null
                        // or "abc" gives -10.
                        GetElementsByTypeAndLevelAndUserParam(revit, ToInt(command.treeLevel, -10), command.userParam, -1, -1);
                        break;
                    case "SAVE_ELEMENT_PICS": SaveElementPics(revit); break;
                    case "EXPORT_DWF": Write_DWF_FromAllViewPlans(revit); break;
                    case "GET_REPORT": GetReport(revit); break;
                    case "WRITE_REPORT": WriteReport(revit); break;
                    case "GET_ROOF_TYPES": GetRoofTypes(revit); break;
                    case "GET_FLOOR_TYPES": GetFloorTypes(revit); break;
                    case "GET_CEILING_TYPES": GetCeilingTypes(revit); break;
                    case "GET_BUILDINGPAD_TYPES": GetBuildingPadTypes(revit); break;
                    case "GET_ROOM_ROOF_REPORT": GetRoomRoofReport(revit); break;
                    case "GET_LICENSE_MODE": GetLicenseMode(revit); break;
                    case "GET_CLASSNAME": GetNames(revit, false, e => e.GetType().Name); break;
                    case "GET_CLASSNAME_BY_ID": GetNames(revit, true, e => e.GetType().Name); break;
                    case "GET_TYPENAME": GetNames(revit, false, GetTypeName); break;
                    case "GET_CATEGORYNAME": GetNames(revit, false, e => GetCategoryFilterName(e.Category)); break;
                    case "CAD_OBJECT_LINK": GetCadObjectLinks(revit); break;
                    case "GET_PARAMETERNAMES_PER_OBJECT_LINK": GetParameterNamesPerObjectLink(revit); break;
                    case "GET_TYPENAMES_PER_OBJECT_LINK": GetTypeNamesPerObjectLink(revit); break;
                    case "GET_AVAILABLE_EXTERNAL_PARAMS_PER_CATEGORY": GetExternalParamsPerCategory(revit); break;
                    case "IS_PARAMETER_DEFINITION_ALREADY_PRESENT": IsParameterDefinitionAlreadyPresent(revit); break;
                    case "ADD_PARAMETER_DEFINITIONS": AddParameterDefinitions(revit); break;
                    case "GET_CATEGORIES_BY_CADOBJECT_OR_FILTER": GetCategoriesByCadObjectOrFilter(revit); break;
                    case "GET_CATEGORY_INFO": GetCategoryInfo(revit); break;
                    case "GET_WALL_TYPES": GetWallTypes(revit); break;
                    case "LIST_VIEWS": ListViews(revit, false); break;
                    case "LIST_PLANS": ListViews(revit, true); break;
                    case "GET_VIEW_HANDLES": GetViewHandles(revit); break;
                    case "GET_LEGEND_HANDLES": GetLegendHandles(revit); break;
                    case "GET_CURRENT_VIEW_TYPE": GetCurrentView(revit, false); break;
                    case "GET_CURRENT_SCALE": GetCurrentView(revit, true); break;
                    case "SET_CURRENT_SCALE": SetCurrentScale(revit); break;
                    case "CREATE_MUM_VIEW": CreateMuMViews(revit); break;
                    case "DELETE_MUM_VIEW": DeleteMuMViews(revit); break;
                    case "ACTIVATE_MUM_VIEW": ActivateMuMView(revit); break;
                    case "SELECT_ELEMENTS": SelectElements(revit, true); break;
                    case "UNSELECT_ELEMENTS": SelectElements(revit, false); break;
                    case "DELETE_ELEMENTS": DeleteElements(revit); break;
                    case "DRAW_LINE_IN_VIEW": DrawLineInView(revit); break;
                    case "GET_WALL_AREAS": GetWallAreas(revit); break;
                    case "GET_ALL_ELEMENTS": GetAllElements(revit); break;
                    case "SHOW_ELEMENTS_AND_BLINK": ShowElementsAndBlink(revit); break;
                    case "DRAW_COLOR_SCHEME": DrawColorScheme(revit); break;
                    case "UNDO_COLOR_SCHEME": UndoColorScheme(revit); break;
                    case "DRAW_INFO_BOXES": DrawInfoBoxes(revit); break;
                    case "UNDO_INFO_BOXES": UndoInfoBoxes(revit); break;
                    // The three legend texts fall through to one call, which receives the text so
                    // PickLegend can tell them apart.
                    case "PICK_LEGEND":
                    case "PICK_LEGEND_WIDTH":
                    case "PICK_LEGEND_HEIGHT":
                        PickLegend(revit, command.text);
                        break;
                    // The first four legend cases pass either the shared legend or the shared
                    // stampLegend object; false adjusts its origin and true clears it.
                    case "ADJUST_LEGEND_ORIGIN": SetLegendOrigin(revit, RevitTCPServerPlugin.legend, false); break;
                    case "CLEAR_LEGEND_ORIGIN": SetLegendOrigin(revit, RevitTCPServerPlugin.legend, true); break;
                    case "ADJUST_STAMP_LEGEND_ORIGIN": SetLegendOrigin(revit, RevitTCPServerPlugin.stampLegend, false); break;
                    case "CLEAR_STAMP_LEGEND_ORIGIN": SetLegendOrigin(revit, RevitTCPServerPlugin.stampLegend, true); break;
                    case "CREATE_STAMPS": CreateStamps(revit); break;
                    case "DELETE_STAMPS": DeleteStamps(revit); break;
                    case "ADJUST_STAMP_ORIGIN": SetStampOrigin(revit, false); break;
                    case "CLEAR_STAMP_ORIGIN": SetStampOrigin(revit, true); break;
                    case "EXPORT_DXF": ExportFloorPlans(revit, "DXF"); break;
                    case "EXPORT_JPG": ExportFloorPlans(revit, "JPG"); break;
                    case "EXPORT_PDF": ExportFloorPlans(revit, "PDF"); break;
                    case "CAN_EXPORT_PDF": CanExportPdf(revit); break;
                    case "SHOW_REVIT_WINDOW": ShowRevitWindow(revit); break;
                    case "TILE_REVIT_WINDOWS": PostRevitCommand(revit, PostableCommand.TileWindows, "Revit windows are tiled."); break;
                    case "KILLREVIT": PostRevitCommand(revit, PostableCommand.ExitRevit, "Revit is closing."); break;
                    case "ZOOM_REVIT_WINDOWS": ZoomRevitWindows(revit); break;
                    case "GET_FILE_STATUS": GetFileStatus(revit); break;
                    case "GET_FILE_OPENING_STATUS": GetFileOpeningStatus(revit); break;
                    case "GET_FILE_WORKSHARING_STATUS": GetFileWorksharingStatus(revit); break;
                    // An unknown text is reported to the client with code 8 and is not treated as
                    // a failure.
                    default:
                        RevitTCPServerPlugin.Log("ErrorCode 8");
                        RevitTCPServerPlugin.SendMessageToClient("Unknown command: " + command.text, 8);
                        break;
                }
                // Succeeded is returned after any handler that does not throw, including the
                // unknown-command case.
                return Result.Succeeded;
            }
            catch (Exception ex)
            {
                // Any exception from a handler is logged and sent to the client as "Error: " plus
                // its message with code -1, and Revit receives Failed.
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.Message, -1);
                return Result.Failed;
            }
            finally
            {
                // Runs after the return as well, so the flags are cleared on every path.
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.isCompleted = true;
            }
        }

        /// <summary>
        /// int.TryParse fails on null, non-numeric and out-of-range text, so "99999999999" also
        /// yields defaultValue.
        /// </summary>
        private static int ToInt(string text, int defaultValue)
        {
            int value;
            return int.TryParse(text, out value) ? value : defaultValue;
        }

        /// <summary>
        /// The documents open in Revit, the active one marked.
        /// </summary>
        private void ListDocuments(UIApplication app)
        {
            // Null when no document is active, in which case no entry is marked as active.
            Document active = app.ActiveUIDocument != null ? app.ActiveUIDocument.Document : null;
            List<RevitDocument> documents = new List<RevitDocument>();
            foreach (Document doc in app.Application.Documents)
            {
                // Compares references, so only the Document object of the active UI document is
                // flagged.
                documents.Add(new RevitDocument(doc.PathName, doc == active));
            }
            // Builds the reply header with the "REVIT_INFO" kind and the plugin's version data;
            // the list of documents is attached below.
            RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "List of opened documents", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
            RevitTCPServerPlugin.result.documentList = new RevitDocuments();
            RevitTCPServerPlugin.result.documentList.documents = documents.ToArray();
            // Completes the reply and clears the pending command; Execute's finally sets
            // isCompleted again.
            RevitTCPServerPlugin.result.IsCompleted = true;
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.command = null;
        }

        /// <summary>
        /// For each requested element, the other instances of its family.
        /// </summary>
        private void GetSimilarObjects(UIApplication app)
        {
            // Needs an active document: a null ActiveUIDocument throws, and Execute turns the
            // exception into an error reply.
            Document doc = app.ActiveUIDocument.Document;
            List<GInfoCADObject> similar = new List<GInfoCADObject>();
            // With no list, the reply still goes out with an empty array.
            if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
            {
                foreach (RevitElementToBeChangedOrShown e in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                {
                    Element element = RevitTCPServerPlugin.GetElement(doc, new ElementId(e.ID));
                    // Ids that are not family instances are skipped without a message, and so are
                    // ids for which GetElement yields null, because `is` is false for null.
                    if (element is FamilyInstance)
                    {
                        // Each requested element becomes a branch whose children are the branches
                        // of its similar elements, each looked up again by integer id.
                        GInfoCADObject branch = GetBranchByElementId(app, e.ID);
                        branch.children = GetSimilarElements(doc, element).Select(s => GetBranchByElementId(app, s.Id.IntegerValue)).ToArray();
                        similar.Add(branch);
                    }
                }
            }
            RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Similar objects", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
            RevitTCPServerPlugin.result.filePath = doc.PathName;
            RevitTCPServerPlugin.result.GInfoTypenList = similar.ToArray();
            RevitTCPServerPlugin.result.IsCompleted = true;
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.command = null;
        }

        /// <summary>
        /// The exchange object of one element, with the parameters of its kind.
        /// </summary>
        private GInfoCADObject GetBranchByElementId(UIApplication app, int id)
        {
            Document doc = app.ActiveUIDocument.Document;
            Element element = RevitTCPServerPlugin.GetElement(doc, new ElementId(id));
            // The project element returns the project info with one child per level, ordered by
            // rising elevation, e.g. -3.0, 0.0, 3.5.
            if (element is ProjectInfo)
            {
                // The project with its levels and all that stands on them.
                GInfoCADObject project = GetGInfoCADObjectFromRevitElement(doc, ref projectProps);
                project.children = new FilteredElementCollector(doc).OfClass(typeof(Level)).Cast<Level>()
                    .OrderBy(l => l.Elevation).Select(l => GetBranch(app, l)).ToArray();
                return project;
            }
            // The order of the tests matters where types derive from each other: in the Revit API
            // Mullion and Panel derive from FamilyInstance, so they must be tested before the
            // FamilyInstance branch or they would be exported as generic family instances.
            if (element is Level) return GetBranch(app, (Level)element);
            if (element is DesignOption) return GetBranch((DesignOption)element);
            if (element is Phase) return GetBranch((Phase)element);
            if (element is Room) return GetBranch((Room)element);
            if (element is Area) return GetBranch((Area)element);
            if (element is Wall) return GetBranch((Wall)element);
            if (element is FaceWall) return GetGInfoCADObjectFromRevitElement((FaceWall)element, ref faceWallProps);
            if (element is CurtainSystem) return GetGInfoCADObjectFromRevitElement((CurtainSystem)element, ref curtainSystemProps);
            if (element is RoofBase) return GetBranch((RoofBase)element);
            if (element is Floor) return GetBranch((Floor)element);
            if (element is Mullion) return GetGInfoCADObjectFromRevitElement((Mullion)element, ref mullionProps);
            if (element is Autodesk.Revit.DB.Panel) return GetGInfoCADObjectFromRevitElement((Autodesk.Revit.DB.Panel)element, ref facadeElementProps);
            if (element is FamilyInstance) return GetBranch(app, (FamilyInstance)element, false);
            // Stairs are recognised by category id, so only stairs that reach this line, i.e. ones
            // that are not family instances, get the stair branch.
            if (element != null && element.Category != null && element.Category.Id.IntegerValue == (int)BuiltInCategory.OST_Stairs) return GetBranch(element);
            // A missing element gives null to the caller.
            if (element == null) return null;
            // Any other element gets a plain object with two empty fields and the element's own
            // name.
            return new GInfoCADObject(id, element.UniqueId, GetCADObjectNameFromRevitElement(element), "", "", element.Name);
        }

        /// <summary>
        /// Keeps only elements of runtime type T from the category result, e.g. T = Wall with
        /// OST_Walls drops anything of that category that is not a Wall.
        /// </summary>
        public List<Element> GetElementsNotTypes<T>(Document document, BuiltInCategory builtInCategory) where T : Element
        {
            return GetElementsNotTypes(document, builtInCategory).Where(e => e is T).ToList();
        }

        /// <summary>
        /// Same filter as above, applied to the elements returned for the given level id value.
        /// </summary>
        public List<Element> GetElementsNotTypes<T>(Document document, BuiltInCategory builtInCategory, int levelIDValue) where T : Element
        {
            return GetElementsNotTypes(document, builtInCategory, levelIDValue).Where(e => e is T).ToList();
        }

        private List<Element> GetLevelElements()
        {
            // All levels of the active document, in collector order and not sorted.
            return new FilteredElementCollector(m_revit.ActiveUIDocument.Document).OfClass(typeof(Level)).ToElements().ToList();
        }

        /// <summary>
        /// The exchange data type of a parameter: DOUBLE, INTEGER or STRING.
        /// </summary>
        private string GetGInfoParamType(Definition definition, StorageType storageType)
        {
            // Only Double and Integer have their own types; String, ElementId and None all map to
            // STRING.
            switch (storageType)
            {
                case StorageType.Double: return ParameterNames.DATATYPE_DOUBLE;
                case StorageType.Integer: return ParameterNames.DATATYPE_INTEGER;
                default: return ParameterNames.DATATYPE_STRING;
            }
        }

        /// <summary>
        /// The id of the area whose boundary holds the point, or -1.
        /// </summary>
        private int GetAreaObjectID(UIApplication app, XYZ point)
        {
            // Tests the point against each boundary loop of each area in the XY plane, ignoring Z;
            // the first loop that contains it decides, so the result depends on collector order
            // when areas overlap.
            foreach (Area area in new FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(typeof(Area)).Cast<Area>())
            {
                foreach (IList<BoundarySegment> loop in area.GetBoundarySegments(new SpatialElementBoundaryOptions()))
                {
                    // Each segment contributes only its start point, so the loop is read as a
                    // polygon and curved segments become straight edges between their end points.
                    List<XYZ> corners = loop.Select(s => s.GetCurve().GetEndPoint(0)).ToList();
                    bool inside = false;
                    // Even-odd ray casting: j trails i and starts at the last corner, so the
                    // closing edge is tested too. For the square (0,0),(10,0),(10,10),(0,10) and
                    // the point (5,5), only the edges at x=10 and x=0 straddle y=5; 5<10 toggles
                    // and 5<0 does not, so inside is true.
                    for (int i = 0, j = corners.Count - 1; i < corners.Count; j = i++)
                    {
                        // The first test ensures the two Y values differ, so the division in the
                        // second test is never by zero.
                        if ((corners[i].Y > point.Y) != (corners[j].Y > point.Y)
                            && point.X < (corners[j].X - corners[i].X) * (point.Y - corners[i].Y) / (corners[j].Y - corners[i].Y) + corners[i].X)
                        {
                            inside = !inside;
                        }
                    }
                    if (inside)
                    {
                        return area.Id.IntegerValue;
                    }
                }
            }
            // No area contains the point, or the document has no areas.
            return -1;
        }

        /// <summary>
        /// The containers list is only read here; its elements are collected into an ElementSet and
        /// exported with the default parameters.
        /// </summary>
        private List<GInfoCADObject> GetGInfoCADObjectsFromRevitElements(UIApplication app, ref List<ElementCadObjectContainer> containers, bool appendProjectData, bool addDefaultDesignOption)
        {
            ElementSet elements = new ElementSet();
            foreach (ElementCadObjectContainer container in containers)
            {
                elements.Insert(container.element);
            }
            return GetGInfoCADObjectsFromRevitElementsWithDefaultParams(app, elements, appendProjectData, addDefaultDesignOption);
        }
    }
}
