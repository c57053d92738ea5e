/*
 * Runs the view-related requests that arrive through the shared static
 * RevitTCPServerPlugin.command and answers them through RevitTCPServerPlugin.result. The
 * UIApplication overload of Execute sets isBusy and clears isCompleted, switches on the command
 * text to one handler, then marks the result complete and releases the busy flag. Each handler
 * finds its target document by comparing full paths with command.filePath, does its work, and
 * publishes its own result while clearing command and isBusy. The image export duplicates each
 * view plan that holds rooms and draws one filled region per room. It then shows one region at a
 * time to write one image per room and deletes the duplicates, all in one transaction group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using RevitObjects;
using System.IO;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    [Transaction(TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    public class Command_ExportView : Autodesk.Revit.UI.IExternalCommand
    {
        private UIApplication m_revit;
        /// <summary>
        /// The interface entry point does no work and always reports success; the requests are
        /// carried out by the UIApplication overload below.
        /// </summary>
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            return Autodesk.Revit.UI.Result.Succeeded;
        }

        /// <summary>
        /// The flags written here are shared state with the rest of the plugin: isBusy is raised
        /// before any handler runs and lowered on both the success and the error path, and
        /// isCompleted is cleared first and set last.
        /// </summary>
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.UIApplication revit)
        {
            RevitTCPServerPlugin.Log("Executing Command_ExportView");
            RevitTCPServerPlugin.isBusy = true;

            m_revit = revit;

            RevitTCPServerPlugin.isCompleted = false;

            int defaultPicSize = 3000;
            try
            {
                // With no pending command no handler runs and the default reply below is
                // published.
                if (RevitTCPServerPlugin.command != null)
                {
                    // Matching is exact and case-sensitive; unknown text reaches the default
                    // branch and runs nothing.
                    switch (RevitTCPServerPlugin.command.text)
                    {
                        case "SET_THIN_LINES":
                            SetThinLines();
                            RevitTCPServerPlugin.command = null;
                            break;
                        case "GET_THIN_LINES":
                            GetThinLines();
                            RevitTCPServerPlugin.command = null;
                            break;
                        case "SET_VIEW_PLAN":
                            SetViewPlan();
                            RevitTCPServerPlugin.command = null;
                            break;
                        case "GET_VIEW_PLANS_WITH_ROOMS":
                            GetViewPlansWithRooms();
                            RevitTCPServerPlugin.command = null;
                            break;
                        case "EXPORT_ROOMPLAN":
                            ExportViewPlanImages();
                            RevitTCPServerPlugin.command = null;
                            break;
                        default:
                            break;
                    }
                }
                // Cleared unconditionally, so an unknown or unhandled command is not left pending
                // after this call.
                RevitTCPServerPlugin.command = null;

                // The handlers answer with their own data; this reply stands only where none did.
                if (RevitTCPServerPlugin.result == null)
                    RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "Export action has been performed", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                // Completion is marked on whatever result is current, which is either the
                // handler's own reply or the default one.
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                // On an uncaught error the client gets the message "Fehler" with code -1, the
                // command is dropped and the flags are released, so the plugin is not left busy.
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Fehler", -1);
                RevitTCPServerPlugin.command = null;
                if (RevitTCPServerPlugin.result != null)
                {
                    RevitTCPServerPlugin.result.IsCompleted = true;
                }
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                return Result.Failed;
            }
        }

        /// <summary>
        /// Switches the UI to a requested view. Lookup or view-change errors are only logged, and
        /// the second block still publishes a REVIT_INFO reply, so the client gets the same answer
        /// whether or not the view changed.
        /// </summary>
        private void SetViewPlan()
        {
            List<GInfoCADObject> gInfoTypenList = new List<GInfoCADObject>();
            try
            {
                Document doc = null;
                foreach (Document tempDoc in m_revit.Application.Documents)
                {
                    // Unsaved documents (empty PathName) are skipped, and both paths go through
                    // Path.GetFullPath with ignoreCase true; for example, "C:\A\b.rvt" and
                    // "c:\a\..\a\B.RVT" match.
                    if (tempDoc.PathName != null && tempDoc.PathName != "" && String.Compare(Path.GetFullPath(tempDoc.PathName), Path.GetFullPath(RevitTCPServerPlugin.command.filePath), true) == 0)
                    {
                        doc = tempDoc;
                        break;
                    }
                }
                if (doc != null)
                {
                    View targetView = null;

                    // The first requested ID that resolves to a View wins; later IDs and IDs of
                    // non-view elements are ignored.
                    if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                    {
                        foreach (RevitObjects.RevitElementToBeChangedOrShown revitElementToBeChanged in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                        {
                            View targetViewFromRequest = RevitTCPServerPlugin.GetElement(doc, new ElementId(revitElementToBeChanged.ID)) as View;
                            if (targetViewFromRequest != null)
                            {
                                targetView = targetViewFromRequest;
                                break;
                            }
                        }
                    }
                    if (targetView != null)
                    {
                        // A UIDocument is built over the matched document, which need not be the
                        // active one, and RequestViewChange is asked to show the view.
                        UIDocument uIDocument = new UIDocument(doc);
                        uIDocument.RequestViewChange(targetView);
                    }
                }
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
            }

            // Runs even when the lookup above failed, so a reply is always prepared.
            try
            {
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "Export action has been performed", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }

        /// <summary>
        /// The on/off flag travels in the imageTargetFilePath field: "TRUE" in any letter case
        /// turns thin lines on, and anything else, including null, turns them off; for example,
        /// "true" gives on and "yes" gives off.
        /// </summary>
        private void SetThinLines()
        {
            bool isOn = false;
            if(RevitTCPServerPlugin.command.imageTargetFilePath != null && RevitTCPServerPlugin.command.imageTargetFilePath.ToUpper() == "TRUE")
            {
                isOn = true;
            }
            // Called outside any try block, so a failure here propagates to Execute's catch, which
            // sends "Fehler" to the client.
            RevitTCPServerPlugin.SetThinLines(isOn);

            try
            {
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "Export action has been performed", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }

        /// <summary>
        /// Reports the thin-lines state as a single GInfoCADObject with ID 10 whose third field
        /// holds "TRUE" or "FALSE", packed into a REVIT_OUTPUT reply.
        /// </summary>
        private void GetThinLines()
        {
            List<GInfoCADObject> gInfoTypenList = new List<GInfoCADObject>();
            try
            {
                // If this throws, the list stays empty and the reply carries no GInfoTypenList
                // entries.
                bool isOn = RevitTCPServerPlugin.IsThinLines();
                GInfoCADObject gInfoCADObject = new GInfoCADObject(10, "x", isOn.ToString().ToUpper(), "Freies Objekt", "Custom Object", "x");
                gInfoTypenList.Add(gInfoCADObject);
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
            }

            try
            {
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.Log("Elements found: " + gInfoTypenList.Count);
                // The path comes from the active document, not from command.filePath.
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                // The array is set only for a non-empty list; otherwise GInfoTypenList keeps
                // whatever the RevitObjects constructor gave it.
                if (gInfoTypenList.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[gInfoTypenList.Count];
                    RevitTCPServerPlugin.result.GInfoTypenList = gInfoTypenList.ToArray();
                }
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }

        /// <summary>
        /// Lists the view plans that show the requested rooms. The rooms are the requested IDs that
        /// resolve to rooms, or else the rooms that GetRooms(doc, true) returns. Each plan with at
        /// least one room becomes one GInfoCADObject carrying its integer ID, UniqueId and name.
        /// </summary>
        private void GetViewPlansWithRooms() { 
            List<GInfoCADObject> gInfoTypenList = new List<GInfoCADObject>();
            try
            {
                Document doc = null;
                foreach (Document tempDoc in m_revit.Application.Documents)
                {
                    if (tempDoc.PathName != null && tempDoc.PathName != "" && String.Compare(Path.GetFullPath(tempDoc.PathName), Path.GetFullPath(RevitTCPServerPlugin.command.filePath), true) == 0)
                    {
                        doc = tempDoc;
                        break;
                    }
                }
                if (doc != null)
                {
                    List<Autodesk.Revit.DB.Architecture.Room> targetRooms = new List<Autodesk.Revit.DB.Architecture.Room>();

                    if(RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                    {
                        foreach (RevitObjects.RevitElementToBeChangedOrShown revitElementToBeChanged in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                        {
                            Autodesk.Revit.DB.Architecture.Room targetRoom = RevitTCPServerPlugin.GetElement(doc, new ElementId(revitElementToBeChanged.ID)) as Autodesk.Revit.DB.Architecture.Room;
                            if (targetRoom != null)
                            {
                                targetRooms.Add(targetRoom);
                            }
                        }
                    }
                    // Also reached when IDs were sent but none resolved to a Room.
                    if(targetRooms.Count == 0)
                    {
                        targetRooms = RevitTCPServerPlugin.GetRooms(doc, true);
                    }

                    // Keys are integer ElementIds of view plans and values are the room IDs placed
                    // in each plan, as the lookups below use them.
                    Dictionary<int, List<ElementId>> viewPlansPerRoomDict = RevitTCPServerPlugin.GetRoomsPerViewPlanDict(m_revit, doc, targetRooms);

                    foreach(KeyValuePair<int, List<ElementId>> kvp in viewPlansPerRoomDict)
                    {
                        // Plans mapped to no rooms are left out of the reply.
                        if(kvp.Value.Count > 0)
                        {
                            ViewPlan dupViewPlan = RevitTCPServerPlugin.GetElement(doc, new ElementId(kvp.Key)) as ViewPlan;
                            GInfoCADObject gInfoCADObject = new GInfoCADObject(dupViewPlan.Id.IntegerValue, dupViewPlan.UniqueId, "REVITDBCOMMON", "Freies Objekt", "Custom Object", dupViewPlan.Name);
                            gInfoTypenList.Add(gInfoCADObject);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
            }
            try
            {

                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.Log("Elements found: " + gInfoTypenList.Count);
                // As in GetThinLines, the reported path is that of the active document, which can
                // differ from the matched one.
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                if (gInfoTypenList.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[gInfoTypenList.Count];
                    RevitTCPServerPlugin.result.GInfoTypenList = gInfoTypenList.ToArray();
                }
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
        }
        /// <summary>
        /// Writes one image per room. The picture size comes from userParam (default 3000) and the
        /// image type from treeNodeCadID. The folder comes from imageTargetFilePath, the document
        /// from filePath, and the rooms from RevitElementToBeChangedList, with a numeric value in
        /// treeNode read into targetExportPicSize (default 300). It publishes "Images have been
        /// written." whenever no error escapes, including when no document matched.
        /// </summary>
        private Result ExportViewPlanImages()
        {
            // *************************** Default values ***************************
            int defaultPicSize = 3000;
            int targetPicSize = defaultPicSize;
            int defaultExportPicSize = 300;
            int targetExportPicSize = defaultExportPicSize;
            ImageFileType targetImageFileType = ImageFileType.PNG;
            // treeNodeCadID must equal one of these uppercase names exactly; "PNG" or any other
            // value keeps PNG, while "JPG" maps to JPEGLossless and "TGA" to TARGA.
            List<string> imageFileTypeStrList = new List<string>(new[] { "PNG", "JPG", "BMP", "TGA", "TIF" });

            BuiltInParameter pRoomArea = BuiltInParameter.INVALID;
            pRoomArea = (BuiltInParameter)(-1002125);

            try
            {
                if (RevitTCPServerPlugin.command != null)
                {
                    // TryParse writes 0 on failure, so the default is restored explicitly; for
                    // example, "abc" is logged and gives 3000, "1500" gives 1500, and null keeps
                    // 3000.
                    if (RevitTCPServerPlugin.command.userParam != null && !Int32.TryParse(RevitTCPServerPlugin.command.userParam, out targetPicSize))
                    {
                        RevitTCPServerPlugin.Log(new Exception("Cannot parse userparam as picSize"));
                        targetPicSize = defaultPicSize;
                    }
                    // Same rule for treeNode against the 300 default; the logged message is the
                    // same text as for userParam.
                    if (RevitTCPServerPlugin.command.treeNode != null && !Int32.TryParse(RevitTCPServerPlugin.command.treeNode, out targetExportPicSize))
                    {
                        RevitTCPServerPlugin.Log(new Exception("Cannot parse userparam as picSize"));
                        targetExportPicSize = defaultExportPicSize;
                    }

                    if (RevitTCPServerPlugin.command.treeNodeCadID != null && imageFileTypeStrList.IndexOf(RevitTCPServerPlugin.command.treeNodeCadID) > -1)
                    {
                        switch (RevitTCPServerPlugin.command.treeNodeCadID)
                        {
                            case "BMP":
                                targetImageFileType = ImageFileType.BMP;
                                break;
                            case "TGA":
                                targetImageFileType = ImageFileType.TARGA;
                                break;
                            case "JPG":
                                targetImageFileType = ImageFileType.JPEGLossless;
                                break;
                            case "TIF":
                                targetImageFileType = ImageFileType.TIFF;
                                break;
                        }
                    }

                    string picturePath = RevitTCPServerPlugin.command.imageTargetFilePath;
                    // A missing folder is created; a null path makes CreateDirectory throw, which
                    // lands in the outer catch.
                    if (!Directory.Exists(picturePath))
                    {
                        Directory.CreateDirectory(picturePath);
                    }

                    Document doc = null;
                    foreach (Document tempDoc in m_revit.Application.Documents)
                    {
                        if (tempDoc.PathName != null && tempDoc.PathName != "" && String.Compare(Path.GetFullPath(tempDoc.PathName), Path.GetFullPath(RevitTCPServerPlugin.command.filePath), true) == 0)
                        {
                            doc = tempDoc;
                            break;
                        }
                    }
                    if (doc != null)
                    {
                        List<Autodesk.Revit.DB.Architecture.Room> targetRooms = new List<Autodesk.Revit.DB.Architecture.Room>();

                        if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null && RevitTCPServerPlugin.command.RevitElementToBeChangedList.Length > 0)
                        {
                            foreach (RevitObjects.RevitElementToBeChangedOrShown revitElementToBeChanged in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                            {
                                Autodesk.Revit.DB.Architecture.Room targetRoom = RevitTCPServerPlugin.GetElement(doc, new ElementId(revitElementToBeChanged.ID)) as Autodesk.Revit.DB.Architecture.Room;
                                if (targetRoom != null)
                                {
                                    targetRooms.Add(targetRoom);
                                }
                            }
                        }

                        // The group gathers the draw, per-image and delete transactions, and
                        // Assimilate at the end merges them into one undo entry; if the group does
                        // not start, nothing is exported.
                        using (TransactionGroup tg = new TransactionGroup(doc, RTCPS.pictureShot))
                        {
                            // *************************** START TransactionGroup ***************************
                            TransactionStatus tmpRs = tg.Start();
                            if (tmpRs == TransactionStatus.Started)
                            {
                                //dictionary: key=dupViewplanId value=filledRegionIDs
                                Dictionary<int, List<ElementId>> dupViewPlanIDsDict = new Dictionary<int, List<ElementId>>();

                                // *************************** START Transaction - Add ***************************
                                Transaction transDraw = new Transaction(doc);
                                transDraw.Start("Export RoomViews");
                                try
                                {
                                    //*************** Load all element IDs ***************

                                    FilteredElementCollector collector = new FilteredElementCollector(doc).WhereElementIsNotElementType();
                                    List<ElementId> lineElementIdList = new List<ElementId>(collector.ToElementIds());

                                    //*************** Get FilledRegionType ***************
                                    FilledRegionType targetFilledRegionType = RevitTCPServerPlugin.GetFilledRegionType(m_revit, doc, "254128128", "GInfo_RoomMarker");
                                    // The integer parameter selected by pRoomArea is read on the
                                    // region type, and a value of 0 is set to 1 before any region
                                    // is drawn with that type.
                                    Parameter param = targetFilledRegionType.get_Parameter(pRoomArea);
                                    int lineStyle = param.AsInteger();
                                    if (lineStyle == 0)
                                    {
                                        param.Set(1);
                                    }
                                    Dictionary<int, string> dupViewPlanRoomNumDict = new Dictionary<int, string>();


                                    Dictionary<int, List<ElementId>> viewPlansPerRoomDict = new Dictionary<int, List<ElementId>>();
                                    // Without requested rooms the overload without a room list is
                                    // used, unlike GetViewPlansWithRooms, which falls back to
                                    // GetRooms.
                                    if (targetRooms.Count > 0)
                                    {
                                        viewPlansPerRoomDict = RevitTCPServerPlugin.GetRoomsPerViewPlanDict(m_revit, doc, targetRooms);
                                    }
                                    else
                                    {
                                        viewPlansPerRoomDict = RevitTCPServerPlugin.GetRoomsPerViewPlanDict(m_revit, doc);
                                    }

                                    foreach (KeyValuePair<int, List<ElementId>> kvp in viewPlansPerRoomDict)
                                    {
                                        if (kvp.Value.Count > 0)
                                        {
                                            ViewPlan viewPlan = RevitTCPServerPlugin.GetElement(doc, new ElementId(kvp.Key)) as ViewPlan;
                                            // Drawing happens on a plain duplicate, so the
                                            // original plan is not altered by the regions or
                                            // line-style changes.
                                            ViewPlan dupViewPlan = RevitTCPServerPlugin.GetElement(doc, viewPlan.Duplicate(ViewDuplicateOption.Duplicate)) as ViewPlan;
                                            RevitTCPServerPlugin.SetLineStylesToZero(doc, dupViewPlan, ref lineElementIdList);
                                            dupViewPlanIDsDict.Add(dupViewPlan.Id.IntegerValue, new List<ElementId>());


                                            foreach (ElementId roomId in kvp.Value)
                                            {
                                                Autodesk.Revit.DB.Architecture.Room room = RevitTCPServerPlugin.GetElement(doc, roomId) as Autodesk.Revit.DB.Architecture.Room;
                                                // One filled region per room, drawn in the duplicate
                                                // with the marker type, and its ID is recorded under
                                                // that duplicate.
                                                FilledRegion filledRegion = RevitTCPServerPlugin.DrawRoomArea(doc, room, dupViewPlan, targetFilledRegionType.Id);
                                                dupViewPlanIDsDict[dupViewPlan.Id.IntegerValue].Add(filledRegion.Id);
                                            }
                                        }
                                    }
                                    // On failure the draw transaction is rolled back and the error
                                    // rethrown. It then reaches the outer catch, and the group is
                                    // disposed without Assimilate.
                                    transDraw.Commit();
                                }
                                catch (Exception ex)
                                {
                                    RevitTCPServerPlugin.Log("Error", ex);
                                    transDraw.RollBack();
                                    throw;
                                }

                                try
                                {

                                    List<ViewPlan> allViewPlans = RevitTCPServerPlugin.GetElements<ViewPlan>(doc);

                                    foreach (KeyValuePair<int, List<ElementId>> kvp in dupViewPlanIDsDict)
                                    {
                                        if (kvp.Value.Count > 0)
                                        {
                                            ViewPlan dupViewPlan = RevitTCPServerPlugin.GetElement(doc, new ElementId(kvp.Key)) as ViewPlan;
                                            // Each room gets its own transaction: all regions of
                                            // the duplicate are hidden, then only region i is
                                            // unhidden before export. For regions [A, B, C], three
                                            // images are written, and the second shows only B.
                                            for (int i = 0; i < kvp.Value.Count; i++)
                                            {
                                                Transaction transHide = new Transaction(doc);
                                                transHide.Start("Export ViewPlans");
                                                try
                                                {
                                                    ICollection<ElementId> hideRegIds = new List<ElementId>();
                                                    for (int k = 0; k < kvp.Value.Count; k++)
                                                    {
                                                        hideRegIds.Add(kvp.Value[k]);
                                                    }
                                                    dupViewPlan.HideElements(hideRegIds);


                                                    ICollection<ElementId> unhideRegIds = new List<ElementId>();
                                                    unhideRegIds.Add(kvp.Value[i]);
                                                    dupViewPlan.UnhideElements(unhideRegIds);
                                                    // Files are named after the region's integer ID with
                                                    // ".png" in the target folder.
                                                    string fileName = Path.Combine(picturePath, kvp.Value[i].IntegerValue + ".png");
                                                    RevitTCPServerPlugin.ExportImage(doc, dupViewPlan, fileName, targetPicSize, targetImageFileType);
                                                    transHide.Commit();
                                                }
                                                catch (Exception ex)
                                                {
                                                    // A failed image rolls back only its own
                                                    // transaction, and the loop goes on with the next
                                                    // region.
                                                    RevitTCPServerPlugin.Log("Error", ex);
                                                    transHide.RollBack();
                                                }
                                            }
                                        }
                                    }

                                }
                                catch (Exception ex)
                                {
                                    // Errors outside a single image are logged and the duplicates
                                    // are still deleted below.
                                    RevitTCPServerPlugin.Log("Error", ex);
                                }

                                //*************** Delete ViewPlans ***************
                                Transaction transDel = new Transaction(doc);
                                transDel.Start("Delete Export ViewPlans");
                                try
                                {
                                    ICollection<ElementId> deleteViewIds = new List<ElementId>();
                                    // Every duplicate is deleted, including any that received no
                                    // regions.
                                    foreach (KeyValuePair<int, List<ElementId>> kvp in dupViewPlanIDsDict)
                                    {
                                        deleteViewIds.Add(new ElementId(kvp.Key));
                                    }
                                
                                    if(deleteViewIds.Count > 0)
                                    {
                                        doc.Delete(deleteViewIds);
                                    }
                                    transDel.Commit();
                                }
                                catch (Exception ex)
                                {
                                    RevitTCPServerPlugin.Log("Error", ex);
                                    transDel.RollBack();
                                }
                                // The draw transaction's change to the region type parameter stays
                                // committed after the duplicates are deleted.
                                tg.Assimilate();
                            }
                        }
                    }
                }
                RevitTCPServerPlugin.command = null;
                // This reply is published whenever no error escapes, so it is also sent when no
                // document matched or the group did not start.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "Images have been written.", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);

                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                // Mirrors Execute's error path: "Fehler" with -1 goes to the client, the command
                // is dropped, and the flags are released before Failed is returned.
                RevitTCPServerPlugin.Log("Error", ex);
                RevitTCPServerPlugin.SendMessageToClient("Fehler", -1);
                RevitTCPServerPlugin.command = null;
                if (RevitTCPServerPlugin.result != null)
                {
                    RevitTCPServerPlugin.result.IsCompleted = true;
                }
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                return Result.Failed;
            }
        }

    }
}
