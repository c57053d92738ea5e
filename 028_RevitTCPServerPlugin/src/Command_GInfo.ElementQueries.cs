/*
 * Answers client requests that arrive through the shared static RevitTCPServerPlugin.command and
 * writes each answer into RevitTCPServerPlugin.result, reading the model from the active document
 * of m_revit. The two room queries build a tree with the project record at the root, one branch
 * per room, and the elements found for that room as children. The other methods check whether IDs
 * exist, export pictures, let the user pick elements by rectangle, or export every element of each
 * requested group with default fields. Each method reads command before it clears it, fills result
 * before it sets isCompleted, and then resets isBusy and command so the next request can run.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using log4net;
using RevitObjects;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Builds a project-to-room-to-element hierarchy for the windows and doors of each room.
        /// The client's ID list limits which rooms are used; a null list means all rooms in the
        /// document. The window/door list and the phases are collected once before the loop and
        /// passed by ref to GetElementsByToRoom for every room, so the document is not collected
        /// again per room.
        /// </summary>
        private void GetWindowsAndDoorsByRoom(UIApplication app)
        {
            try
            {
                Document doc = m_revit.ActiveUIDocument.Document;
                UIDocument uidoc = m_revit.ActiveUIDocument;


                // Collected once here and shared by reference with every per-room query below.
                List<FamilyInstance> fenstertuerenliste = GetWindowsAndDoors(doc);

                List<Element> roomlist = new List<Element>();


                // IDs that no longer resolve are dropped; for example three requested IDs with one
                // deleted element give two entries in roomlist.
                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
                {
                    foreach (RevitObjects.RevitElementToBeChangedOrShown e in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                    {
                        // The client sends plain integer IDs, so each one is wrapped in an
                        // ElementId before the lookup.
                        ElementId idlevel = new ElementId(e.ID);
                        Element lc = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, idlevel);
                        if (lc != null)
                        {
                            roomlist.Add(lc);
                        }
                    }
                } else
                {
                    // Without an ID list, every room returned by GetRooms is used in place of the
                    // empty list.
                    roomlist = RevitTCPServerPlugin.GetRooms(doc);
                }




                // The root record describes the document itself, with the fields listed in
                // projectProps.
                GInfoCADObject gRevitProject = GetGInfoCADObjectFromRevitElement(doc, ref projectProps);
                List<GInfoCADObject> roomgListe = new List<GInfoCADObject>();
                // Phases are read once and handed to every per-room query.
                List<Phase> phases = RevitTCPServerPlugin.GetPhases(doc);
       
                foreach (Element ele in roomlist)
                {
                    // Resolved IDs may belong to any kind of element; only rooms become branches,
                    // and all other elements are skipped without notice.
                    if (ele is Autodesk.Revit.DB.Architecture.Room)
                    {
                        // The room's own record comes from GetBranchByElementId; its children are
                        // replaced below only when elements are found for the room.
                        GInfoCADObject gRoom = GetBranchByElementId(app, ele.Id.IntegerValue);

                        Autodesk.Revit.DB.Architecture.Room r = ele as Autodesk.Revit.DB.Architecture.Room;

                        // Returns the elements that GetElementsByToRoom matches to this room from
                        // the shared window/door list.
                        List<Element> eleByRoom = GetElementsByToRoom(doc, r, ref fenstertuerenliste, ref phases);

                        
                        // A room with no matched elements is still added, keeping the children
                        // that GetBranchByElementId gave it.
                        if (eleByRoom.Count > 0)
                        {
                            List<GInfoCADObject> gList = new List<GInfoCADObject>();
                            foreach (Element elb in eleByRoom)
                            {
                                // Each matched element gets its own record, built by its integer
                                // ID in the same way as the room.
                                GInfoCADObject childCADObject = GetBranchByElementId(app, elb.Id.IntegerValue);
                                gList.Add(childCADObject);
                            }
                            if (gList.Count > 0)
                            {
                                gRoom.children = new GInfoCADObject[gList.Count];
                                gRoom.children = gList.ToArray();
                            }
                        }
                        roomgListe.Add(gRoom);
                    }
                }
                // With no rooms, the project record keeps the children it was built with.
                if (roomgListe.Count > 0)
                {
                    gRevitProject.children = new GInfoCADObject[roomgListe.Count];
                    gRevitProject.children = roomgListe.ToArray();
                }

                // The result always carries exactly one top-level entry, the project record
                // holding the rooms.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Hierarchisierte Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[1];
                RevitTCPServerPlugin.result.GInfoTypenList[0] = gRevitProject;
                // isCompleted is set only after result is fully filled, then the shared busy state
                // and the handled command are cleared.
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;



            }
            catch (Exception e)
            {
                // Any failure is logged, sent to the client with code -1 along with the stack
                // trace and inner exception, and the shared state is reset just as on success.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;

            }
        }

        //Prüft der Status -1 = nicht geladen 1 = geladen
        private void GetElementStatus(UIApplication app)
        {
            // Reports, for each requested ID, whether an element with that ID exists in the active
            // document. For example, IDs 100 and 200 with only 100 present give the pairs (100, 1)
            // and (200, -1).
            try
            {
                Document doc = m_revit.ActiveUIDocument.Document;
                UIDocument uidoc = m_revit.ActiveUIDocument;

                

                List<GInfoCADStatus> ginfoCADStatusList = new List<GInfoCADStatus>();

                // A null ID list produces an answer with no status list at all.
                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
                {
                    foreach (RevitObjects.RevitElementToBeChangedOrShown e in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                    {
                        ElementId idlevel = new ElementId(e.ID);
                        Element lc = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, idlevel);
                        // Every requested ID gets an entry; the status starts at -1 and becomes 1
                        // only when the lookup returns an element.
                        GInfoCADStatus cs = new GInfoCADStatus(e.ID, -1);
                        if (lc != null)
                        {
                            cs.cadStatus = 1;
                        }
                        ginfoCADStatusList.Add(cs); 
                    }
                }


                
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Test auf Vorhandensein von Elementen", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                // The status list on result stays unset when nothing was requested.
                if (ginfoCADStatusList.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoCADStatusList = new GInfoCADStatus[ginfoCADStatusList.Count];
                    RevitTCPServerPlugin.result.GInfoCADStatusList = ginfoCADStatusList.ToArray();
                }

                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
                


            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;

            }
        }

        /// <summary>
        /// Builds the same project-to-room hierarchy as the window/door query, but the children of
        /// each room come from GetElementsByRoom instead of a shared window/door list.
        /// </summary>
        private void GetInventoryByRoom(UIApplication app)
        {
            try
            {
                Document doc = m_revit.ActiveUIDocument.Document;
                UIDocument uidoc = m_revit.ActiveUIDocument;

                List<Autodesk.Revit.DB.Architecture.Room> roomlist = new List<Autodesk.Revit.DB.Architecture.Room>();


                if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
                {
                    foreach (RevitObjects.RevitElementToBeChangedOrShown e in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                    {
                        ElementId idlevel = new ElementId(e.ID);
                        // The cast yields null for elements that are not rooms, so those IDs are
                        // dropped here along with IDs that do not resolve.
                        Autodesk.Revit.DB.Architecture.Room lc = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, idlevel) as Autodesk.Revit.DB.Architecture.Room;
                        if (lc != null)
                        {
                            roomlist.Add(lc);
                        }
                    }
                }
                else
                {
                    // Without an ID list, all rooms come from the GetRooms overload with the extra
                    // true argument.
                    roomlist = RevitTCPServerPlugin.GetRooms(doc, true);
                }

                GInfoCADObject gRevitProject = GetGInfoCADObjectFromRevitElement(doc, ref projectProps);
                List<GInfoCADObject> roomgListe = new List<GInfoCADObject>();


                foreach (Autodesk.Revit.DB.Architecture.Room r in roomlist)
                {

                    // Every room in roomlist produces a branch, whether or not elements are found
                    // for it.
                    GInfoCADObject gRoom = GetBranchByElementId(app, r.Id.IntegerValue);

                    Autodesk.Revit.DB.Architecture.Room lrr = r as Autodesk.Revit.DB.Architecture.Room;

                    // Elements are looked up separately for each room, with no shared list passed
                    // in.
                    List<Element> eleByRoom = GetElementsByRoom(doc, lrr);


                    if (eleByRoom.Count > 0)
                    {
                        List<GInfoCADObject> gList = new List<GInfoCADObject>();
                        foreach (Element elb in eleByRoom)
                        {
                            GInfoCADObject childCADObject = GetBranchByElementId(app, elb.Id.IntegerValue);
                            gList.Add(childCADObject);
                        }
                        if (gList.Count > 0)
                        {
                            gRoom.children = new GInfoCADObject[gList.Count];
                            gRoom.children = gList.ToArray();
                        }
                    }
                    roomgListe.Add(gRoom);
                    
                }
                // The project record gets room children only when at least one room was found.
                if (roomgListe.Count > 0)
                {
                    gRevitProject.children = new GInfoCADObject[roomgListe.Count];
                    gRevitProject.children = roomgListe.ToArray();
                }

                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Hierarchisierte Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[1];
                RevitTCPServerPlugin.result.GInfoTypenList[0] = gRevitProject;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;



            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;

            }
        }

        /// <summary>
        /// Lets the user drag a rectangle in the active floor plan and returns one minimal record
        /// per picked element. Other view types are refused with message code 14, and an empty pick
        /// with message code 7.
        /// </summary>
        private void GetElementsByRectangularSelection(UIApplication app)
        {
            try
            {
                Document doc = m_revit.ActiveUIDocument.Document;
                UIDocument uidoc = m_revit.ActiveUIDocument;

                // The pick is only offered in floor plan views; the ViewPlan cast below relies on
                // this check.
                if (doc.ActiveView.ViewType == ViewType.FloorPlan)
                {
                    Autodesk.Revit.DB.ViewPlan currentView = doc.ActiveView as Autodesk.Revit.DB.ViewPlan;

                    Autodesk.Revit.DB.Level currentLevel = currentView.GenLevel;

                    List<Element> elements = new List<Element>();


                    // Blocks until the user finishes the rectangle; if the user cancels, Revit
                    // throws and the catch block below reports the exception to the client.
                    elements.AddRange(uidoc.Selection.PickElementsByRectangle(RTCPS.pleaseSelectItems));

                    if (elements.Count > 0)
                    {



                        // This overload takes the document path as its last argument, so filePath
                        // is not set separately as in the other methods.
                        RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0, app.ActiveUIDocument.Document.PathName);
                        List<GInfoCADObject> gList = new List<GInfoCADObject>();
                        foreach (Element ele in elements)
                        {
                            // Picked IDs are appended to m_selectedElementIDs, which is not
                            // cleared here, so IDs from earlier picks stay in it.
                            m_selectedElementIDs.Add(ele.Id.IntegerValue);
                            // Every picked element is typed as equipment, whatever its real
                            // category, and carries only handle, GUID, name and group; no
                            // parameter fields are filled.
                            GInfoCADObject gr = new GInfoCADObject("REVITDBEQUIPMENT");
                            gr.cadGUID = ele.UniqueId;
                            gr.cadHandle = ele.Id.IntegerValue;
                            gr.objectName = ele.Name;
                            gr.typenGruppe = "Ausstattung";
                            gr.typenGruppe_en = "Equipment";
                            gList.Add(gr);
                        }
                        RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[gList.Count];
                        RevitTCPServerPlugin.result.GInfoTypenList = gList.ToArray();
                        RevitTCPServerPlugin.isCompleted = true;
                        RevitTCPServerPlugin.command = null;
                        RevitTCPServerPlugin.isBusy = false;
                    }
                    else
                    {
                        // Code 7 tells the client that the rectangle contained no elements.
                        RevitTCPServerPlugin.SendMessageToClient("Kein Element gewählt.", 7);
                        RevitTCPServerPlugin.result.IsCompleted = true;
                        RevitTCPServerPlugin.isCompleted = true;
                        RevitTCPServerPlugin.isBusy = false;
                        RevitTCPServerPlugin.command = null;
                    }



                }
                else
                {
                    RevitTCPServerPlugin.SendMessageToClient("Bitte zu einem Grundriss wechseln.", 14);
                    RevitTCPServerPlugin.result.IsCompleted = true;
                    RevitTCPServerPlugin.isCompleted = true;
                    RevitTCPServerPlugin.isBusy = false;
                    RevitTCPServerPlugin.command = null;
                }




            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;

            }
        }

        /// <summary>
        /// Exports picture data for the requested elements, one PicData per ID that resolves. The
        /// result is created first, so the answer still exists when no entry qualifies.
        /// </summary>
        private void GetElementPicData(UIApplication app)
        {
            RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Bild-Daten als Base64-Strings ausgeben", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
            RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
            List<PicData> picDataList = new List<PicData>();

            if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
            {
                foreach (RevitObjects.RevitElementToBeChangedOrShown e in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                {
                    // Entries without a target file path are skipped, so they get no PicData.
                    if (e.imageTargetFilePath != null)
                    {
                        ElementId id = new ElementId(e.ID);
                        Element selectedElement = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, id);
                        if (selectedElement != null)
                        {
                            // The project-info element stands for the document, so the picture is
                            // taken from the document instead of from a single element.
                            if (selectedElement is ProjectInfo)
                            {
                                string picData = RevitTCPServerPlugin.GetPictureDataFromRevitDocument(app, e.imageTargetFilePath);
                                picDataList.Add(new PicData(e.ID, picData));
                            }
                            else if (!(selectedElement is Level) && !(selectedElement is Autodesk.Revit.DB.Phase) && !(selectedElement is DesignOption))
                            {
                                // Levels, phases and design options get no picture; every other
                                // resolved element is passed to GetPictureDataFromRevitElement
                                // with its target path.
                                string picData = RevitTCPServerPlugin.GetPictureDataFromRevitElement(app, selectedElement, e.imageTargetFilePath);
                                picDataList.Add(new PicData(e.ID, picData));
                            }
                        }
                    }
                }
            }



            // PicsDataList stays unset when no picture was produced.
            if (picDataList.Count > 0)
            {
                RevitTCPServerPlugin.result.PicsDataList = new PicsData();
                RevitTCPServerPlugin.result.PicsDataList.picDatas = new PicData[picDataList.Count];
                RevitTCPServerPlugin.result.PicsDataList.picDatas = picDataList.ToArray();
            }

            // Unlike the other methods, this one also sets result.IsCompleted on the success path.
            RevitTCPServerPlugin.result.IsCompleted = true;
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.command = null;
            RevitTCPServerPlugin.isBusy = false;

        }


        //Revit Datenausgabe
        private void GetElementsByType(UIApplication app)
        {
            // Exports every element of each requested group, with default fields, in the order the
            // groups are listed. i keeps the value -10 and is only passed to the equipment
            // collector.
            int i = -10;
            List<GInfoCADObject> ginfoCadObjectList = new List<GInfoCADObject>();
            // Reset for each group and set to true only for design options, then passed on to the
            // record builder.
            bool openRevitFile = false;

            // Records from all groups go into one flat list; with no group list, the result below
            // has no entries.
            if (RevitTCPServerPlugin.command.CADParamGroupList != null)
            {
                foreach (CADParamGroup cadParamGroup in RevitTCPServerPlugin.command.CADParamGroupList)
                {
                    // The project group is built straight from the document and is not passed
                    // through the element builder.
                    if (cadParamGroup.cadObjectName == "REVITDBPROJECT")
                    {
                        ginfoCadObjectList.Add(GetGInfoCADObjectFromRevitElement(m_revit.ActiveUIDocument.Document, ref projectProps));
                    }
                    else
                    {
                        List<Element> ginfoElements = new List<Element>();
                        openRevitFile = false;
                        // Shows which group is being collected while the export runs.
                        RevitTCPServerPlugin.SetStatusText(String.Format("CAD Group: {0}", cadParamGroup.cadObjectName));
                        // Group names not listed here, and REVITDBCOMMON, leave ginfoElements
                        // empty, so the builder below is called with an empty list.
                        switch (cadParamGroup.cadObjectName)
                        {
                            case "REVITDBEQUIPMENT":
                                // Equipment is collected by a helper that, judging by its name,
                                // leaves out types, windows and doors.
                                ginfoElements.AddRange(GetElementsNotTypesNotWindowsOrDoors(app.ActiveUIDocument.Document, i));

                                break;
                            case "REVITDBWINDOW":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Windows));
                                break;
                            case "REVITDBDOOR":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Doors));
                                break;
                            case "REVITDBFLOOR":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Floors));
                                break;
                            case "REVITDBLEVEL":
                                // Levels come from GetLevelElements, which takes no document
                                // argument.
                                ginfoElements.AddRange(GetLevelElements());
                                break;
                            case "REVITDBSTAIR":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Stairs));
                                break;
                            case "REVITDBROOF":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Roofs));
                                break;
                            case "REVITDBROOM":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Rooms));
                                break;
                            case "REVITDBWALL":
                                // The three wall groups share one category; the generic argument
                                // keeps only elements of that class (Wall here, FaceWall and
                                // FamilyInstance below), so each wall goes to one group.
                                ginfoElements.AddRange(GetElementsNotTypes<Wall>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls));
                                break;
                            case "REVITDBFACEWALL":
                                ginfoElements.AddRange(GetElementsNotTypes<FaceWall>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls));
                                break;
                            case "REVITDBCUSTOMWALL":
                                ginfoElements.AddRange(GetElementsNotTypes<FamilyInstance>(app.ActiveUIDocument.Document, BuiltInCategory.OST_Walls));
                                break;
                            case "REVITDBPHASE":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Phases));
                                break;
                            case "REVITDBDESIGNOPTION":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_DesignOptions));
                                openRevitFile = true;
                                break;
                            case "REVITDBAREA":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_Areas));
                                break;
                            case "REVITDBMEPROOM":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_MEPSpaces));
                                break;
                            case "REVITDBMEPAIRSYSTEM":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_DuctSystem));
                                break;
                            case "REVITDBMEPPIPESYSTEM":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_PipingSystem));
                                break;
                            case "REVITDBMEPCIRCUIT":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_ElectricalCircuit));
                                break;
                            case "REVITDBMATERIAL":
                                // Materials come from their own collector instead of a category
                                // query.
                                ginfoElements.AddRange(GetMaterials(app.ActiveUIDocument.Document));
                                break;
                            case "REVITDBFACADE":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_CurtaSystem));
                                break;
                            case "REVITDBMULLION":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_CurtainWallMullions));
                                break;
                            case "REVITDBFACADEELEMENT":
                                ginfoElements.AddRange(GetElementsNotTypes(app.ActiveUIDocument.Document, BuiltInCategory.OST_CurtainWallPanels));
                                break;
                            case "REVITDBCOMMON":
                                break;
                        }
                        // A failure in one group is only logged; the records of that group are
                        // lost, and the remaining groups are still exported.
                        try
                        {
                            ginfoCadObjectList.AddRange(GetGInfoCADObjectsFromRevitElementsWithDefaultParams(app, ref ginfoElements, false, openRevitFile));
                        }
                        catch (Exception ex)
                        {
                            RevitTCPServerPlugin.Log("Error", ex);
                        }
                    }
                }
            }

            // The result is built after all groups, even when no group produced records.
            try
            {
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.Log("Elements found: " + ginfoCadObjectList.Count);

                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                // GInfoTypenList stays unset when no records were built.
                if (ginfoCadObjectList.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoTypenList = new RevitObjects.GInfoCADObject[ginfoCadObjectList.Count];
                    RevitTCPServerPlugin.result.GInfoTypenList = ginfoCadObjectList.ToArray();
                }

                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception e)
            {
                // Errors while assembling the answer are reported to the client with code -1, and
                // the shared state is reset as on success.
                RevitTCPServerPlugin.Log("Error", e);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + e.StackTrace + ", " + e.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }
    }
}
