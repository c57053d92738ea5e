/*
 * Exports the Revit element hierarchy for the current command, either into
 * `RevitTCPServerPlugin.result` for the client or into an OLE DB database reached through
 * `command.udl`. `ExportHierarchy` picks a start element (from `treeNodeCadID`, from a database
 * lookup, or from the project information) and builds a branch with `GetBranchByElementId`. It can
 * narrow the branch's children to the current selection. It then either stores the branch in the
 * result or hands it to `WriteCADDataToDB`, which walks up to four levels and writes each object
 * through `WriteEntryInToDB`. The remaining helpers are small OLE DB queries against `tb_def`,
 * `sys_cad_links` and the `tb_N` tables. All steps share state through
 * `RevitTCPServerPlugin.command`, `result`, the `isBusy`/`isCompleted` flags and the
 * `idcurrent_CID` field.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System.Xml.Serialization;
using RevitObjects;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// The parameters that the request's CADParamGroupList asks for, per kind of object.
        /// </summary>
        private void SetRequestedParams()
        {
            // Walks every group of the current command; `RevitTCPServerPlugin.command` and its
            // `CADParamGroupList` must be set before this is called, or the loop throws.
            foreach (CADParamGroup cadParamGroup in RevitTCPServerPlugin.command.CADParamGroupList)
            {
                // Groups without a parameter list are skipped, so a group that names an object but
                // lists nothing adds no names anywhere.
                if (cadParamGroup.ParametersToGetList != null)
                {
                    // The object name picks which property-name list receives the names; a name
                    // not listed below has no default branch and is silently ignored.
                    switch (cadParamGroup.cadObjectName)
                    {
                        // Equipment names go into two lists, `furnitureProps` and `otherProps`, so
                        // both kinds of element are queried for the same parameters.
                        case "REVITDBEQUIPMENT":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                furnitureProps.Add(parameterToGet.name);
                                otherProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBWINDOW":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                windowProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBDOOR":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                doorProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBFLOOR":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                floorProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBLEVEL":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                levelProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBSTAIR":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                stairsProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBROOF":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                roofProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBROOM":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                roomProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBWALL":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                wallProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBPROJECT":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                projectProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBPHASE":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                phaseProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBDESIGNOPTION":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                designOptionProps.Add(parameterToGet.name);
                            }
                            break;
                        case "REVITDBAREA":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                areaProps.Add(parameterToGet.name);
                            }
                            break;
                        // The common group feeds `customProps` rather than one element kind's
                        // list.
                        case "REVITDBCOMMON":
                            foreach (ParameterToGet parameterToGet in cadParamGroup.ParametersToGetList)
                            {
                                customProps.Add(parameterToGet.name);
                            }
                            break;

                    }
                }
            }
        }

        /// <summary>
        /// Produces the hierarchy for the current command, writing it to the database when `toDB`
        /// is true and otherwise into the shared result object. `excludeSelection` limits the
        /// exported children to selected elements. Every exit path clears `isBusy` and sets
        /// `result.IsCompleted`, so the server can accept the next request.
        /// </summary>
        private void ExportHierarchy(UIApplication app, bool toDB, bool excludeSelection, bool includeProjectData)
        {
            List<string> cadObjectNameList = new List<string>();

            // Marks an export as running; the tail of the method puts this back to 0 on every path
            // that does not throw outside the try blocks.
            RevitTCPServerPlugin.currentCADshotStatus = 1;
            // When the request names no parameter groups, the full set from `GetMaximumParams`
            // becomes the group list, so every known object kind is exported.
            if (RevitTCPServerPlugin.command.CADParamGroupList == null)
            {
                List<CADParamGroup> parameters = GetMaximumParams();
                RevitTCPServerPlugin.command.CADParamGroupList = new CADParamGroup[parameters.Count];
                RevitTCPServerPlugin.command.CADParamGroupList = parameters.ToArray();
            }

            // Collects the requested object names so the selection filter below can drop children
            // of kinds the request did not ask for.
            foreach (CADParamGroup cadParamGroup in RevitTCPServerPlugin.command.CADParamGroupList)
            {
                cadObjectNameList.Add(cadParamGroup.cadObjectName);
            }

            List<Element> elementList = new List<Element>();

            Document doc = app.ActiveUIDocument.Document;

            if (doc != null)
            {
                try
                {
                    RevitObjects.RevitObjects db = null;
                    // For database output the hierarchy lives in a local object that is only
                    // written to the database. For client output it goes into
                    // `RevitTCPServerPlugin.result`, which the client reads back.
                    if (toDB)
                    {
                        db = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Hierarchisierte Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                        db.filePath = m_revit.ActiveUIDocument.Document.PathName;
                    }
                    else
                    {
                        RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Hierarchisierte Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                        RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;
                    }

                    // Serves as the "no start element yet" marker; the code compares `cadId`
                    // against it again before falling back to the project information.
                    int cadId = -10000000;

                    // get the child from a certain element
                    // first handle the case if the revitId to be transferred is passed directly in the xml file when sending the command
                    if (RevitTCPServerPlugin.command.treeNodeCadID != null)
                    {
                        // An explicit tree node id wins over any database lookup. A value that is
                        // not numeric throws here, and the outer catch reports it to the client.
                        cadId = Convert.ToInt32(RevitTCPServerPlugin.command.treeNodeCadID);
                    }
                    else
                        // handle the other case if the cadsot command is executed from the cad using a vba script, in this case we first need to get the handle using the gi_aks from the database
                        if (toDB && RevitTCPServerPlugin.command.udl != null)
                    {
                        // Double quotes are stripped from the connection string before it is used
                        // to open a connection.
                        RevitTCPServerPlugin.command.udl = RevitTCPServerPlugin.command.udl.Replace("\"", "");
                        // The tree level defaults to 1 and is incremented. The lookups below use
                        // `tb_` plus one less than that, so the table is `tb_` plus the requested
                        // level. For example, treeLevel "3" becomes 4 and the queries go to
                        // "tb_3".
                        int treeLevelToHandle = 1;
                        if (RevitTCPServerPlugin.command.treeLevel != null)
                        {
                            treeLevelToHandle = Convert.ToInt32(RevitTCPServerPlugin.command.treeLevel);
                        }
                        treeLevelToHandle++;

                        int nodeToHandle = 1;
                        if (RevitTCPServerPlugin.command.treeNode != null)
                        {
                            nodeToHandle = Convert.ToInt32(RevitTCPServerPlugin.command.treeNode);
                        }
                        // In a 64-bit process the Jet provider name in the connection string is
                        // swapped for the ACE provider before opening.
                        if (Is64BitProcess())
                        {
                            RevitTCPServerPlugin.command.udl = RevitTCPServerPlugin.command.udl.Replace("Microsoft.Jet.OLEDB.4.0", "Microsoft.ACE.OLEDB.12.0");
                        }
                        OleDbStandIn.OleDbConnection conn = new OleDbStandIn.OleDbConnection(RevitTCPServerPlugin.command.udl);
                        // Open connection to the database
                        try
                        {
                            conn.Open();
                            // Resolves the start element in steps. First the `gi_aks` of the node
                            // row, then its `gid_handle`. If that is empty, the row's GID is used
                            // to look the handle up in `sys_cad_links`. Empty at the end falls
                            // back to the marker value.
                            string gi_aks = getGIAKSFromParent(conn, "tb_" + (treeLevelToHandle - 1), nodeToHandle);
                            string handle = getGIDHandleByGIAKS(conn, "tb_" + (treeLevelToHandle - 1), gi_aks);
                            if (handle == "")
                            {
                                string gid = getGIDByGIAKS(conn, "tb_" + (treeLevelToHandle - 1), gi_aks);
                                if (gid != "")
                                {
                                    handle = getGIDHandleFromSyscadlinks(conn, "tb_" + (treeLevelToHandle - 1), gid);
                                }
                            }
                            if (handle == "")
                            {
                                handle = "-10000000";
                            }
                            try
                            {
                                // A handle that is not numeric is logged and `cadId` keeps the
                                // marker, which leads to the project fallback below.
                                cadId = Convert.ToInt32(handle);
                            }
                            catch (Exception ex)
                            {
                                RevitTCPServerPlugin.Log("Error", ex);
                            }
                        }
                        catch (Exception ex)
                        {
                            RevitTCPServerPlugin.Log("Error when connecting the database.", ex);
                        }
                        // Close connection
                        try { conn.Close(); } catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); }
                    }

                    GInfoCADObject cadObjectBranch = null;
                    bool isProject = false;

                    // is parent id still not determined ...
                    // when the active document is a family document, then there s no project, butg gi_info is generated at file open ...
                    // we need to get the document id in this case ...
                    if ((cadId == -10000000) && (!m_revit.ActiveUIDocument.Document.IsFamilyDocument) && (m_revit.ActiveUIDocument.Document.ProjectInformation != null))
                    {
                        cadId = doc.ProjectInformation.Id.IntegerValue;
                        isProject = true;
                    }

                    // All later output depends on this branch; null leads to the "no information"
                    // reply at the bottom.
                    cadObjectBranch = GetBranchByElementId(app, cadId);

                    if (cadObjectBranch != null)
                    {
                        // transfer all childs
                        if (excludeSelection)
                        {
                            List<GInfoCADObject> cadObjectList = new List<GInfoCADObject>();
                            if ((cadObjectBranch.children != null) && (cadObjectBranch.children.Length > 0))
                            {
                                foreach (GInfoCADObject CO in cadObjectBranch.children)
                                {
                                    if (cadObjectNameList.Contains(CO.cadObject))
                                    {
                                        if (m_selectedElementIDs.Contains(Convert.ToInt32(CO.cadHandle)))
                                        {
                                            cadObjectList.Add(CO);
                                        }
                                    }
                                }
                                // When no child matches, the branch keeps its unfiltered children
                                // instead of becoming empty.
                                if (cadObjectList.Count > 0)
                                {
                                    cadObjectBranch.children = new GInfoCADObject[cadObjectList.Count];
                                    cadObjectBranch.children = cadObjectList.ToArray();
                                }
                            }
                        }

                        if (toDB)
                        {
                            if (RevitTCPServerPlugin.command.udl != null)
                            {
                                RevitTCPServerPlugin.command.udl = RevitTCPServerPlugin.command.udl.Replace("\"", "");
                                //
                                // save the result to the database
                                //
                                if (!isProject)
                                {
                                    if ((cadObjectBranch.children != null) && (cadObjectBranch.children.Length > 0))
                                    {
                                        db.GInfoTypenList = new GInfoCADObject[cadObjectBranch.children.Length];
                                        for (int m = 0; m < cadObjectBranch.children.Length; m++)
                                        {
                                            db.GInfoTypenList[m] = cadObjectBranch.children[m];
                                        }
                                    }
                                }
                                else
                                {
                                    db.GInfoTypenList = new GInfoCADObject[1];
                                    db.GInfoTypenList[0] = cadObjectBranch;
                                }

                                //
                                // overwrite defaults by the xml parameter
                                //
                                int treeLevelToHandle = 1;
                                if (RevitTCPServerPlugin.command.treeLevel != null)
                                {
                                    treeLevelToHandle = Convert.ToInt32(RevitTCPServerPlugin.command.treeLevel);
                                }
                                treeLevelToHandle++;

                                int nodeToHandle = 1;
                                if (RevitTCPServerPlugin.command.treeNode != null)
                                {
                                    nodeToHandle = Convert.ToInt32(RevitTCPServerPlugin.command.treeNode);
                                }
                                // Fallbacks for the writer: user "Administrator" and a maximum
                                // tree level of 9 unless the command supplies them.
                                string usr = "Administrator";
                                if (RevitTCPServerPlugin.command.user != null)
                                {
                                    usr = RevitTCPServerPlugin.command.user;
                                }
                                int maxlevel = 9;
                                if (RevitTCPServerPlugin.command.maxDepth != null)
                                {
                                    maxlevel = Convert.ToInt32(RevitTCPServerPlugin.command.maxDepth);
                                }
                                // A command alias is stored on the output object, where
                                // `WriteCADDataToDB` prefers it over the document path.
                                if (RevitTCPServerPlugin.command.alias != null)
                                {
                                    db.alias = RevitTCPServerPlugin.command.alias;
                                }

                                bool formatIt = false;
                                int startNumber = 0;
                                int displayedNumbers = 0;

                                // Each number is read in its own try, so a failure on one leaves
                                // that value at 0 and is only logged.
                                try
                                {
                                    startNumber = RevitTCPServerPlugin.command.startNumber;
                                }
                                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); }

                                try
                                {
                                    displayedNumbers = RevitTCPServerPlugin.command.displayedNumbers;
                                }
                                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); }
                                // Numbering is formatted only when a positive digit count was
                                // requested; 0 or a negative value turns formatting off.
                                formatIt = (displayedNumbers > 0) ? true : false;

                                // A true return sends the completion message with code 0. On
                                // failure `WriteCADDataToDB` has already replaced the result with
                                // an error object and cleared the command.
                                if (WriteCADDataToDB(db, treeLevelToHandle, nodeToHandle, maxlevel, usr, displayedNumbers, formatIt, startNumber))
                                {
                                    RevitTCPServerPlugin.SendMessageToClient("Transfer abgeschlossen.", 0);
                                }
                            }
                            else
                            {
                                // there is nothing to transfer ...
                                RevitTCPServerPlugin.SendMessageToClient("Es wurde keine UDL übertragen.", -1);
                            }
                        }
                        else
                        {
                            // Client output mirrors the database rule by flag rather than by start
                            // element: selected children as the list (null when there are none),
                            // otherwise the whole branch as the single entry.
                            if (excludeSelection)
                            {
                                RevitTCPServerPlugin.result.GInfoTypenList = null;
                                if ((cadObjectBranch != null) && (cadObjectBranch.children != null) && (cadObjectBranch.children.Length > 0))
                                {
                                    RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[cadObjectBranch.children.Length];
                                    for (int m = 0; m < cadObjectBranch.children.Length; m++)
                                    {
                                        RevitTCPServerPlugin.result.GInfoTypenList[m] = cadObjectBranch.children[m];
                                    }
                                }
                            }
                            else
                            {
                                RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[1];
                                RevitTCPServerPlugin.result.GInfoTypenList[0] = cadObjectBranch;
                            }

                            // Clearing the command here ends this request; the shared tail below
                            // also sets `result.IsCompleted`.
                            RevitTCPServerPlugin.isCompleted = true;
                            RevitTCPServerPlugin.isBusy = false;
                            RevitTCPServerPlugin.command = null;
                        }
                    }
                    else
                    {
                        // No branch could be built for the resolved id, so the client gets code -1
                        // and the request is closed.
                        RevitTCPServerPlugin.SendMessageToClient("Konnte keine Informationen generieren.", -1);
                        RevitTCPServerPlugin.result.IsCompleted = true;
                        RevitTCPServerPlugin.isCompleted = true;
                        RevitTCPServerPlugin.isBusy = false;
                        RevitTCPServerPlugin.command = null;
                    }
                }
                catch (Exception ex)
                {
                    RevitTCPServerPlugin.Log("Error", ex);
                    // The client receives the stack trace and inner exception rather than only the
                    // message, and the request is closed so the server does not stay busy.
                    RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                    RevitTCPServerPlugin.result.IsCompleted = true;
                    RevitTCPServerPlugin.isCompleted = true;
                    RevitTCPServerPlugin.isBusy = false;
                    RevitTCPServerPlugin.command = null;
                }
            }
            else
            {
                // Without an active document nothing is exported; the reply uses code 2.
                RevitTCPServerPlugin.SendMessageToClient("Dokument ist nicht geöffnet.", 2);
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.command = null;
            }
            // Runs after every path above. Note that on the database path `result` is whatever
            // object it held before this call.
            RevitTCPServerPlugin.result.IsCompleted = true;
            RevitTCPServerPlugin.isBusy = false;
            RevitTCPServerPlugin.currentCADshotStatus = 0;
        }

        /// <summary>
        /// Writes the prepared objects under node `node` of table `tb_(nodeLevel-1)`. Each object
        /// goes into `tb_nodeLevel` and its descendants go into the following tables, down to
        /// `maxDepth`. It keeps the `sys_cad_links` id counter in `idcurrent_CID` while writing.
        /// Returns false after any database error, having already set an error result and cleared
        /// the command and busy flags.
        /// </summary>
        private bool WriteCADDataToDB(RevitObjects.RevitObjects testData, int nodeLevel, int node, int maxDepth, string user, int displayedNumbers, bool formatIt, int startNumber)
        {
            // The label for the written rows starts as empty, is replaced by the document path,
            // and an explicit alias overrides both.
            string alias = "";
            if (testData.filePath != null)
            {
                alias = testData.filePath;
            }
            if (testData.alias != null)
            {
                alias = testData.alias;
            }
            // Opens its own connection from `command.udl`, so the command must still be set when
            // this is called.
            OleDbStandIn.OleDbConnection conn = new OleDbStandIn.OleDbConnection(RevitTCPServerPlugin.command.udl);
            bool written = true;
            // Open connection to the database
            try
            {
                conn.Open();

                //read current CID_id 
                string selectSQLString;

                // Loads the stored `sys_cad_links` counter from `id_info`. Only the first readable
                // row is used, and a row whose ID does not cast to int is logged and skipped.
                selectSQLString = "select ID from id_info where (tb_name ='sys_cad_links')";
                OleDbStandIn.OleDbDataReader dataReader = null;
                OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);

                dataReader = command.ExecuteReader();

                while (dataReader.Read())
                {
                    try
                    {
                        //CID is the next CID that we later will assign and setted within the database
                        idcurrent_CID = (int)dataReader["ID"];
                        break;
                    }
                    catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
                }
                dataReader.Close();

                // now do a little bit more to ensure that we don't have CID_id conflicts (in the case that we already have 
                // syscadlinks)
                selectSQLString = "select count(cid) from sys_cad_links";
                OleDbStandIn.OleDbCommand cmd = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
                int direntryCount = (int)cmd.ExecuteScalar();
                if (direntryCount > 0)
                {
                    selectSQLString = "select max(cid) from sys_cad_links";
                    OleDbStandIn.OleDbCommand cmd1 = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
                    idcurrent_CID = (int)cmd1.ExecuteScalar();
                }

                //get the parent gi_aks for all objects
                string gi_aks_parent = getGIAKSFromParent(conn, "tb_" + (nodeLevel - 1), node);

                // Top-level objects are numbered from the requested start number. Children at each
                // deeper level restart at 1 per parent (`i`, `j`, `k`).
                int orderedNumber = startNumber;

                foreach (GInfoCADObject gInfoCADObject in testData.GInfoTypenList)
                {
                    int currentNode = node;
                    string gi_aks_root = gi_aks_parent;

                    // An object is written only if the level is within `maxDepth` and `tb_def`
                    // lists its kind for that level's table. Otherwise it and its whole subtree
                    // are skipped without using a number.
                    if ((nodeLevel <= maxDepth) && (IsDefined_Cad_Object_In_Table(conn, gInfoCADObject, "tb_" + nodeLevel)))
                    {
                        // -1 means the row was not written. Its children are then skipped, but the
                        // ordered number still advances at the end of this block.
                        int lastID = WriteEntryInToDB(conn, gInfoCADObject, nodeLevel, alias, currentNode, user, displayedNumbers, formatIt, orderedNumber, gi_aks_root);
                        if (lastID != -1)
                        {
                            // A child key is the parent's key, the letter for the next level and
                            // the new row id. For example, root key R at nodeLevel 2 with new id
                            // 57 gives R + `getLetterByLevel(3)` + "57".
                            string gi_aks = gi_aks_root + getLetterByLevel(nodeLevel + 1) + lastID;
                            if (gInfoCADObject.children != null)
                            {
                                int i = 1;
                                foreach (GInfoCADObject gInfoCADObject1 in gInfoCADObject.children)
                                {
                                    if ((nodeLevel + 1) <= maxDepth && (IsDefined_Cad_Object_In_Table(conn, gInfoCADObject1, "tb_" + (nodeLevel + 1))))
                                    {
                                        //lastID is the currenct node id
                                        int lastID1 = WriteEntryInToDB(conn, gInfoCADObject1, nodeLevel + 1, alias, lastID, user, displayedNumbers, formatIt, i, gi_aks);
                                        if (lastID1 != -1)
                                        {
                                            string gi_aks1 = gi_aks + getLetterByLevel(nodeLevel + 2) + lastID1;
                                            if (gInfoCADObject1.children != null)
                                            {
                                                int j = 1;
                                                foreach (GInfoCADObject gInfoCADObject2 in gInfoCADObject1.children)
                                                {
                                                    if ((nodeLevel + 2) <= maxDepth && (IsDefined_Cad_Object_In_Table(conn, gInfoCADObject2, "tb_" + (nodeLevel + 2))))
                                                    {
                                                        int lastID2 = WriteEntryInToDB(conn, gInfoCADObject2, nodeLevel + 2, alias, lastID1, user, displayedNumbers, formatIt, j, gi_aks1);
                                                        if (lastID2 != -1)
                                                        {
                                                            string gi_aks2 = gi_aks1 + getLetterByLevel(nodeLevel + 3) + lastID2;
                                                            if (gInfoCADObject2.children != null)
                                                            {
                                                                int k = 1;
                                                                foreach (GInfoCADObject gInfoCADObject3 in gInfoCADObject2.children)
                                                                {
                                                                    // This is the deepest level visited; objects below
                                                                    // `nodeLevel`+3 are not written even if `maxDepth`
                                                                    // would allow them.
                                                                    if ((nodeLevel + 3) <= maxDepth && (IsDefined_Cad_Object_In_Table(conn, gInfoCADObject3, "tb_" + (nodeLevel + 3))))
                                                                    {
                                                                        int lastID3 = WriteEntryInToDB(conn, gInfoCADObject3, nodeLevel + 3, alias, lastID2, user, displayedNumbers, formatIt, k, gi_aks2);
                                                                        if (lastID3 != -1)
                                                                        {
                                                                            string gi_aks3 = gi_aks2 + getLetterByLevel(nodeLevel + 4) + lastID3;
                                                                        }
                                                                        k++;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                        j++;
                                                    }
                                                }
                                            }
                                        }
                                        // The counter advances for every child that passed the
                                        // definition check, even when its write returned -1, so
                                        // numbering can have gaps.
                                        i++;
                                    }
                                }
                            }
                        }
                        orderedNumber++;
                    }
                }


                // Stores the value now held in `idcurrent_CID` back into `id_info` for
                // `sys_cad_links`; -1 leaves the stored counter untouched.
                if (idcurrent_CID > -1)
                {
                    //update the current CID
                    string updateSQLString = "UPDATE id_info SET ID = " + idcurrent_CID + " where (tb_name ='sys_cad_links')";
                    OleDbStandIn.OleDbCommand command1 = new OleDbStandIn.OleDbCommand(updateSQLString, conn);
                    command1.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log("Error", ex);
                // The shared result is replaced by an error object with code 13, and the request
                // is closed here. The caller therefore only needs to check the return value.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_ERROR", "A database error occurred.", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 13);

                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
                RevitTCPServerPlugin.Log("Fehler beim Versuch, in die Datenbank zu schreiben.", ex);
                written = false;
            }
            // Close connection
            conn.Close();

            // Resetting the shared counter keeps a value from this export from leaking into a
            // later call.
            idcurrent_CID = -1;
            return written;
        }

        /// <summary>
        /// Returns the FELD of the first `tb_def` row for this object and property, or an empty
        /// string when none matches. Null arguments are bound as empty strings, and a row whose
        /// FELD does not cast to string is logged and the next row tried.
        /// </summary>
        private string GetTB_DEF_FELD_BY(OleDbStandIn.OleDbConnection conn, string cad_object_name, string cad_property_name)
        {
            string FELD = "";

            // OLE DB binds `?` placeholders by position, so the parameters must be added in the
            // same order as they appear in the statement.
            string selectSQLString = "select FELD from tb_def where (cad_object = ? AND cad_property = ?)";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_object_name ?? "");
            command.Parameters.AddWithValue("?", cad_property_name ?? "");

            dataReader = command.ExecuteReader();

            while (dataReader.Read())
            {
                try
                {
                    FELD = (string)dataReader["FELD"];
                    break;
                }
                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
            }
            dataReader.Close();

            return FELD;
        }
        /// <summary>
        /// Same lookup as the two-argument form, further narrowed to rows whose thema equals the
        /// given value.
        /// </summary>
        private string GetTB_DEF_FELD_BY(OleDbStandIn.OleDbConnection conn, string cad_object_name, string cad_property_name, string thema)
        {
            string FELD = "";

            string selectSQLString = "select FELD from tb_def where (cad_object = ? AND cad_property = ? AND thema = ?)";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_object_name ?? "");
            command.Parameters.AddWithValue("?", cad_property_name ?? "");
            command.Parameters.AddWithValue("?", thema ?? "");

            dataReader = command.ExecuteReader();

            while (dataReader.Read())
            {
                try
                {
                    FELD = (string)dataReader["FELD"];
                    break;
                }
                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
            }
            dataReader.Close();

            return FELD;
        }
        /// <summary>
        /// Returns the TDID of the first `tb_def` row for this object and property, or -1 when none
        /// is found or no row casts to int.
        /// </summary>
        private int GetTB_DEF_ID_BY(OleDbStandIn.OleDbConnection conn, string cad_object_name, string cad_property_name)
        {
            int TDID = -1;

            string selectSQLString = "select TDID from tb_def where (cad_object = ? AND cad_property = ?)";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_object_name ?? "");
            command.Parameters.AddWithValue("?", cad_property_name ?? "");

            dataReader = command.ExecuteReader();

            while (dataReader.Read())
            {
                try
                {
                    TDID = (int)dataReader["TDID"];
                    break;
                }
                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
            }
            dataReader.Close();

            return TDID;
        }
        /// <summary>
        /// Same TDID lookup narrowed by thema; -1 again means no usable row.
        /// </summary>
        private int GetTB_DEF_ID_BY(OleDbStandIn.OleDbConnection conn, string cad_object_name, string cad_property_name, string thema)
        {
            int TDID = -1;

            string selectSQLString = "select TDID from tb_def where (cad_object = ? AND cad_property = ? AND thema = ?)";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_object_name ?? "");
            command.Parameters.AddWithValue("?", cad_property_name ?? "");
            command.Parameters.AddWithValue("?", thema ?? "");

            dataReader = command.ExecuteReader();

            while (dataReader.Read())
            {
                try
                {
                    TDID = (int)dataReader["TDID"];
                    break;
                }
                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
            }
            dataReader.Close();

            return TDID;
        }
        /// <summary>
        /// Despite the argument name, the value is matched against the feld column, and only among
        /// rows typed 'FREI'. Returns -1 when none exists.
        /// </summary>
        private int GetTB_DEF_ID_BY(OleDbStandIn.OleDbConnection conn, string cad_property_name)
        {
            int TDID = -1;

            string selectSQLString = "select TDID from tb_def where (feld = ? and feldtype ='FREI')";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_property_name ?? "");

            dataReader = command.ExecuteReader();

            while (dataReader.Read())
            {
                try
                {
                    TDID = (int)dataReader["TDID"];
                    break;
                }
                catch (Exception ex) { RevitTCPServerPlugin.Log("Error", ex); continue; }
            }
            dataReader.Close();

            return TDID;
        }

        /// <summary>
        /// True when a 'FREI' definition with this thema, feld and display name already exists in
        /// `tb_def`.
        /// </summary>
        private bool isAlreadyDefinedAsFreeParameter(OleDbStandIn.OleDbConnection conn, string tableName, string feld, string feld_display, string feldart)
        {
            string selectSQLString = "select count(*) from tb_def where (thema = ? and feld = ? and feld_display = ? and feldtype = 'FREI')";
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", tableName ?? "");
            command.Parameters.AddWithValue("?", feld ?? "");
            command.Parameters.AddWithValue("?", feld_display ?? "");
            int count = (int)command.ExecuteScalar();
            return (count > 0);
        }

        /// <summary>
        /// Counts rows in the given table whose `gid_handle` equals the handle written as text, for
        /// example 1234 compared as '1234'.
        /// </summary>
        private bool isAlreadyInTable(OleDbStandIn.OleDbConnection conn, string tableName, int cadHandle)
        {
            string selectSQLString = "select count(*) from " + tableName + " where (gid_handle = '" + cadHandle + "')";
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            int count = (int)command.ExecuteScalar();
            return (count > 0);
        }

        /// <summary>
        /// True when `sys_cad_links` already holds a link for this handle and property name.
        /// </summary>
        private bool isAlreadyInSysCadLinks(OleDbStandIn.OleDbConnection conn, string cad_property, int cadHandle)
        {
            string selectSQLString = "select count(*) from sys_cad_links where (gid_handle = '" + cadHandle + "' and cad_property = ?)";
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", cad_property ?? "");
            int count = (int)command.ExecuteScalar();
            return (count > 0);
        }

        /// <summary>
        /// Returns the GID of the first row in the given table with this handle and `gi_aks`, or
        /// null when there is no such row. A stored GID of "-1" is also reported as null, because
        /// that value doubles as the not-found marker.
        /// </summary>
        private string GetGIDFromTable(OleDbStandIn.OleDbConnection conn, string tableName, int cadHandle, string gi_aks)
        {
            string selectSQLString = "select GID from " + tableName + " where (gid_handle ='" + cadHandle + "' and gi_aks = ?)";
            OleDbStandIn.OleDbDataReader dataReader = null;
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", gi_aks ?? "");
            dataReader = command.ExecuteReader();
            string gid = "-1";
            if (dataReader.HasRows)
            {
                while (dataReader.Read())
                {
                    gid = (string)dataReader["GID"];
                    break;
                }
            }
            dataReader.Close();
            if (gid != "-1")
            {
                return gid.ToString();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// True when `tb_def` has at least one row whose thema is the target table name and whose
        /// `cad_object` matches the object's kind. `WriteCADDataToDB` uses this to decide whether
        /// an object belongs at a level.
        /// </summary>
        private bool IsDefined_Cad_Object_In_Table(OleDbStandIn.OleDbConnection conn, GInfoCADObject gInfoCADObject, string tableName)
        {
            string selectSQLString = "select count(*) from tb_def where (thema = ? and cad_object = ?)";
            OleDbStandIn.OleDbCommand command = new OleDbStandIn.OleDbCommand(selectSQLString, conn);
            command.Parameters.AddWithValue("?", tableName ?? "");
            command.Parameters.AddWithValue("?", gInfoCADObject.cadObject ?? "");
            int count = (int)command.ExecuteScalar();
            return (count > 0);
        }
    }
}
