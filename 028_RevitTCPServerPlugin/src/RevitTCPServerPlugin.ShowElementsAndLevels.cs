/*
 * Shows the elements listed in the pending command in Revit's active UI document and records a
 * RevitObjects result for the caller. ShowElements drops duplicate IDs and pairs each level with
 * its floor plans in the shared viewsWithLevels list. GetSortedElementsPerLevel then groups the
 * elements by level, and ShowElements selects and zooms to each group in turn. Finally it sets
 * result, clears command and resets isBusy, isCompleted and windowCloserIsActive.
 * GetSortedElementsPerLevel reads the static command itself, so it must run while command and its
 * element list are non-null. The other methods are helpers for level, phase, design option and
 * room lookup and for FilteredElementCollector queries.
 */
namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : Autodesk.Revit.UI.IExternalApplication
    {

        /// <summary>
        /// Returns the center of the axis-aligned bounding box around one point from each boundary
        /// segment, covering every loop of the area, inner loops included. For example, points
        /// (0,0,0), (10,0,0), (10,4,0) and (0,4,0) give min (0,0,0) and max (10,4,0), so the center
        /// is (5,2,0). Returns null when the area yields no boundary segments, and callers must
        /// check for that.
        /// </summary>
        private static Autodesk.Revit.DB.XYZ GetCenterOfArea(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Area area)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.XYZ> boundaryPoints = new System.Collections.Generic.List<Autodesk.Revit.DB.XYZ>();
            double minX = 100000.0;
            double minY = 100000.0;
            double minZ = 100000.0;
            double maxX = -100000.0;
            double maxY = -100000.0;
            double maxZ = -100000.0;
            Autodesk.Revit.DB.SpatialElementBoundaryOptions spatialElementBoundaryOptions = new Autodesk.Revit.DB.SpatialElementBoundaryOptions();
            // Boundaries are measured at the finish faces, so the points follow the finished edges
            // of the area.
            spatialElementBoundaryOptions.SpatialElementBoundaryLocation = Autodesk.Revit.DB.SpatialElementBoundaryLocation.Finish;
            spatialElementBoundaryOptions.StoreFreeBoundaryFaces = true;

            System.Collections.Generic.IList<System.Collections.Generic.IList<Autodesk.Revit.DB.BoundarySegment>> boundarySegments = area.GetBoundarySegments(spatialElementBoundaryOptions);

            if (boundarySegments != null)
            {
                foreach (System.Collections.Generic.IList<Autodesk.Revit.DB.BoundarySegment> boundaryLoop in boundarySegments)
                {
                    foreach (Autodesk.Revit.DB.BoundarySegment segment in boundaryLoop)
                    {
                        // Each segment contributes a single point, the one GetEndPoint returns for
                        // index 0 of its curve. In a closed loop the next segment starts where
                        // this one ends, so the loop's corners are covered without adding each
                        // point twice.
                        Autodesk.Revit.DB.Curve boundCurve = GetBoundCurve(segment);
                        boundaryPoints.Add(GetEndPoint(boundCurve, 0));
                    }
                }
            }
            foreach (Autodesk.Revit.DB.XYZ point in boundaryPoints)
            {
                minX = System.Math.Min(minX, point.X);
                minY = System.Math.Min(minY, point.Y);
                minZ = System.Math.Min(minZ, point.Z);
                maxX = System.Math.Max(maxX, point.X);
                maxY = System.Math.Max(maxY, point.Y);
                maxZ = System.Math.Max(maxZ, point.Z);
            }
            // With no points the min and max values still hold their starting sentinels, so this
            // check keeps them from turning into a bogus center.
            if (boundaryPoints.Count > 0)
            {
                // minX + (maxX - minX) / 2 is the midpoint of each axis range, computed the same
                // way for X, Y and Z.
                Autodesk.Revit.DB.XYZ result = app.ActiveUIDocument.Application.Application.Create.NewXYZ(minX + (maxX - minX) / 2.0, minY + (maxY - minY) / 2.0, minZ + (maxZ - minZ) / 2.0);
                return result;
            }
            return null;
        }

        /// <summary>
        /// Returns the integer ID of the room that contains the center of the given Area, or -1.
        /// That happens when the element is not an Area, when the area has no boundary, or when
        /// GetRoomAtPoint finds no room in this document. GetRoomAtPoint tests the center one unit
        /// higher and searches every phase before it gives up.
        /// </summary>
        internal static int GetRoomObjectID(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.Element areaElement)
        {
            if (areaElement is Autodesk.Revit.DB.Area)
            {
                Autodesk.Revit.DB.Area area = areaElement as Autodesk.Revit.DB.Area;
                Autodesk.Revit.DB.XYZ centerOfArea = GetCenterOfArea(app, area);
                if (centerOfArea != null)
                {
                    Autodesk.Revit.DB.Architecture.Room roomAtPoint = GetRoomAtPoint(app, doc, centerOfArea);
                    if (roomAtPoint != null)
                    {
                        return roomAtPoint.Id.IntegerValue;
                    }
                }
            }
            return -1;
        }

        /// <summary>
        /// Scans allAreas in list order and returns the first area for which IsInside reports the
        /// point inside. When areas overlap, list order decides the result. Returns null if no area
        /// matches. The list is passed by ref but is not changed here.
        /// </summary>
        private Autodesk.Revit.DB.Area GetAreaObject(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.XYZ locationPoint, ref System.Collections.Generic.List<Autodesk.Revit.DB.Area> allAreas)
        {
            foreach (Autodesk.Revit.DB.Area allArea in allAreas)
            {
                if (IsInside(app, locationPoint, allArea))
                {
                    return allArea;
                }
            }
            return null;
        }

        /// <summary>
        /// Prefers the element's CreatedPhaseId when it is non-null and not the invalid ID.
        /// Otherwise it falls back to reading a built-in parameter as an integer. The result is -1
        /// when neither gives a value.
        /// </summary>
        public static int GetPhaseIDValue(Autodesk.Revit.DB.Element element)
        {
            int result = -1;
            // The cast makes this comparison use ElementId's own equality operator against null,
            // not a reference comparison on Element.
            if ((Autodesk.Revit.DB.ElementId)null != element.CreatedPhaseId && element.CreatedPhaseId.IntegerValue != Autodesk.Revit.DB.ElementId.InvalidElementId.IntegerValue)
            {
                result = element.CreatedPhaseId.IntegerValue;
            }
            // The fallback runs only when the created phase gave nothing. A parameter holding -1
            // therefore still yields -1.
            if (result == -1)
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter((Autodesk.Revit.DB.BuiltInParameter) (- 1012112));

                if (parameter != null && parameter.HasValue)
                {
                    result = parameter.AsInteger();
                }
            }
            return result;
        }

        /// <summary>
        /// Returns the ID of the element's DesignOption when one is set. Otherwise it reads a
        /// built-in parameter as an integer and maps 0 or a missing value to -1.
        /// </summary>
        public static int GetDesignOptionIDValue(Autodesk.Revit.DB.Element element)
        {
            if (element.DesignOption != null)
            {
                return element.DesignOption.Id.IntegerValue;
            }
            Autodesk.Revit.DB.Parameter parameter = element.get_Parameter((Autodesk.Revit.DB.BuiltInParameter) (-1013201));
            if (parameter != null && parameter.HasValue)
            {
                int num = parameter.AsInteger();
                // DesignOption is already known to be null at this point, because an earlier
                // branch would have returned. So a parameter value of 0 alone produces -1.
                if (num == 0 && element.DesignOption == null)
                {
                    return -1;
                }
                return parameter.AsInteger();
            }
            return -1;
        }

        /// <summary>
        /// Finds the ID of the level an element belongs to. It chooses which level parameter to
        /// read from the element's runtime type name. If that parameter is missing it reads a
        /// second parameter. For view-specific elements it uses the level of the owning plan view.
        /// It returns -1 when none of these gives a level.
        /// </summary>
        public static int GetLevelIDValue(Autodesk.Revit.DB.Element element)
        {
            int num = -1;
            System.Type type = element.GetType();
            Autodesk.Revit.DB.BuiltInParameter builtInParameter = Autodesk.Revit.DB.BuiltInParameter.FAMILY_LEVEL_PARAM;
            // Types are compared by their simple Name, not with is, so a subclass whose own name
            // differs keeps the FAMILY_LEVEL_PARAM default. The names checked are all different,
            // so at most one branch overrides the default.
            if (type.Name == typeof(Autodesk.Revit.DB.Wall).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.WALL_BASE_CONSTRAINT;
            }
            if (type.Name == typeof(Autodesk.Revit.DB.RoofBase).Name)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001708);
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Floor).Name)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001952);
            }
            // The string "Stairs" matches any runtime type with that simple name, whatever its
            // namespace.
            if (type.Name == typeof(Autodesk.Revit.DB.Element).Name || type.Name == "Stairs")
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1007200);
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Architecture.Room).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Area).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            // If the chosen parameter exists but holds no valid ID, the method does not try the
            // second parameter. It goes on to the owner-view step. The second parameter is read
            // only when the first does not exist at all.
            try
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter(builtInParameter);
                if (parameter != null)
                {
                    Autodesk.Revit.DB.ElementId elementId = parameter.AsElementId();
                    if (elementId != null && elementId != Autodesk.Revit.DB.ElementId.InvalidElementId)
                    {
                        return elementId.IntegerValue;
                    }
                }
                else
                {
                    parameter = element.get_Parameter((Autodesk.Revit.DB.BuiltInParameter) (-1002062));
                    if (parameter != null)
                    {
                        Autodesk.Revit.DB.ElementId elementId2 = parameter.AsElementId();
                        if (elementId2 != null && elementId2 != Autodesk.Revit.DB.ElementId.InvalidElementId)
                        {
                            return elementId2.IntegerValue;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Any exception while reading the parameters is logged and not rethrown, so the
                // owner-view fallback still runs.
                Log("Error", ex);
            }
            // num keeps its initial value of -1 throughout, so this condition comes down to the
            // element having a valid owner view. For view-specific elements, the level is taken
            // from the GenLevel of that view when it is a ViewPlan.
            if (num == -1 && element.OwnerViewId != null && element.OwnerViewId != Autodesk.Revit.DB.ElementId.InvalidElementId)
            {
                Autodesk.Revit.DB.Element element2 = GetElement(element.Document, element.OwnerViewId);
                Autodesk.Revit.DB.ViewPlan viewPlan = element2 as Autodesk.Revit.DB.ViewPlan;
                if (viewPlan != null && viewPlan.GenLevel != null)
                {
                    return viewPlan.GenLevel.Id.IntegerValue;
                }
            }
            return num;
        }

        /// <summary>
        /// Looks up the room containing the point, testing a copy raised by 1.0 in Revit's internal
        /// length unit. A point computed at a level's elevation, such as an area boundary point, is
        /// therefore tested just above that plane.
        /// </summary>
        public static Autodesk.Revit.DB.Architecture.Room GetRoomAtPoint(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.XYZ point)
        {
            Autodesk.Revit.DB.XYZ point2 = app.Application.Create.NewXYZ(point.X, point.Y, point.Z + 1.0);
            Autodesk.Revit.DB.Architecture.Room roomAtPoint = doc.GetRoomAtPoint(point2);
            // The call without a phase found nothing, so the phases are tried in the order
            // doc.Phases lists them, and the first phase that gives a room wins.
            if (roomAtPoint == null)
            {
                foreach (Autodesk.Revit.DB.Phase phase in doc.Phases)
                {
                    roomAtPoint = doc.GetRoomAtPoint(point2, phase);
                    if (roomAtPoint != null)
                    {
                        break;
                    }
                }
            }
            // A room is returned only if it belongs to a document with the same PathName as doc;
            // otherwise the result is null. A null room passes straight through.
            if (roomAtPoint == null || roomAtPoint.Document.PathName == doc.PathName)
            {
                return roomAtPoint;
            }
            return null;
        }

        /// <summary>
        /// Chooses a view in which to show the element. It returns the plan view of the first
        /// LevelView whose level ID matches the element's level. It falls back to the active
        /// graphical view when the element has no level (-1), no category, or no matching entry.
        /// The list is passed by ref but is only read.
        /// </summary>
        private static Autodesk.Revit.DB.View GetGoodView(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Element element, ref System.Collections.Generic.List<LevelView> levelViews)
        {
            Autodesk.Revit.DB.View activeGraphicalView = null;
            activeGraphicalView = app.ActiveUIDocument.ActiveGraphicalView;
            int levelIDValue = GetLevelIDValue(element);
            if (levelIDValue > -1 && element.Category != null)
            {
                for (int i = 0; i < levelViews.Count; i++)
                {
                    if (levelViews[i].level.Id.IntegerValue == levelIDValue)
                    {
                        return levelViews[i].viewPlan;
                    }
                }
            }
            return activeGraphicalView;
        }

        /// <summary>
        /// Handles a show-elements command. It first checks that the active UI document is present.
        /// It then removes duplicates from command's list and fills viewsWithLevels. Next it groups
        /// the elements by level and, when every element can be shown, selects and zooms to each
        /// level group. On every path it sets result, marks it completed, sets command to null and
        /// resets the busy flags. It clears viewsWithLevels at the end so entries do not build up
        /// across calls.
        /// </summary>
        public static void ShowElements(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Document doc)
        {
            bool noLevelGroups = false;
            bool hasInvisibleDesignOption = false;
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> elementsNotTypes = GetElementsNotTypes(doc, (Autodesk.Revit.DB.BuiltInCategory) (- 2006114));
            // The active design option ID is used below to find elements whose design option is
            // not currently visible.
            Autodesk.Revit.DB.ElementId activeDesignOptionId = Autodesk.Revit.DB.DesignOption.GetActiveDesignOptionId(doc);
            if (app.ActiveUIDocument != null)
            {
                try
                {
                    // This flag stays true while the UI is being driven. The normal path and the
                    // exception path both set it back to false.
                    windowCloserIsActive = true;
                    if (command != null)
                    {
                        // Clears the current selection before any grouping, so elements selected
                        // earlier do not mix with the ones shown.
                        app.ActiveUIDocument.Selection.SetElementIds(new System.Collections.Generic.List<Autodesk.Revit.DB.ElementId>());
                        System.Collections.Generic.ICollection<Autodesk.Revit.DB.ElementId> elementIds = new System.Collections.Generic.List<Autodesk.Revit.DB.ElementId>();
                        System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
                        if (command.RevitElementToBeChangedList != null)
                        {
                            // Removes duplicate IDs and keeps the first occurrence in its original
                            // order. For example, IDs [5, 7, 5] become [5, 7]. This runs only for
                            // lists of two or more entries. The Contains check scans the list each
                            // time, so the cost grows with the square of the list length.
                            if (command.RevitElementToBeChangedList.Length > 1)
                            {
                                System.Collections.Generic.List<RevitObjects.RevitElementToBeChangedOrShown> uniqueElements = new System.Collections.Generic.List<RevitObjects.RevitElementToBeChangedOrShown>();
                                System.Collections.Generic.List<int> uniqueIds = new System.Collections.Generic.List<int>();
                                for (int i = 0; i < command.RevitElementToBeChangedList.Length; i++)
                                {
                                    if (!uniqueIds.Contains(command.RevitElementToBeChangedList[i].ID))
                                    {
                                        uniqueIds.Add(command.RevitElementToBeChangedList[i].ID);
                                        uniqueElements.Add(command.RevitElementToBeChangedList[i]);
                                    }
                                }
                                if (uniqueElements.Count > 0)
                                {
                                    command.RevitElementToBeChangedList = new RevitObjects.RevitElementToBeChangedOrShown[uniqueElements.Count];
                                    command.RevitElementToBeChangedList = uniqueElements.ToArray();
                                }
                            }
                            // Pairs each level, sorted by elevation, with every non-template floor
                            // plan whose GenLevel has the same Name. Levels are matched by name,
                            // not by ID. A level with two floor plans adds two LevelView entries,
                            // and a level with none adds no entry.
                            System.Collections.Generic.List<Autodesk.Revit.DB.Level> levels = GetLevels(doc);
                            System.Collections.Generic.List<Autodesk.Revit.DB.ViewPlan> viewsPlans = GetViewsPlans(doc);
                            foreach (Autodesk.Revit.DB.Level level in levels)
                            {
                                foreach (Autodesk.Revit.DB.ViewPlan viewPlan in viewsPlans)
                                {
                                    if (viewPlan.GenLevel != null && viewPlan.GenLevel.Name == level.Name)
                                    {
                                        viewsWithLevels.Add(new LevelView(level, viewPlan));
                                    }
                                }
                            }
                            app.ActiveUIDocument.Selection.SetElementIds(new System.Collections.Generic.List<Autodesk.Revit.DB.ElementId>());
                            // GetSortedElementsPerLevel returns an empty list in two cases: when
                            // any element cannot be shown, and when none of the elements resolves
                            // to a level. Either way noLevelGroups becomes true and nothing is
                            // shown.
                            System.Collections.Generic.List<LevelGroup> sortedElementsPerLevel = GetSortedElementsPerLevel(doc);
                            noLevelGroups = (sortedElementsPerLevel.Count == 0);
                            foreach (LevelGroup levelGroup in sortedElementsPerLevel)
                            {
                                // One group holding an element in a design option that is not
                                // visible under the active option is enough to block showing every
                                // group.
                                if (levelGroup.atLeastOneElementHasAnInvisibleDesignOption(activeDesignOptionId.IntegerValue))
                                {
                                    hasInvisibleDesignOption = true;
                                    break;
                                }
                            }
                            if (!noLevelGroups && !hasInvisibleDesignOption)
                            {
                                // The level groups are processed in order. Each group becomes the
                                // selection and is then passed to UIDocument.ShowElements, so what
                                // is on screen at the end reflects the last group handled.
                                foreach (LevelGroup levelGroup in sortedElementsPerLevel)
                                {
                                    System.Collections.Generic.List<Autodesk.Revit.DB.Element> levelElements = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
                                    Autodesk.Revit.DB.ElementSet elementSet = new Autodesk.Revit.DB.ElementSet();
                                    foreach (Autodesk.Revit.DB.Element groupElement in levelGroup.elementsPerLevel)
                                    {
                                        elementSet.Insert(groupElement);
                                        levelElements.Add(groupElement);
                                    }
                                    if (levelGroup.elementsPerLevel.Count > 0)
                                    {
                                        SetSelection(app.ActiveUIDocument, levelElements);
                                        app.ActiveUIDocument.ShowElements(elementSet);
                                    }
                                }
                            }
                        }
                    }
                    // If command or its element list was null, both flags are still false here.
                    // That case is therefore reported as "Elements are shown." with code 0.
                    if (noLevelGroups || hasInvisibleDesignOption)
                    {
                        // Code 11 is used on both error paths and 0 on the info path. Each path
                        // sets IsCompleted on the result it creates.
                        result = new RevitObjects.RevitObjects("REVIT_ERROR", "At least one element is abstract and can therefore not be shown, or at least one element has an design option that is currently invisible.", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 11);
                        result.IsCompleted = true;
                    }
                    else
                    {
                        result = new RevitObjects.RevitObjects("REVIT_INFO", "Elements are shown.", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);
                        result.IsCompleted = true;
                    }
                    // result is filled in before these flags are reset.
                    windowCloserIsActive = false;
                    isCompleted = true;
                    command = null;
                    isBusy = false;
                }
                catch (System.Exception ex)
                {
                    // On failure the exception message is appended to the error text, and the same
                    // state reset is done as on the normal path.
                    Log("Error", ex);
                    result = new RevitObjects.RevitObjects("REVIT_ERROR", "The elements could not be shown: " + ex.Message, revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 11);
                    windowCloserIsActive = false;
                    isCompleted = true;
                    result.IsCompleted = true;
                    command = null;
                    isBusy = false;
                }
            }
            else
            {
                // Without an active UI document nothing is selected or shown, yet the command is
                // still reported as completed with the success message.
                result = new RevitObjects.RevitObjects("REVIT_INFO", "Elements are shown.", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);
                windowCloserIsActive = false;
                isCompleted = true;
                result.IsCompleted = true;
                command = null;
                isBusy = false;
            }
            viewsWithLevels.Clear();
        }

        /// <summary>
        /// Returns the name of the plan view paired with the first level of the given name in
        /// viewsWithLevels, or "" if there is none. ShowElements clears that list when it finishes,
        /// so entries exist only while a ShowElements call is running.
        /// </summary>
        private string GetViewNameByLevelName(string levelName)
        {
            string result = "";
            foreach (LevelView viewsWithLevel in viewsWithLevels)
            {
                if (viewsWithLevel.level.Name == levelName)
                {
                    return viewsWithLevel.viewPlan.Name;
                }
            }
            return result;
        }

        /// <summary>
        /// Builds level groups from command.RevitElementToBeChangedList, which the caller must have
        /// checked is non-null. IDs that GetElement cannot resolve are skipped. An element is added
        /// to each existing group for which isOnSameLevel returns true, unless that group already
        /// holds it. If no group takes it, a new group is started from GetLevel, and elements with
        /// no level are dropped. If any element is a ProjectInfo or isAbstract returns true for it,
        /// the whole result is thrown away.
        /// </summary>
        private static System.Collections.Generic.List<LevelGroup> GetSortedElementsPerLevel(Autodesk.Revit.DB.Document doc)
        {
            bool hasUnshowableElement = false;
            System.Collections.Generic.List<LevelGroup> levelGroups = new System.Collections.Generic.List<LevelGroup>();
            RevitObjects.RevitElementToBeChangedOrShown[] revitElementToBeChangedList = command.RevitElementToBeChangedList;
            foreach (RevitObjects.RevitElementToBeChangedOrShown revitElementToBeChangedOrShown in revitElementToBeChangedList)
            {
                Autodesk.Revit.DB.ElementId id = new Autodesk.Revit.DB.ElementId(revitElementToBeChangedOrShown.ID);
                Autodesk.Revit.DB.Element element = GetElement(doc, id);
                if (element == null)
                {
                    continue;
                }
                // Finding an unshowable element does not stop the loop. The flag only takes effect
                // after all elements are processed.
                if (element is Autodesk.Revit.DB.ProjectInfo)
                {
                    hasUnshowableElement = true;
                }
                if (isAbstract(element))
                {
                    hasUnshowableElement = true;
                }
                bool addedToGroup = false;
                foreach (LevelGroup levelGroup in levelGroups)
                {
                    if (levelGroup.isOnSameLevel(element))
                    {
                        bool alreadyInGroup = false;
                        foreach (Autodesk.Revit.DB.Element groupElement in levelGroup.elementsPerLevel)
                        {
                            if (element.Id.IntegerValue == groupElement.Id.IntegerValue)
                            {
                                alreadyInGroup = true;
                            }
                        }
                        if (!alreadyInGroup)
                        {
                            levelGroup.elementsPerLevel.Add(element);
                            addedToGroup = true;
                        }
                    }
                }
                if (addedToGroup)
                {
                    continue;
                }
                Autodesk.Revit.DB.Level level = GetLevel(element);
                if (level != null)
                {
                    levelGroups.Add(new LevelGroup(level, element));
                }
            }
            // Returning an empty list is how ShowElements learns that at least one element cannot
            // be shown.
            if (hasUnshowableElement)
            {
                levelGroups = new System.Collections.Generic.List<LevelGroup>();
            }
            return levelGroups;
        }

        /// <summary>
        /// Collects every View that passes IsValidView, has the requested ViewType and is not a
        /// template. When preferredType is ViewType.Internal, the list comes back empty.
        /// </summary>
        private static System.Collections.Generic.List<Autodesk.Revit.DB.View> GetValidViews(Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.ViewType preferredType)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.View> result = new System.Collections.Generic.List<Autodesk.Revit.DB.View>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(document);
            System.Collections.Generic.ICollection<Autodesk.Revit.DB.Element> collection = filteredElementCollector.OfClass(typeof(Autodesk.Revit.DB.View)).ToElements();
            foreach (Autodesk.Revit.DB.Element item in collection)
            {
                if (item is Autodesk.Revit.DB.View view && IsValidView(view) && preferredType != Autodesk.Revit.DB.ViewType.Internal && view.ViewType == preferredType && !view.IsTemplate)
                {
                    result.Add(view);
                }
            }
            return result;
        }

        /// <summary>
        /// Keeps only non-template views whose ViewType is FloorPlan, so ceiling plans and other
        /// plan types are excluded.
        /// </summary>
        private static System.Collections.Generic.List<Autodesk.Revit.DB.ViewPlan> GetViewsPlans(Autodesk.Revit.DB.Document document)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.ViewPlan> result = new System.Collections.Generic.List<Autodesk.Revit.DB.ViewPlan>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(document);
            System.Collections.Generic.ICollection<Autodesk.Revit.DB.Element> collection = filteredElementCollector.OfClass(typeof(Autodesk.Revit.DB.ViewPlan)).ToElements();
            foreach (Autodesk.Revit.DB.Element item in collection)
            {
                if (item is Autodesk.Revit.DB.ViewPlan viewPlan && !viewPlan.IsTemplate && viewPlan.ViewType == Autodesk.Revit.DB.ViewType.FloorPlan)
                {
                    result.Add(viewPlan);
                }
            }
            return result;
        }

        /// <summary>
        /// Returns the levels that have a non-null Location, typed as Element and left in collector
        /// order without sorting.
        /// </summary>
        private static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetLevelsElements(Autodesk.Revit.DB.Document document)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> result = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(document);
            System.Collections.Generic.ICollection<Autodesk.Revit.DB.Element> collection = filteredElementCollector.OfClass(typeof(Autodesk.Revit.DB.Level)).ToElements();
            foreach (Autodesk.Revit.DB.Element item in collection)
            {
                if (item is Autodesk.Revit.DB.Level level && level.Location != null)
                {
                    result.Add(level);
                }
            }
            return result;
        }

        /// <summary>
        /// Same filter as GetLevelsElements, but the result is sorted by ascending Elevation. For
        /// example, elevations 10, -3 and 0 come out as -3, 0, 10. List.Sort is not stable, so
        /// levels with equal elevation may come out in any order.
        /// </summary>
        private static System.Collections.Generic.List<Autodesk.Revit.DB.Level> GetLevels(Autodesk.Revit.DB.Document document)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Level> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Level>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(document);
            System.Collections.Generic.ICollection<Autodesk.Revit.DB.Element> collection = filteredElementCollector.OfClass(typeof(Autodesk.Revit.DB.Level)).ToElements();
            foreach (Autodesk.Revit.DB.Element item in collection)
            {
                if (item is Autodesk.Revit.DB.Level level && level.Location != null)
                {
                    list.Add(level);
                }
            }
            list.Sort(delegate(Autodesk.Revit.DB.Level l1, Autodesk.Revit.DB.Level l2)
            {
                return l1.Elevation.CompareTo(l2.Elevation);
            });
            return list;
        }

        /// <summary>
        /// Formats as year, month and day, then " - ", then 24-hour hours, minutes and seconds,
        /// then " - ", then up to three fraction digits. FFF drops trailing zeros, and on a whole
        /// second it writes no fraction at all, so the string then ends in " - ".
        /// </summary>
        private string Get_GID_Linkktime(System.DateTime dt)
        {
            return string.Format("{0:yyyyMMdd - HHmmss - FFF}", dt);
        }

        /// <summary>
        /// Splits the items into two lists by whether the named parameter exists on each one; the
        /// value is not checked. Items without the parameter are returned, and items with it go to
        /// specialItems. Both lists keep input order, and an empty input gives two empty lists.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> SplitEquipmentListBySpecialParameter(string paramName, System.Collections.Generic.List<Autodesk.Revit.DB.Element> allEqipmentItems, out System.Collections.Generic.List<Autodesk.Revit.DB.Element> specialItems)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            specialItems = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            foreach (Autodesk.Revit.DB.Element allEqipmentItem in allEqipmentItems)
            {
                Autodesk.Revit.DB.Parameter parameter = ExtensionMethods.get_Parameter(allEqipmentItem, paramName);
                if (parameter == null)
                {
                    list.Add(allEqipmentItem);
                }
                else
                {
                    specialItems.Add(allEqipmentItem);
                }
            }
            return list;
        }

        /// <summary>
        /// Gets the elements of the given class whose level parameter holds level.Id. The parameter
        /// is chosen by type name as in GetLevelIDValue. Unlike there, the default is
        /// WALL_BASE_CONSTRAINT, and there is no "Stairs" case.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetElementsByLevelAndType(Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.Level level, System.Type type)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            // FilteredElementCollector methods narrow the collector itself, so the return value
            // here can be ignored.
            filteredElementCollector.OfClass(type);
            Autodesk.Revit.DB.BuiltInParameter builtInParameter = Autodesk.Revit.DB.BuiltInParameter.WALL_BASE_CONSTRAINT;
            if (type.Name == typeof(Autodesk.Revit.DB.Wall).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.WALL_BASE_CONSTRAINT;
            }
            if (type.Name == typeof(Autodesk.Revit.DB.RoofBase).Name)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001708);
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Floor).Name)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001952);
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Element).Name)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1007200);
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Architecture.Room).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            if (type.Name == typeof(Autodesk.Revit.DB.Area).Name)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            // The rule keeps elements whose chosen parameter equals the level's ElementId, using
            // numeric equality on the ID.
            Autodesk.Revit.DB.ParameterValueProvider parameterValueProvider = new Autodesk.Revit.DB.ParameterValueProvider(new Autodesk.Revit.DB.ElementId(builtInParameter));
            Autodesk.Revit.DB.FilterNumericRuleEvaluator filterNumericRuleEvaluator = new Autodesk.Revit.DB.FilterNumericEquals();
            Autodesk.Revit.DB.ElementId elementId = level.Id;
            Autodesk.Revit.DB.FilterElementIdRule filterRule = new Autodesk.Revit.DB.FilterElementIdRule(parameterValueProvider, filterNumericRuleEvaluator, elementId);
            Autodesk.Revit.DB.ElementParameterFilter elementFilter = new Autodesk.Revit.DB.ElementParameterFilter(filterRule);
            list.AddRange(filteredElementCollector.WherePasses(elementFilter).ToElements());
            return list;
        }

        /// <summary>
        /// Only instances are returned, because WhereElementIsNotElementType drops the type
        /// elements of the category.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetElementsByTypeNotSymbols(Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.BuiltInCategory bic)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            filteredElementCollector.OfCategory(bic);
            list.AddRange(filteredElementCollector.WhereElementIsNotElementType().ToElements());
            return list;
        }

        /// <summary>
        /// Unlike GetElementsByTypeNotSymbols, this keeps both the instances and the type elements
        /// of the category.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetElementsByType(Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.BuiltInCategory bic)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> ret = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            
            Autodesk.Revit.DB.FilteredElementCollector collector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            collector.OfCategory(bic);
            ret.AddRange(collector.ToElements());
            return ret;
        }

        /// <summary>
        /// Category-based version of the level query. The level parameter is chosen from the
        /// BuiltInCategory, with FAMILY_LEVEL_PARAM as the default. Stairs have their own case
        /// here.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetElementsByLevelAndType(Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.Level level, Autodesk.Revit.DB.BuiltInCategory bic)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            filteredElementCollector.OfCategory(bic);
            Autodesk.Revit.DB.BuiltInParameter builtInParameter = Autodesk.Revit.DB.BuiltInParameter.FAMILY_LEVEL_PARAM;
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Walls)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.WALL_BASE_CONSTRAINT;
            }
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Roofs)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001708);
            }
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Floors)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1001952);
            }
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Stairs)
            {
                builtInParameter = (Autodesk.Revit.DB.BuiltInParameter) (-1007200);
            }
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Rooms)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            if (bic == Autodesk.Revit.DB.BuiltInCategory.OST_Areas)
            {
                builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            }
            Autodesk.Revit.DB.ParameterValueProvider parameterValueProvider = new Autodesk.Revit.DB.ParameterValueProvider(new Autodesk.Revit.DB.ElementId(builtInParameter));
            Autodesk.Revit.DB.FilterNumericRuleEvaluator filterNumericRuleEvaluator = new Autodesk.Revit.DB.FilterNumericEquals();
            Autodesk.Revit.DB.ElementId elementId = level.Id;
            Autodesk.Revit.DB.FilterElementIdRule filterRule = new Autodesk.Revit.DB.FilterElementIdRule(parameterValueProvider, filterNumericRuleEvaluator, elementId);
            Autodesk.Revit.DB.ElementParameterFilter elementFilter = new Autodesk.Revit.DB.ElementParameterFilter(filterRule);
            list.AddRange(filteredElementCollector.WherePasses(elementFilter).ToElements());
            return list;
        }

        /// <summary>
        /// Collects every element of the class that GetEquivalentType returns for Room, with no
        /// level or phase filter.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetRooms(Autodesk.Revit.DB.Document doc)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            filteredElementCollector.OfClass(GetEquivalentType(typeof(Autodesk.Revit.DB.Architecture.Room)));
            list.AddRange(filteredElementCollector.ToElements());
            return list;
        }

        /// <summary>
        /// Same collection as GetRooms, narrowed to rooms whose ROOM_LEVEL_ID equals level.Id.
        /// </summary>
        public static System.Collections.Generic.List<Autodesk.Revit.DB.Element> GetRoomsByLevel(Autodesk.Revit.DB.Document doc, Autodesk.Revit.DB.Level level)
        {
            System.Collections.Generic.List<Autodesk.Revit.DB.Element> list = new System.Collections.Generic.List<Autodesk.Revit.DB.Element>();
            Autodesk.Revit.DB.FilteredElementCollector filteredElementCollector = new Autodesk.Revit.DB.FilteredElementCollector(doc);
            filteredElementCollector.OfClass(GetEquivalentType(typeof(Autodesk.Revit.DB.Architecture.Room)));
            Autodesk.Revit.DB.BuiltInParameter builtInParameter = Autodesk.Revit.DB.BuiltInParameter.ROOM_LEVEL_ID;
            Autodesk.Revit.DB.ParameterValueProvider parameterValueProvider = new Autodesk.Revit.DB.ParameterValueProvider(new Autodesk.Revit.DB.ElementId(builtInParameter));
            Autodesk.Revit.DB.FilterNumericRuleEvaluator filterNumericRuleEvaluator = new Autodesk.Revit.DB.FilterNumericEquals();
            Autodesk.Revit.DB.ElementId elementId = level.Id;
            Autodesk.Revit.DB.FilterElementIdRule filterRule = new Autodesk.Revit.DB.FilterElementIdRule(parameterValueProvider, filterNumericRuleEvaluator, elementId);
            Autodesk.Revit.DB.ElementParameterFilter elementFilter = new Autodesk.Revit.DB.ElementParameterFilter(filterRule);
            list.AddRange(filteredElementCollector.WherePasses(elementFilter).ToElements());
            return list;
        }
    }
}
