/*
 * Finds Revit elements with FilteredElementCollector queries and parameter filters: areas by
 * level, family instances by host, room or level, windows and doors, floor plans and instances of
 * a category. It also runs client commands that save an open document, export an image of one, or
 * delete placed raster images. The command handlers read and write shared state on the partial
 * class (command, result, isBusy and the static isCompleted). SaveImageFile, DeleteInfosInRooms
 * and DisplayInfosInRooms end by setting isBusy to false. The level-based lookups read a level
 * parameter chosen per category and treat a level value of -10 as "no level filter". Parameter
 * values are turned into strings by storage type, and an out flag reports whether a value could be
 * read.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.UI;
using log4net;
using RevitObjects;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        #region AreaPlugin
        /// <summary>
        /// Collects elements of the class returned by GetEquivalentType(typeof(Area)) and keeps
        /// those whose ROOM_LEVEL_ID parameter holds level.Id. The matching runs inside the
        /// collector, so elements are not loaded one by one. The result is a new list, which is
        /// empty when nothing matches.
        /// </summary>
        public static List<Element> GetAreasByLevel(Document doc, Level level)
        {
            List<Element> listOfAreasFiltered = new List<Element>();
            FilteredElementCollector coll = new FilteredElementCollector(doc);
            coll.OfClass(GetEquivalentType(typeof(Area)));
            BuiltInParameter areasTypeAndColor = BuiltInParameter.ROOM_LEVEL_ID;
            // Casting the built-in parameter enum to int gives the ElementId that names the
            // parameter; the provider reads that parameter from each candidate element.
            ParameterValueProvider ruleParamProvider = new ParameterValueProvider(new ElementId((int)areasTypeAndColor));
            FilterNumericRuleEvaluator ruleEvaluator = new FilterNumericEquals();
            ElementId elementId = level.Id;
            // FilterNumericEquals inside an element id rule makes this an exact id comparison, so
            // only areas on exactly this level pass.
            FilterElementIdRule filterRule = new FilterElementIdRule(ruleParamProvider, ruleEvaluator, elementId);
            ElementParameterFilter filter = new ElementParameterFilter(filterRule);
            listOfAreasFiltered.AddRange(coll.WherePasses(filter).ToElements());
            return listOfAreasFiltered;
        }
        #endregion
        #region HostedElements
        /// <summary>
        /// Uses the same filter pattern as GetAreasByLevel, but on FamilyInstance elements and
        /// HOST_ID_PARAM. The result is the instances whose host parameter holds host.Id.
        /// </summary>
        public static List<Element> GetHostedElements(Document doc, Element host)
        {
            List<Element> e = new List<Element>();
            FilteredElementCollector coll = new FilteredElementCollector(doc);
            coll.OfClass(typeof(FamilyInstance));
            BuiltInParameter roofsTypeAndColor = BuiltInParameter.HOST_ID_PARAM;
            ParameterValueProvider ruleParamProvider = new ParameterValueProvider(new ElementId((int)roofsTypeAndColor));
            FilterNumericRuleEvaluator ruleEvaluator = new FilterNumericEquals();
            ElementId elementId = host.Id;
            FilterElementIdRule filterRule = new FilterElementIdRule(ruleParamProvider, ruleEvaluator, elementId);
            ElementParameterFilter filter = new ElementParameterFilter(filterRule);
            e.AddRange(coll.WherePasses(filter).ToElements());
            return e;
        }
        /// <summary>
        /// Scans every element returned by GetElementsNotTypes(doc), which only includes elements
        /// whose category has material quantities. It keeps family instances whose Host id equals
        /// roofId. The whole list is walked in memory, so the cost grows with the size of the
        /// model.
        /// </summary>
        public static List<Element> GetElementsByRoof(UIApplication app, Document doc, int roofId)
        {
            List<Element> foundElements = new List<Element>();
            List<Element> es = GetElementsNotTypes(doc);
            foreach (Element e in es)
            {
                // Roof elements themselves are never returned. Only family instances are checked,
                // because the Host property read below belongs to FamilyInstance.
                if (!(e is RoofBase) && e is FamilyInstance)
                {
                    FamilyInstance fam = e as FamilyInstance;
                    if (fam.Host != null && fam.Host.Id.IntegerValue == roofId)
                    {
                        foundElements.Add(e);
                    }
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Filters the whole document on HOST_ID_PARAM compared against wallId as an integer. Each
        /// candidate is then checked again as a FamilyInstance whose Host id equals wallId, so
        /// elements that pass the parameter rule but are not such instances are dropped.
        /// </summary>
        public static List<FamilyInstance> GetElementsByWall(UIApplication app, Document doc, int wallId)
        {
            List<FamilyInstance> foundElements = new List<FamilyInstance>();
            List<Element> allInterestingElements = new List<Element>();
            ElementId parameterId = new ElementId((BuiltInParameter.HOST_ID_PARAM));
            ParameterValueProvider provider = new ParameterValueProvider(parameterId);
            FilterIntegerRule ruleHost = new FilterIntegerRule(provider, new FilterNumericEquals(), wallId);
            ElementFilter filterHost = new ElementParameterFilter(ruleHost);
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            allInterestingElements.AddRange(collector.WherePasses(filterHost).ToElements());
            foreach (Element e in allInterestingElements)
            {
                FamilyInstance fam = e as FamilyInstance;
                // The as-cast yields null for non-family elements. The null checks come before
                // Host.Id is read, so an unhosted instance does not throw.
                if (fam != null && fam.Host != null && fam.Host.Id.IntegerValue == wallId)
                {
                    foundElements.Add(fam);
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Overload that runs no document query; it only filters the given allInstances by Host id.
        /// When many walls are looked up against one prepared list, for example one from
        /// GetWindowsAndDoors, the document is collected only once. The list is only read here.
        /// </summary>
        public static List<FamilyInstance> GetElementsByWall(UIApplication app, Document doc, int wallId, ref List<FamilyInstance> allInstances)
        {
            List<FamilyInstance> foundElements = new List<FamilyInstance>();
            foreach (FamilyInstance e in allInstances)
            {
                if (e.Host != null && e.Host.Id.IntegerValue == wallId)
                {
                    foundElements.Add(e);
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Same scan as GetElementsByRoof, but it matches the family instance's Room id against
        /// roomId. Instances with no room are skipped.
        /// </summary>
        private List<Element> GetElementsByRoom(UIApplication app, Document doc, int roomId)
        {
            List<Element> foundElements = new List<Element>();
            List<Element> es = GetElementsNotTypes(doc);
            foreach (Element e in es)
            {
                if (!(e is Room) && e is FamilyInstance)
                {
                    FamilyInstance fam = e as FamilyInstance;
                    if (fam.Room != null && fam.Room.Id.IntegerValue == roomId)
                    {
                        foundElements.Add(e);
                    }
                }
            }
            return foundElements;
        }
        #endregion
        #region Commands
        /// <summary>
        /// Finds the open document whose full path equals command.filePath, ignoring case, and
        /// exports an image of it to command.imageTargetFilePath. On success the RevitObjects
        /// result is filled in. command must be non-null when this runs, since both branches read
        /// it.
        /// </summary>
        private void SaveImageFile(UIApplication app)
        {
            Document currentDocument = null;
            foreach (Document d in app.Application.Documents)
            {
                // Documents that were never saved have an empty PathName and are skipped before
                // Path.GetFullPath, which throws on an empty string. Comparing full paths makes
                // relative and absolute spellings of the same file match. The break keeps the
                // first match.
                if (!String.IsNullOrEmpty(d.PathName) && String.Compare(Path.GetFullPath(d.PathName), Path.GetFullPath(command.filePath), true) == 0)
                {
                    currentDocument = d;
                    break;
                }
            }
            if (currentDocument != null)
            {
                // When no target path is set, nothing is exported and command is left as it is;
                // only isBusy is reset at the end.
                if (command.imageTargetFilePath != null)
                {
                    try
                    {
                        FileInfo fi = new FileInfo(command.imageTargetFilePath);
                        // An existing target file is deleted first so the export writes a fresh
                        // file.
                        if (fi.Exists)
                        {
                            fi.Delete();
                        }
                        // Export settings: fit horizontally to 512 pixels at 150 DPI, export the
                        // visible region of the current view, and use "ViewXY" as the view name.
                        ImageExportOptions imo = new ImageExportOptions();
                        imo.FilePath = command.imageTargetFilePath;
                        imo.ImageResolution = ImageResolution.DPI_150;
                        imo.ZoomType = ZoomFitType.FitToPage;
                        imo.FitDirection = FitDirectionType.Horizontal;
                        imo.PixelSize = 512;
                        imo.ExportRange = ExportRange.VisibleRegionOfCurrentView;
                        imo.ViewName = "ViewXY";
                        imo.ShadowViewsFileType = ImageFileType.JPEGLossless;
                        // Despite its name, this flag records whether an export went through. It
                        // stays true when the first export succeeds or when the retry succeeds. It
                        // becomes false when the retry throws, or when the first attempt failed
                        // and left no file to delete.
                        Boolean alreadyDeleted = true;
                        try
                        {
                            currentDocument.ExportImage(imo);
                        }
                        catch (Exception ex)
                        {
                            Log("Error", ex);
                            // Retry path: if the failed export left a file at the target, that
                            // file is deleted and the export runs once more.
                            if (File.Exists(command.imageTargetFilePath))
                            {
                                try
                                {
                                    File.Delete(command.imageTargetFilePath);
                                    currentDocument.ExportImage(imo);
                                }
                                catch (Exception taex)
                                {
                                    Log("Error", taex);
                                    alreadyDeleted = false;
                                }
                            }
                            else
                            {
                                alreadyDeleted = false;
                            }
                        }
                        // On success, the result carries the image path, it is marked completed
                        // together with the static isCompleted flag, and command is cleared so the
                        // next request can be accepted.
                        if (alreadyDeleted)
                        {
                            try{ 
                                result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Bild gespeichert.", revitVersion, revitFlavour, revitBuild, pluginVersion, command.imageTargetFilePath, 0);
                                result.IsCompleted = true;
                                RevitTCPServerPlugin.isCompleted = true;
                                isBusy = false;
                                command = null;
                            }
                            catch (Exception e)
                            {
                                Log("Error", e);
                                // Throughout this file, -1 is passed with error messages and 0
                                // with success messages.
                                Log("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                                command = null;
                            }
                        }
                        else
                        {
                            Log("File " + command.imageTargetFilePath + " could not be saved.", -1);
                            command = null;
                        }
                    }
                    catch (Exception e)
                    {
                        Log("Error", e);
                        Log("Revit connected, but an error occurred: " + e.StackTrace + ", " + e.InnerException, -1);
                        command = null;
                    }
                }
            }
            else
            {
                // Reached when no open document matched command.filePath.
                Log("File " + command.imageTargetFilePath + " could not be saved because " + command.filePath + " was not opened.", -1);
                command = null;
            }
            // Runs on every path out of the method, so the plugin never stays busy after this
            // command.
            isBusy = false;
        }
        /// <summary>
        /// Finds the open document whose PathName exactly equals pathName. This match is
        /// case-sensitive and the path is not normalized. The loop has no break, so if several
        /// documents match, the last one wins. The method saves that document and returns whether
        /// Save completed without throwing. The log lines read command.filePath, so command must be
        /// set.
        /// </summary>
        public static bool SaveFile(UIApplication app, string pathName)
        {
            Document currentDocument = null;
            foreach (Document d in app.Application.Documents)
            {
                if (d.PathName == pathName)
                {
                    currentDocument = d;
                }
            }
            if (currentDocument != null)
            {
                Boolean successfullySaved = false;
                // Any exception from Save is caught and logged, and the method returns false
                // instead of letting it reach the caller.
                try
                {
                    currentDocument.Save();
                    successfullySaved = true;
                }
                catch (Exception e)
                {
                    Log("Error", e);
                    successfullySaved = false;
                    Log("Error when saving file " + currentDocument.PathName, e);
                }
                if (successfullySaved)
                {
                    Log("File " + command.filePath + " has been saved.", 0);
                }
                else
                {
                    Log("File " + command.filePath + " could not be saved.", -1);
                }
                return successfullySaved;
            }
            else
            {
                Log("File " + command.filePath + " has not been saved because it was not opened.", -1);
                return false;
            }
        }
        #endregion
        #region DiagramOperations
        /// <summary>
        /// Inside one transaction named by RTCPS.rename, deletes the placed raster images whose
        /// type name starts with "Temp.jpg". It then commits and notifies the client. Any exception
        /// rolls the transaction back, so no partial deletion remains, and an error message with
        /// the stack trace is sent instead.
        /// </summary>
        private void DeleteInfosInRooms(UIApplication app, Document document)
        {
            Transaction transRemove = new Transaction(document, RTCPS.rename);
            try
            {
                transRemove.Start();
                // This overload drops element types, so only placed images are examined; each
                // image's type is then looked up through GetTypeId.
                List<Element> datapanels = GetElementsNotTypes(document, BuiltInCategory.OST_RasterImages);
                foreach (Element e in datapanels)
                {
                    ElementId symbolId = e.GetTypeId();
                    Element symbol = GetElement(document, symbolId);
                    // A case-sensitive prefix test on the type name decides which images are
                    // removed.
                    if (symbol.Name.StartsWith("Temp.jpg"))
                    {
                        // Deleting inside the loop is fine because datapanels is its own List
                        // built with AddRange, not the live collector.
                        document.Delete(e.Id);
                    }
                }
                transRemove.Commit();
                SendMessageToClient("Revit connected, diagrams have been deleted.", 0);
            }
            catch (Exception f)
            {
                transRemove.RollBack();
                SendMessageToClient("Revit connected, but an error occurred: " + f.StackTrace + ", " + f.InnerException, -1);
            }
            isBusy = false;
        }
        /// <summary>
        /// Only reports success to the client and clears the busy flag; it makes no change to the
        /// model.
        /// </summary>
        private void DisplayInfosInRooms(UIApplication app)
        {
            SendMessageToClient("Revit connected, diagrams have been displayed.", 0);
            isBusy = false;
        }
        /// <summary>
        /// Returns the first plan in availableViewPlans whose GenLevel has the same id as the
        /// room's level from GetLevel and whose ViewType is FloorPlan. It returns null when the
        /// room has no level or no plan matches. If several plans match, their order in the list
        /// decides which is returned.
        /// </summary>
        private ViewPlan GetViewPlanByRoom(ref List<ViewPlan> availableViewPlans, Room room)
        {
            Level levelRoom = GetLevel(room);
            if (levelRoom != null)
            {
                foreach (ViewPlan v in availableViewPlans)
                {
                    if (v.GenLevel != null && v.GenLevel.Id.IntegerValue == levelRoom.Id.IntegerValue && v.ViewType == ViewType.FloorPlan)
                    {
                        return v;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Looks up the raster images category and passes it with true to the three-argument
        /// SetVisibility overload. If the category lookup returns null, the view is left unchanged.
        /// </summary>
        private void SetVisibility(Document document, View view)
        {
            Category spatialElementTagsCategory = document.Settings.Categories.get_Item(BuiltInCategory.OST_RasterImages);
            if (spatialElementTagsCategory != null)
            {
                SetVisibility(view, spatialElementTagsCategory, true);
            }
        }
        #endregion
        #region InteractWithRevitElements
        /// <summary>
        /// Returns every non-template ViewPlan whose ViewType is FloorPlan; plans with any other
        /// ViewType are left out.
        /// </summary>
        public static List<ViewPlan> GetViewPlans(UIApplication app, Document document)
        {
            List<ViewPlan> foundViewPlans = new List<ViewPlan>();
            FilteredElementCollector c = new FilteredElementCollector(document);
            ICollection<Element> viewPlans = c.OfClass(typeof(ViewPlan)).ToElements();
            foreach (Element e in viewPlans)
            {
                if (e is ViewPlan)
                {
                    ViewPlan v = e as ViewPlan;
                    if (v != null)
                    {
                        if (!v.IsTemplate && v.ViewType == ViewType.FloorPlan)
                        {
                            // there is also "Lageplan". This important one to filter out is "FloorPlan"
                            foundViewPlans.Add(v);
                        }
                    }
                }
            }
            return foundViewPlans;
        }
        /// <summary>
        /// Returns all non-type elements that have a category whose HasMaterialQuantities is true.
        /// Elements without a category are skipped. The roof and room scans above use this list as
        /// their input.
        /// </summary>
        public static List<Element> GetElementsNotTypes(Document document)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector c = new FilteredElementCollector(document);
            ICollection<Element> es = c.WhereElementIsNotElementType().ToElements();
            foreach (Element e in es)
            {
                if (e.Category != null)
                {
                    if (e.Category.HasMaterialQuantities)
                    {
                        foundElements.Add(e);
                    }
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Collects non-type family instances, leaving out window and door instances, mullions,
        /// panels and nested instances. The remaining list is passed to
        /// SplitEquipmentListBySpecialParameter with paramName, and its out list is returned.
        /// </summary>
        public List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, string paramName)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector collectAllElementInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryWindows = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryDoors = new FilteredElementCollector(document);
            FilteredElementCollector collectElementIdsForWindowsAndDoors = new FilteredElementCollector(document);
            // Each query gets its own collector because filter calls narrow the collector they are
            // called on. This line gathers the ids of all non-type elements in the window or door
            // categories.
            ICollection<ElementId> toBeExcluded = collectElementIdsForWindowsAndDoors.WhereElementIsNotElementType().IntersectWith(collectFamilyInstanceCategoryWindows.OfCategory(BuiltInCategory.OST_Windows).UnionWith(collectFamilyInstanceCategoryDoors.OfCategory(BuiltInCategory.OST_Doors))).ToElementIds();
            ICollection<Element> es = null;
            // Excluding is called only when there are ids to exclude; otherwise the same query
            // runs without it.
            if (toBeExcluded.Count > 0)
            {
                es = collectAllElementInstances.WhereElementIsNotElementType().IntersectWith(collectFamilyInstances.OfClass(typeof(FamilyInstance))).Excluding(toBeExcluded).ToElements();
            }
            else
            {
                es = collectAllElementInstances.WhereElementIsNotElementType().IntersectWith(collectFamilyInstances.OfClass(typeof(FamilyInstance))).ToElements();
            }

            foreach (Element e in es)
            {
                if (!(e is Mullion) & !(e is Panel))
                {
                    if (e is FamilyInstance)
                    {
                        FamilyInstance fam = e as FamilyInstance;
                        // A null SuperComponent keeps only top-level instances; members of nested
                        // families are left out and only their parent remains.
                        if (fam.SuperComponent == null)
                        {
                            foundElements.Add(e);
                        }
                    }
                }
            }

            List<Element> paramFilteredFoundElements = new List<Element>();
            // The caller receives the out list produced by SplitEquipmentListBySpecialParameter
            // for paramName.
            List<Element> scheduledElements = SplitEquipmentListBySpecialParameter(paramName, foundElements, out paramFilteredFoundElements);
            return paramFilteredFoundElements;
        }
        /// <summary>
        /// Combines the results of GetElementsByTypeNotSymbols for doors and for windows, doors
        /// first, and keeps those that are FamilyInstance. The result fits the allInstances
        /// argument of the GetElementsByWall overload.
        /// </summary>
        public static List<FamilyInstance> GetWindowsAndDoors(Document document)
        {
            List<FamilyInstance> elementsAllWatched = new List<FamilyInstance>();
            List<Element> foundElements = new List<Element>();
            List<Element> elementsDoor = GetElementsByTypeNotSymbols(document, BuiltInCategory.OST_Doors);
            List<Element> elementsWindow = GetElementsByTypeNotSymbols(document, BuiltInCategory.OST_Windows);
            foundElements.AddRange(elementsDoor);
            foundElements.AddRange(elementsWindow);
            foreach (Element e in foundElements)
            {
                if (e is FamilyInstance)
                {
                    elementsAllWatched.Add(e as FamilyInstance);
                }
            }
            return elementsAllWatched;
        }
        /// <summary>
        /// Static variant that leaves out windows and doors by checking each instance's category id
        /// in the loop instead of in the collector. With levelIDValue -10 every remaining top-level
        /// instance is returned. Otherwise FAMILY_LEVEL_PARAM must hold that id: for 311, an
        /// instance whose level parameter holds id 311 is kept. Instances without the parameter are
        /// dropped.
        /// </summary>
        public static List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, int levelIDValue)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector collectAllElementInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryWindows = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryDoors = new FilteredElementCollector(document);
            FilteredElementCollector collectElementIdsForWindowsAndDoors = new FilteredElementCollector(document);
            ICollection<Element> es = collectAllElementInstances.WhereElementIsNotElementType().IntersectWith(collectFamilyInstances.OfClass(typeof(FamilyInstance))).ToElements();
            foreach (Element e in es)
            {
                if (!(e is Mullion) & !(e is Panel))
                {
                    if (e is FamilyInstance)
                    {
                        FamilyInstance fam = e as FamilyInstance;
                        if (fam.Category != null)
                        {
                            // Category ids are compared as integers against the enum values cast
                            // to int.
                            if (fam.Category.Id.IntegerValue != ((int)BuiltInCategory.OST_Windows) && fam.Category.Id.IntegerValue != ((int)BuiltInCategory.OST_Doors))
                            {
                                if (fam.SuperComponent == null)
                                {
                                    // -10 switches the level check off entirely.
                                    if (levelIDValue == -10)
                                    {
                                        foundElements.Add(e);
                                    }
                                    else
                                    {
                                        Parameter p = e.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM);
                                        if (p != null)
                                        {
                                            ElementId id = p.AsElementId();
                                            if (id != null)
                                            {
                                                if (id.IntegerValue == levelIDValue)
                                                {
                                                    foundElements.Add(e);
                                                }
                                            }
                                        }
                                    }

                                }
                            }
                        }


                    }
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Same exclusion of windows and doors as the paramName variant. It then keeps top-level
        /// instances whose FAMILY_LEVEL_PARAM equals level.Id. There is no -10 shortcut here, so
        /// level must be non-null.
        /// </summary>
        public List<Element> GetElementsNotTypesNotWindowsOrDoors(Document document, Level level)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector collectAllElementInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstances = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryWindows = new FilteredElementCollector(document);
            FilteredElementCollector collectFamilyInstanceCategoryDoors = new FilteredElementCollector(document);
            FilteredElementCollector collectElementIdsForWindowsAndDoors = new FilteredElementCollector(document);
            // Despite its name, toBeFound holds the window and door ids that the query below
            // excludes.
            ICollection<ElementId> toBeFound = collectElementIdsForWindowsAndDoors.WhereElementIsNotElementType().IntersectWith(collectFamilyInstanceCategoryWindows.OfCategory(BuiltInCategory.OST_Windows).UnionWith(collectFamilyInstanceCategoryDoors.OfCategory(BuiltInCategory.OST_Doors))).ToElementIds();

            ICollection<Element> es = null;
            if (toBeFound.Count > 0)
            {
                es= collectAllElementInstances.WhereElementIsNotElementType().IntersectWith(collectFamilyInstances.OfClass(typeof(FamilyInstance))).Excluding(toBeFound).ToElements();
            } else
            {
                es = collectAllElementInstances.WhereElementIsNotElementType().IntersectWith(collectFamilyInstances.OfClass(typeof(FamilyInstance))).ToElements();
            }
           

            foreach (Element e in es)
            {
                if (!(e is Mullion) & !(e is Panel))
                {
                    if (e is FamilyInstance)
                    {
                        FamilyInstance fam = e as FamilyInstance;
                        if (fam.SuperComponent == null)
                        {
                            Parameter p = e.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM);
                            if (p != null)
                            {
                                ElementId id = p.AsElementId();
                                if (id != null)
                                {
                                    if (id.IntegerValue == level.Id.IntegerValue)
                                    {
                                        foundElements.Add(e);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return foundElements;
        }

        /// <summary>
        /// Returns all elements of the category, with element types dropped by a type check in the
        /// loop rather than in the collector.
        /// </summary>
        public static List<Element> GetElementsNotTypes(Document document, BuiltInCategory builtInCategory)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector c = new FilteredElementCollector(document);
            ICollection<Element> es = c.OfCategory(builtInCategory).ToElements();
            foreach (Element e in es)
            {
                if (!(e is ElementType))
                {
                    foundElements.Add(e);
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Picks the parameter that holds the level for each category. Walls use the base
        /// constraint, roofs and stairs their base level parameter, floors LEVEL_PARAM, and rooms,
        /// areas and spaces ROOM_LEVEL_ID. Any other category uses FAMILY_LEVEL_PARAM. With
        /// levelIDValue -10, every non-type element of the category is returned.
        /// </summary>
        public static List<Element> GetElementsNotTypes(Document document, BuiltInCategory builtInCategory, int levelIDValue)
        {
            BuiltInParameter filterParam;
            if (builtInCategory == BuiltInCategory.OST_Walls)
            {
                filterParam = BuiltInParameter.WALL_BASE_CONSTRAINT;
            }
            else if (builtInCategory == BuiltInCategory.OST_Roofs)
            {
                filterParam = BuiltInParameter.ROOF_BASE_LEVEL_PARAM;
            }
            else if (builtInCategory == BuiltInCategory.OST_Floors)
            {
                filterParam = BuiltInParameter.LEVEL_PARAM;
            }
            else if (builtInCategory == BuiltInCategory.OST_Stairs)
            {
                filterParam = BuiltInParameter.STAIRS_BASE_LEVEL_PARAM;
            }
            else if (builtInCategory == BuiltInCategory.OST_Rooms)
            {
                filterParam = BuiltInParameter.ROOM_LEVEL_ID;
            }
            else if (builtInCategory == BuiltInCategory.OST_Areas)
            {
                filterParam = BuiltInParameter.ROOM_LEVEL_ID;
            }
            else if (builtInCategory == BuiltInCategory.OST_MEPSpaces)
            {
                filterParam = BuiltInParameter.ROOM_LEVEL_ID;
            }
            else
            {
                filterParam = BuiltInParameter.FAMILY_LEVEL_PARAM;
            }
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector c = new FilteredElementCollector(document);
            ICollection<Element> elements = null;
            // If the collector throws, the error is logged and elements stays null, so an empty
            // list is returned.
            try
            {
                elements = c.OfCategory(builtInCategory).ToElements();
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
            if (elements != null)
            {
                foreach (Element e in elements)
                {
                    if (!(e is ElementType))
                    {
                        if (levelIDValue == -10)
                        {
                            foundElements.Add(e);
                        }
                        else
                        {
                            // With the level filter active, elements that lack the chosen
                            // parameter are skipped.
                            Parameter p = e.get_Parameter(filterParam);
                            if (p != null)
                            {
                                ElementId id = p.AsElementId();
                                if (id != null)
                                {
                                    if (id.IntegerValue == levelIDValue)
                                    {
                                        foundElements.Add(e);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return foundElements;
        }
        /// <summary>
        /// Returns the non-type elements of the given category that also pass the class filter for
        /// Instance.
        /// </summary>
        public List<Element> GetLinkedInstances(Document document, BuiltInCategory builtInCategory)
        {
            List<Element> foundElements = new List<Element>();
            FilteredElementCollector c = new FilteredElementCollector(document);
            FilteredElementCollector l = new FilteredElementCollector(document);
            ICollection<Element> es = c.WhereElementIsNotElementType().IntersectWith(l.OfCategory(builtInCategory).OfClass(typeof(Instance))).ToElements();
            foreach (Element e in es)
            {
                foundElements.Add(e);
            }
            return foundElements;
        }
        #endregion
        #region parameters
        /// <summary>
        /// Returns the text before the first space, or the whole string when there is none. For
        /// example, "12.50 m²" gives "12.50", and an empty string gives an empty string. A null
        /// input throws; GetParamValueAsString catches that and sets canGet to false.
        /// </summary>
        private static string GetValueStringWithoutUnits(string str)
        {
            string result = "";
            int index = str.IndexOf(" ");
            if (index < 0)
            {
                result = str;
            }
            else
            {
                result = str.Substring(0, index);
            }
            return result;
        }
        /// <summary>
        /// Converts a parameter value to text according to its StorageType; canGet starts true and
        /// is set to false whenever no value can be produced. Integers become their number text, so
        /// Yes/No parameters come out as their integer value. Doubles of the listed parameter types
        /// give the raw value, and other doubles give the display string with units removed.
        /// ElementId values go through GetNameFromReferencedObject.
        /// </summary>
        private static string GetParamValueAsString(Parameter userParameter, out bool canGet)
        {
            // The document is taken from the parameter's own element and is used below to resolve
            // ElementId values.
            Document document = userParameter.Element.Document;
            canGet = true;
            string value = "";
            Element e = userParameter.Element;
            switch (userParameter.StorageType)
            {
                case StorageType.String:
                    value = userParameter.AsString();
                    break;
                case StorageType.Integer:
                    if (userParameter.Definition.ParameterType == ParameterType.YesNo)
                        value = userParameter.AsInteger().ToString();
                    else
                        value = userParameter.AsInteger().ToString();
                    break;
                case StorageType.Double:
                    switch (userParameter.Definition.ParameterType)
                    {
                        case ParameterType.Number:
                        case ParameterType.Angle:
                        case (ParameterType)172:
                            try
                            {
                                double d = userParameter.AsDouble();
                                // AsDouble returns Revit's internal units, such as radians for
                                // angles. double.ToString uses the current culture, so the decimal
                                // separator depends on the machine's settings.
                                value = d.ToString();
                            }
                            catch (Exception ex)
                            {
                                Log("Error", ex);
                                canGet = false;
                            }
                            break;
                        default:
                            try
                            {
                                // AsValueString formats the value with units according to the
                                // project settings, and only the first space-separated token is
                                // kept.
                                value = GetValueStringWithoutUnits(userParameter.AsValueString());
                            }
                            catch (Exception ex)
                            {
                                Log("Error", ex);
                                canGet = false;
                            }
                            break;
                    }
                    break;
                case StorageType.ElementId:
                    ElementId id = userParameter.AsElementId();
                    // Only a null id sets canGet to false; any other id, including an invalid one,
                    // is passed on to GetNameFromReferencedObject.
                    if (id != null)
                    {
                        value = GetNameFromReferencedObject(document, id);
                    }
                    else
                    {
                        canGet = false;
                    }
                    break;
                // Parameters without storage, and any other storage type, produce an empty string
                // with canGet false.
                case StorageType.None:
                default:
                    canGet = false;
                    break;
            }
            return value;
        }
        #endregion
    }
}
