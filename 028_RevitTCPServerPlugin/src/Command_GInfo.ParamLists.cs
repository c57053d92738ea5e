/*
 * Collects Revit elements for each parameter group requested by the current command and packs them
 * into a result object for the TCP client. It also builds the default parameter-name lists for
 * those groups. GetElementsByTypeAndLevel walks RevitTCPServerPlugin.command.CADParamGroupList and
 * picks elements by category, in most cases restricted by level. It converts them through
 * GetGInfoCADObjectsFromRevitElementsWithDefaultParams, stores a fresh
 * RevitTCPServerPlugin.result, then clears the shared command, completion and busy flags.
 * InitParamLists fills the default* lists; GetMaximumParams turns them into CADParamGroup objects
 * and SetFullParams copies them into the *Props lists, so InitParamLists must run first for either
 * of those to see any names. SaveElementPics renders images for the listed element IDs and reports
 * completion.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Structure;

using System.Xml.Serialization;

using RevitObjects;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using log4net;
using log4net.Config;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Builds the element output for the active document: one GInfoCADObject list gathered over
        /// all requested groups, in the order the groups appear in CADParamGroupList. A levelID of
        /// -10 means every level for the REVITDBLEVEL group; other groups pass levelID to the
        /// collector helpers unchanged. If CADParamGroupList is null no elements are gathered, but
        /// an empty result is still published and the flags are still reset.
        /// </summary>
        void GetElementsByTypeAndLevel(UIApplication app, int levelID)
        {
            List<GInfoCADObject> ginfo_elems = new List<GInfoCADObject>();

            // Passed to the converter so design-option elements can be treated differently; only
            // the REVITDBDESIGNOPTION group sets it to true.
            bool isDesignOption = false;

            if (RevitTCPServerPlugin.command.CADParamGroupList != null)
            {
                foreach (CADParamGroup cpg in RevitTCPServerPlugin.command.CADParamGroupList)
                {

                    // The project group has no element collection: the document itself is
                    // converted once, using projectProps (passed by ref) as its parameter list.
                    if (cpg.cadObjectName == "REVITDBPROJECT")
                    {
                        ginfo_elems.Add(GetGInfoCADObjectFromRevitElement(m_revit.ActiveUIDocument.Document, ref projectProps));

                    }
                    else
                    {
                        List<Element> elements = new List<Element>();
                        // Reset for every group so that a true value left by the design-option
                        // group does not carry over to a later group.
                        isDesignOption = false;

                        // A group name with no case here, for example REVITDBCOMMON or
                        // REVITDBMULLION from GetMaximumParams, leaves elements empty; the
                        // converter below is still called, with an empty list.
                        switch (cpg.cadObjectName)
                        {
                            case "REVITDBEQUIPMENT":
                                // Equipment uses its own collector helper instead of
                                // GetElementsNotTypes with a category.
                                elements.AddRange(GetElementsNotTypesNotWindowsOrDoors(app.ActiveUIDocument.Document, levelID));
                                break;
                            case "REVITDBWINDOW":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Windows, levelID));
                                break;
                            case "REVITDBDOOR":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Doors, levelID));
                                break;
                            case "REVITDBFLOOR":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Floors, levelID));
                                break;
                            case "REVITDBLEVEL":
                                // -10 is the sentinel for all levels; any other value is treated
                                // as the ElementId of one level.
                                if (levelID == -10) // get all levels
                                    elements.AddRange(GetLevelElements());
                                else
                                {
                                    ElementId eid = new ElementId(levelID);
                                    if (eid != null)
                                    {
                                        // The element is added only if the ID resolves to a Level.
                                        // Otherwise this group contributes nothing, e.g. when
                                        // levelID is the ID of a wall.
                                        Element elem = RevitTCPServerPlugin.GetElement(app.ActiveUIDocument.Document, eid);

                                        if (elem != null && elem is Level)
                                            elements.Add(elem);
                                    }
                                }
                                break;
                            case "REVITDBSTAIR":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Stairs, levelID));
                                break;
                            case "REVITDBROOF":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Roofs, levelID));
                                break;
                            case "REVITDBROOM":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Rooms, levelID));
                                break;
                            case "REVITDBWALL":
                                // The three wall groups all collect from OST_Walls and differ only
                                // in the generic type argument: Wall here, FaceWall and
                                // FamilyInstance in the next two cases.
                                elements.AddRange(GetElementsNotTypes<Wall>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls, levelID));
                                break;
                            case "REVITDBFACEWALL":
                                elements.AddRange(GetElementsNotTypes<FaceWall>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls, levelID));
                                break;
                            case "REVITDBCUSTOMWALL":
                                elements.AddRange(GetElementsNotTypes<FamilyInstance>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls, levelID));
                                break;
                            case "REVITDBAREA":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Areas, levelID));
                                break;
                            case "REVITDBMEPROOM":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_MEPSpaces, levelID));
                                break;
                            // Extended
                            case "REVITDBPHASE":
                                // From here on the collectors are called without levelID, so
                                // phases, design options, MEP systems and materials are not
                                // filtered by level.
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Phases));
                                break;
                            case "REVITDBDESIGNOPTION":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_DesignOptions));
                                isDesignOption = true;
                                break;
                            case "REVITDBMEPAIRSYSTEM":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_DuctSystem));
                                break;
                            case "REVITDBMEPPIPESYSTEM":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_PipingSystem));
                                break;
                            case "REVITDBMEPCIRCUIT":
                                elements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_ElectricalCircuit));
                                break;
                            case "REVITDBMATERIAL":
                                // Materials are gathered by class through GetMaterials rather than
                                // by a built-in category.
                                elements.AddRange(GetMaterials(app.ActiveUIDocument.Document));
                                break;
                        }
                        // Conversion errors are caught per group: the error is logged, objects
                        // from earlier groups stay in ginfo_elems, and the loop goes on with the
                        // next group.
                        try
                        {
                            ginfo_elems.AddRange(GetGInfoCADObjectsFromRevitElementsWithDefaultParams(app, ref elements, false, isDesignOption));
                        }
                        catch (Exception exc)
                        {
                            RevitTCPServerPlugin.Log("Error", exc);
                        }

                    }
                }
            }
            try
            {
                // A new result object replaces any earlier one on every call. Its file path is
                // then set from the active document's PathName.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.Log("Elements found: " + ginfo_elems.Count());
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                RevitTCPServerPlugin.Log("Objekte: " + ginfo_elems.Count());
                // With zero collected objects GInfoTypenList is not assigned and keeps whatever
                // the RevitObjects constructor gave it.
                if (ginfo_elems.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[ginfo_elems.Count];
                    RevitTCPServerPlugin.result.GInfoTypenList = ginfo_elems.ToArray();
                }
                // Both completion flags are set, and the command and busy state are cleared after
                // the result is fully filled in.
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception exc)
            {
                // On failure the client gets the stack trace and inner exception with code -1, and
                // the same completion and reset flags are set as on success.
                RevitTCPServerPlugin.Log("Error", exc);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + exc.StackTrace + ", " + exc.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }

        /// <summary>
        /// Returns every Material element in the document, in collector order; an empty list if the
        /// document has none.
        /// </summary>
        private List<Element> GetMaterials(Document doc)
        {
            List<Element> result = new List<Element>();

            FilteredElementCollector collector = new FilteredElementCollector(doc);
            FilteredElementIterator iter = collector.OfClass(typeof(Material)).GetElementIterator();
            // Reset puts the iterator before the first element so MoveNext can drive the loop; the
            // as-cast skips anything that is not a Material.
            iter.Reset();
            while (iter.MoveNext())
            {
                Material m = iter.Current as Material;
                if (m != null)
                    result.Add(m);
            }
            

            return result;
        }

        /// <summary>
        /// Writes one image per entry in RevitElementToBeChangedList that has a target path.
        /// Entries with a null path are ignored, and IDs that do not resolve are only logged.
        /// Elements for which isAbstract returns true are logged instead of rendered. The client is
        /// then told the pictures were saved whatever the outcome of each entry, also when the list
        /// is null.
        /// </summary>
        private void SaveElementPics(UIApplication app)
        {
            if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
                foreach (RevitElementToBeChangedOrShown elToBeChanged in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                {
                    if (elToBeChanged.imageTargetFilePath != null)
                    {
                        // The entry's numeric ID is wrapped in an ElementId and looked up in the
                        // active document through the plugin's GetElement helper.
                        ElementId revitElID = new ElementId(elToBeChanged.ID);
                        Element revitEl = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, revitElID);
                        if (revitEl != null)
                        {
                            if (!isAbstract(revitEl))
                                RevitTCPServerPlugin.CreatePictureFromRevitElement(app, revitEl, elToBeChanged.imageTargetFilePath);
                            else
                                RevitTCPServerPlugin.Log("Element is abtract: " + revitEl.Id.IntegerValue);
                        }
                        else
                            RevitTCPServerPlugin.Log("Element is not existing: " + elToBeChanged.ID);
                    }
                }
            // Sent with code 0 after the loop; isCompleted is set and the command cleared, but
            // isBusy is not touched here.
            RevitTCPServerPlugin.SendMessageToClient("Pics have been saved.", 0);
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.command = null;
        }

        /// <summary>
        /// Fills each default parameter list with the names the plugin can report for that kind of
        /// object. AddRange appends, so each list holds these names once only if it was empty
        /// before the call; a second call would add every name again.
        /// </summary>
        private void InitParamLists()
        {
            string[] roomParams =    { "WIDTH", "LENGTH", "AREA",
                                "HEIGHTABOVECEILING", "HEIGHT","ROOMNAME",
                                "ROOMNUMBER","ROOMCOMMENT","LEVEL", "ROOMUPPERLEVEL", 
                                "ROOMUPPEROFFSET", "ROOMLOWERFFSET", "PERIMETER", "CATEGORY",
                                "ROOMKEY", "TAXABILITY", "DEDUCTION", "OCCUPANCY", "DEPARTMENT",
                                "FINISH_BASE", "FINISH_CEILING", "FINISH_WALL", "FINISH_FLOOR",
                                "FACTOR_TAXABILITY", "PLASTER_DEDUCTION", "DESIGN_OPTION", "PHASE",
                                "DESIGN_OPTION", "OKFFB", "OKRFB", "BUILDING", "AREAOBJECT", "TOUCHING_WALLS",
                                "BBOX_HEIGHT"};
            // Room names cover size, numbering, finishes, taxability and level data, plus the
            // PHASE, DESIGN_OPTION and BUILDING entries found in most lists.
            defaultRoomParams.AddRange(roomParams);

            // Door and window lists match except for their number and comment names; both carry
            // ROOM, TOROOM and FROMROOM plus host references.
            string[] doorParams = { "WIDTH", "HEIGHT" ,"ROOM","TOROOM","FROMROOM",
                                "DOORNUMBER","DOORCOMMENT","LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "HOST_ID", "MAIN_MATERIAL_ID",
                                "BBOX_HEIGHT", "CO_HOST_ID"};
            defaultDoorParams.AddRange(doorParams);

            string[] windowParams = { "WIDTH", "HEIGHT" ,"ROOM","TOROOM","FROMROOM",
                                "WINDOWNUMBER","WINDOWCOMMENT","LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "HOST_ID", "MAIN_MATERIAL_ID",
                                "BBOX_HEIGHT", "CO_HOST_ID"};
            defaultWindowParams.AddRange(windowParams);

            // This equipment list is also the source of furnitureProps in SetFullParams.
            string[] equipmentParams = { "WIDTH", "HEIGHT","ROOM","NUMBER","COMMENT","LEVEL" ,"CATEGORY",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "OBJECT_TYPE", "AREAOBJECT", "HOST_ID", "LEVEL",
                                "MAIN_MATERIAL_ID", "BBOX_HEIGHT", "SUPERCOMPONENTID", "FAMILYNAME", "TYPENAME"};
            defaultEquipmentParams.AddRange(equipmentParams);

            string[] floorParams = { "FLOORELEVATION","FLOORNAME", "FLOORNUMBER"
                                ,"FLOORCOMMENT","LEVEL","FLOORAREA"
                                ,"FLOORTHICKNESS","PHASE", "DESIGN_OPTION", "BUILDING", "MAIN_MATERIAL_ID", "FLOOR_TYPE_ID",
                                "BBOX_HEIGHT"};
            defaultFloorParams.AddRange(floorParams);

            string[] levelParams = { "LEVELELEVATION", "LEVELNAME", 
                                "PHASE", "DESIGN_OPTION", "BUILDING", "IS_BUILDING_STOREY"};
            defaultLevelParams.AddRange(levelParams);

            string[] stairParams = {  "RISERCOUNT", "RISER", "TREAD", 
                                "STAIRNUMBER", "STAIRCOMMENT", "LEVEL", 
                                "PHASE", "DESIGN_OPTION", "BUILDING", "MAIN_MATERIAL_ID", "BBOX_HEIGHT"};
            defaultStairParams.AddRange(stairParams);

            string[] roofParams = { "ROOFNAME", "ROOFNUMBER", "ROOFCOMMENT", "LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "MAIN_MATERIAL_ID", "ROOF_TYPE_ID", "BBOX_HEIGHT"};
            defaultRoofParams.AddRange(roofParams);

            // The wall list is the largest; it adds end types, neighbours, end angles, offsets and
            // profile checks on top of the shared entries.
            string[] wallParams = { "WIDTH", "LENGTH", "HEIGHT", "RADIUS",
                                "WALLNUMBER", "WALLCOMMENT", "LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING",
                                "ENDING_TYPE_1", "ENDING_TYPE_2", 
                                "NEIGHBOURS_AT_ENDS", "NEIGHBOURS_AT_THE_SIDES", "LOWER_LEVEL", "UPPER_LEVEL", "WALL_TYPE_ID", "MAIN_MATERIAL_ID", "END_ANGLE_1", "END_ANGLE_2", "END_ANGLE_NEIGHBOR_1", "END_ANGLE_NEIGHBOR_2",
                                "BBOX_HEIGHT", "ISGABLEWALL", "NET_LENGTH", "CO_WALLS",
                                "WALL_BASE_OFFSET", "WALL_TOP_OFFSET","CONSTRUCTION_AREA",
                                "ISPROFILEDWALL"};
            defaultWallParams.AddRange(wallParams);

            // Face walls and custom walls share the same names in the same order.
            string[] faceWallParams = {  "WIDTH",  
                                "WALLNUMBER", "WALLCOMMENT", "LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "LOWER_LEVEL", "UPPER_LEVEL", "WALL_TYPE_ID", "MAIN_MATERIAL_ID", 
                                "BBOX_HEIGHT"};
            defaultFaceWallParams.AddRange(faceWallParams);

            string[] customWallParams = {  "WIDTH",  
                                "WALLNUMBER", "WALLCOMMENT", "LEVEL",
                                "PHASE", "DESIGN_OPTION", "BUILDING", "LOWER_LEVEL", "UPPER_LEVEL", "WALL_TYPE_ID", "MAIN_MATERIAL_ID",
                                "BBOX_HEIGHT"};
            defaultCustomWallParams.AddRange(customWallParams);

            string[] phaseParams = { "NAME", "BUILDING" };
            defaultPhaseParams.AddRange(phaseParams);

            string[] designOptionParams = { "NAME", "BUILDING", "IS_PRIMARY", "GROUP_NAME" };
            defaultDesignOptionParams.AddRange(designOptionParams);

            // Project names describe the document itself and are used for the single
            // REVITDBPROJECT object.
            string[] projectParams = { "CLIENTNAME", "ADDRESS", "DATUM", "LATITUDE", "LONGITUDE",
                                "NAME", "NUMBER", "STATUS", "ISMETRIC", "BUILDING"};
            defaultProjectParams.AddRange(projectParams);

            string[] areaParams = { "AREA", "PERIMETER", "AREANAME", "AREANUMBER", "AREACOMMENT",
                               "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING", "ROOM"};
            defaultAreaParams.AddRange(areaParams);

            string[] customParams = { "NAME", "NUMBER", "FREECOMMENT", "HOST_ID", "LEVEL", "MAIN_MATERIAL_ID", "BBOX_HEIGHT"};
            defaultCustomParams.AddRange(customParams);

            string[] materialParams = { "NAME", "NUMBER", "COMMENT"};
            defaultMaterialParams.AddRange(materialParams);

            string[] mepRoomParams = { "NAME", "NUMBER", "COMMENT", "AREA", "BBOX_HEIGHT"};
            defaultMEPRoomParams.AddRange(mepRoomParams);

            // One list serves all three MEP system groups: air, pipe and circuit.
            string[] mepSystemParams = { "NAME", "COMMENT"};
            defaultMEPSystemParams.AddRange(mepSystemParams);

            // Mullion, facade element and curtain system lists back the REVITDBMULLION,
            // REVITDBFACADEELEMENT and REVITDBFACADE groups in GetMaximumParams.
            string[] mullionParams = { "NAME", "NUMBER", "COMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING", "LENGTH", "HOST_ID", "HOST_TYPE", "MAIN_MATERIAL_ID", "MULLION_ANGLE", "BBOX_HEIGHT"};
            defaultMullionParams.AddRange(mullionParams);

            string[] facadeElementParams = { "NAME", "NUMBER", "COMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING", "HEIGHT", "WIDTH", "AREA", "VOLUME", "CATEGORY", "HOST_ID", "HOST_TYPE", "MAIN_MATERIAL_ID", "BBOX_HEIGHT"};
            defaultFacadeElementParams.AddRange(facadeElementParams);

            string[] curtainSystemParams = { "NAME", "NUMBER", "COMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING", "MAIN_MATERIAL_ID", "BBOX_HEIGHT"};
            defaultCurtainSystemParams.AddRange(curtainSystemParams);
        }

        /// <summary>
        /// Creates a group named groupName whose ParametersToGetList has one ParameterToGet per
        /// name, in list order. For example, the two names NAME and COMMENT give a two-entry array.
        /// An empty list yields a zero-length array.
        /// </summary>
        private CADParamGroup GetCADParamGroup(string groupName, ref List<string> paramNames)
        {
            CADParamGroup result = new CADParamGroup(groupName);
            List<ParameterToGet> ptgList = new List<ParameterToGet>();
            foreach (string p in paramNames)
            {
                ptgList.Add(new ParameterToGet(p));
            }
            result.ParametersToGetList = new ParameterToGet[ptgList.Count];
            result.ParametersToGetList = ptgList.ToArray();

            return result;
        }

        /// <summary>
        /// Returns 24 groups, one per default list, with the names InitParamLists placed in them.
        /// The three MEP system groups are each built from defaultMEPSystemParams. REVITDBCOMMON,
        /// REVITDBMULLION, REVITDBFACADEELEMENT and REVITDBFACADE appear here but have no case in
        /// the GetElementsByTypeAndLevel switch.
        /// </summary>
        private List<CADParamGroup> GetMaximumParams()
        {
            List<CADParamGroup> result = new List<CADParamGroup>();

            // Group names here must match the strings tested in GetElementsByTypeAndLevel for
            // those groups to collect elements.
            result.Add(GetCADParamGroup("REVITDBROOM", ref defaultRoomParams));
            result.Add(GetCADParamGroup("REVITDBDOOR", ref defaultDoorParams));
            result.Add(GetCADParamGroup("REVITDBWINDOW", ref defaultWindowParams));
            result.Add(GetCADParamGroup("REVITDBEQUIPMENT", ref defaultEquipmentParams));
            result.Add(GetCADParamGroup("REVITDBFLOOR", ref defaultFloorParams));
            result.Add(GetCADParamGroup("REVITDBLEVEL", ref defaultLevelParams));
            result.Add(GetCADParamGroup("REVITDBSTAIR", ref defaultStairParams));
            result.Add(GetCADParamGroup("REVITDBROOF", ref defaultRoofParams));
            result.Add(GetCADParamGroup("REVITDBWALL", ref defaultWallParams));
            result.Add(GetCADParamGroup("REVITDBFACEWALL", ref defaultFaceWallParams));
            result.Add(GetCADParamGroup("REVITDBCUSTOMWALL", ref defaultCustomWallParams));

            result.Add(GetCADParamGroup("REVITDBPHASE", ref defaultPhaseParams));
            result.Add(GetCADParamGroup("REVITDBDESIGNOPTION", ref defaultDesignOptionParams));
            result.Add(GetCADParamGroup("REVITDBPROJECT", ref defaultProjectParams));
            result.Add(GetCADParamGroup("REVITDBAREA", ref defaultAreaParams));
            result.Add(GetCADParamGroup("REVITDBCOMMON", ref defaultCustomParams));
            result.Add(GetCADParamGroup("REVITDBMATERIAL", ref defaultMaterialParams));
            result.Add(GetCADParamGroup("REVITDBMEPROOM", ref defaultMEPRoomParams));
            result.Add(GetCADParamGroup("REVITDBMEPAIRSYSTEM", ref defaultMEPSystemParams));
            result.Add(GetCADParamGroup("REVITDBMEPPIPESYSTEM", ref defaultMEPSystemParams));
            result.Add(GetCADParamGroup("REVITDBMEPCIRCUIT", ref defaultMEPSystemParams));
            result.Add(GetCADParamGroup("REVITDBMULLION", ref defaultMullionParams));
            result.Add(GetCADParamGroup("REVITDBFACADEELEMENT", ref defaultFacadeElementParams));
            result.Add(GetCADParamGroup("REVITDBFACADE", ref defaultCurtainSystemParams));

            return result;
        }

        /// <summary>
        /// Sets every *Props list to a new List copied from its default list, so later edits to a
        /// *Props list leave the defaults unchanged. The three MEP system prop lists each get their
        /// own copy of defaultMEPSystemParams. Content is only there if InitParamLists ran first.
        /// </summary>
        private void SetFullParams()
        {
            RevitTCPServerPlugin.Log("Set full parameters");
            roomProps = new List<string>(defaultRoomParams);
            doorProps = new List<string>(defaultDoorParams);
            windowProps = new List<string>(defaultWindowParams);
            // furnitureProps takes the equipment defaults; no separate furniture default list
            // exists here.
            furnitureProps = new List<string>(defaultEquipmentParams);
            floorProps = new List<string>(defaultFloorParams);
            levelProps = new List<string>(defaultLevelParams);
            stairsProps = new List<string>(defaultStairParams);
            roofProps = new List<string>(defaultRoofParams);
            wallProps = new List<string>(defaultWallParams);
            faceWallProps = new List<string>(defaultFaceWallParams);
            customWallProps = new List<string>(defaultCustomWallParams);
            phaseProps = new List<string>(defaultPhaseParams);
            designOptionProps = new List<string>(defaultDesignOptionParams);
            projectProps = new List<string>(defaultProjectParams);
            areaProps = new List<string>(defaultAreaParams);
            customProps = new List<string>(defaultCustomParams);
            materialProps = new List<string>(defaultMaterialParams);
            mepRoomProps = new List<string>(defaultMEPRoomParams);
            mepSystemProps = new List<string>(defaultMEPSystemParams);
            mepSystemProps2 = new List<string>(defaultMEPSystemParams);
            mepSystemProps3 = new List<string>(defaultMEPSystemParams);
            mullionProps = new List<string>(defaultMullionParams);
            facadeElementProps = new List<string>(defaultFacadeElementParams);
            curtainSystemProps = new List<string>(defaultCurtainSystemParams);
        }        
    }
}
