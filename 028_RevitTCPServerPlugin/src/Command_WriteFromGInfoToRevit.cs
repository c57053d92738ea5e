/*
 * Applies parameter values received as a command from a client to elements of the active Revit
 * document. Execute(UIApplication) dispatches on the shared command text; for the sync command it
 * loads the document's materials, swaps the application's failures processor, and calls
 * SyncElementsFromClientToRevit, which writes the listed elements in one transaction. Per-kind
 * branches write known names to built-in parameters and pass other names to SetElementParameter or
 * SetElementOrTypeParameter, which rely on SetParameter's storage-type conversion. Failed writes
 * are gathered per element into RevitTCPServerPlugin.elementsWithErrors, while progress and
 * completion go through static fields on that class.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using System.Windows.Forms;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Xml.Serialization;
using System.Linq.Expressions;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Manual transaction mode means Revit opens no transaction around this command, so every model
    /// change must happen inside a transaction the code starts itself, as
    /// SyncElementsFromClientToRevit does.
    /// </summary>
    [TransactionAttribute(TransactionMode.Manual)]
    [RegenerationAttribute(RegenerationOption.Manual)]

    public class Command_WriteFromGInfoToRevit : IExternalCommand
    {
        /// <summary>
        /// Set at the start of Execute(UIApplication) and read by SyncElementsFromClientToRevit and
        /// the OBJECT_TYPE type lookup, so the sync methods depend on Execute having run first on
        /// this instance.
        /// </summary>
        private UIApplication m_revit;

        /// <summary>
        /// Standard entry point Revit calls when the command is started from its own interface. It
        /// writes nothing to the model; it shows in a message box whether the plugin reports a
        /// document environment as available, then returns Succeeded.
        /// </summary>
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            RevitTCPServerPlugin.Log("Executing Command_WriteFromGInfoToRevit");

            string defaultTemplateTitle = "";
            defaultTemplateTitle = revit.Application.Application.DefaultProjectTemplate;

            string tempPath = RevitTCPServerPlugin.GetRevitTempFilePath();

            //Manual operation for debugging purpose
            System.Windows.Forms.MessageBox.Show("MDI: " + RevitTCPServerPlugin.isDocumentEnvironmentAvailable().ToString());

            return Result.Succeeded;
        }

        #region default methods

        /// <summary>
        /// Second entry point, taking the UIApplication directly instead of ExternalCommandData. It
        /// runs the command held in RevitTCPServerPlugin.command and reports its state through that
        /// class's static fields. The command is cleared on every path out of the method, and
        /// Result.Failed is returned only when an exception reaches the outer catch.
        /// </summary>
        public Result Execute(UIApplication revit)
        {
            RevitTCPServerPlugin.Log("Executing Command_WriteFromGInfoToRevit");

            // isBusy and isCompleted are shared with the rest of the plugin; they are set before
            // any work so that code reading these flags during the run sees the command as busy
            // and unfinished.
            RevitTCPServerPlugin.isBusy = true;
            m_revit = revit;
            RevitTCPServerPlugin.isCompleted = false;

            try
            {
                // A fresh list per run, so failure messages from an earlier command are not handed
                // out again; FailuresProcessing replaces this list once more when it meets errors.
                RevitTCPServerPlugin.errorMessages = new List<RevitObjects.ErrorMessage>();

                UTF8Encoding temp = new UTF8Encoding();

                // -1 is the value this file uses for no sync in progress;
                // SyncElementsFromClientToRevit sets it to 0 when writing starts and raises it
                // once per parameter.
                RevitTCPServerPlugin.currentSyncStatus = -1;
                // Replaces the shared result with an info record carrying the Revit and plugin
                // version data, the plugin path, a zero and a status text for the starting update;
                // statusSync then mirrors the current sync status as text, here "-1".
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_INFO", "Starting update process.", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                RevitTCPServerPlugin.result.statusSync = RevitTCPServerPlugin.currentSyncStatus.ToString();

                //Provisorischen Befehl abschließen
                RevitTCPServerPlugin.result.IsCompleted = true;
                // After these two lines the shared flags read as completed and not busy while the
                // switch below still has to run; the lines after the switch and the catch block
                // set the same values again.
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;


				// With no pending command the switch is skipped, and the method only resets the
				// shared state and returns Succeeded.
				if (RevitTCPServerPlugin.command != null)
                {
                    RevitTCPServerPlugin.Log(RevitTCPServerPlugin.command.text);
                    // The command text is matched exactly and case-sensitively; only the sync text
                    // does any work, and every other text falls to the default case.
                    switch (RevitTCPServerPlugin.command.text)
                    {
                        case "SYNC_FROM_DATABASE_TO_REVIT":
                            #region SyncFromDatabaseToRevit

                            // Materials are loaded before any value is written because
                            // SetParameter and SetElementOrTypeParameter resolve material-typed
                            // parameters by name through m_materialList.
                            FillMaterials(m_revit);

                            SkipElementsFailuresProcessor handler = new SkipElementsFailuresProcessor();
                            // Registering through the static Application method replaces the
                            // application-wide failures processor, so this handler is the one in
                            // place while the sync transaction commits.
                            Autodesk.Revit.ApplicationServices.Application.RegisterFailuresProcessor(handler);

                            // Runs the whole write; it handles its own exceptions inside the
                            // transaction, reporting them to the client and resetting the shared
                            // flags itself.
                            SyncElementsFromClientToRevit(m_revit);

                            DefaultFailuresProcessor dfp = new DefaultFailuresProcessor();
                            // After the sync returns, a DefaultFailuresProcessor is registered in
                            // place of the skipping one; if anything between the two registrations
                            // throws out to the catch below, this swap is not reached.
                            Autodesk.Revit.ApplicationServices.Application.RegisterFailuresProcessor(dfp);

                            // The active view is refreshed so the written values show without
                            // further action in the interface.
                            m_revit.ActiveUIDocument.RefreshActiveView();

                            // Clearing the command marks it as consumed; the lines after the
                            // switch clear it again for every case.
                            RevitTCPServerPlugin.command = null;

                            #endregion
                            break;
                        default:
                            //It seams that there is an unknown request coming from the Revit client
                            //This will be ignored, therefore reset the status and send back nothing at the moment
                            RevitTCPServerPlugin.Log("ErrorCode 8");
                            // The client receives code 8 for an unrecognised command text, and no
                            // model work is done.
                            RevitTCPServerPlugin.SendMessageToClient("Error", 8);
                            RevitTCPServerPlugin.isCompleted = true;
                            break;
                    }
                    
				}

                // Whatever case ran, the shared state ends the same way: sync status -1,
                // completed, no command, not busy.
                RevitTCPServerPlugin.currentSyncStatus = -1;

                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;

                return Result.Succeeded;
            }
            catch (Exception exc)
            {
                // Any exception not handled in the called methods ends here; it is logged, sent to
                // the client with code -1 and the text "Fehler", and the shared state is reset as
                // on the normal path before Failed is returned.
                RevitTCPServerPlugin.Log("Error", exc);
                RevitTCPServerPlugin.SendMessageToClient("Fehler", -1);

                RevitTCPServerPlugin.command = null;

                RevitTCPServerPlugin.result.IsCompleted = true;

                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;

                return Result.Failed;
            }
        }


        /// <summary>
        /// Handler with the signature of Revit's FailuresProcessing event. For errors it tries to
        /// resolve each one by deleting the failing elements and records the failures with their
        /// elements in RevitTCPServerPlugin.errorMessages; for lower severities it deletes every
        /// warning. The processing result it sets decides whether the transaction proceeds to
        /// commit or returns the failures to Revit's own handling.
        /// </summary>
        private void FailuresProcessing(object sender, Autodesk.Revit.DB.Events.FailuresProcessingEventArgs e)
        {
            FailuresAccessor fa = e.GetFailuresAccessor();
            // The document is needed further down to look up each failing element and read its
            // name.
            Document doc = fa.GetDocument();

            String transactionName = fa.GetTransactionName();


            FailureSeverity severity = fa.GetSeverity();

            bool needsCancelling = false;
            // Error and DocumentCorruption take the resolution path; every lower severity goes to
            // the warning-deleting branch at the bottom.
            if ((severity == FailureSeverity.Error) || (severity == FailureSeverity.DocumentCorruption))
            {
                // Only messages of Error severity are fetched; if none come back, needsCancelling
                // stays false and the result set below is ProceedWithCommit.
                IList<FailureMessageAccessor> failures = fa.GetFailureMessages(FailureSeverity.Error);
                if (failures.Count > 0)
                {
                    // The shared list is replaced only when at least one error message exists, so
                    // earlier messages stay in place when this event carries none.
                    RevitTCPServerPlugin.errorMessages = new List<RevitObjects.ErrorMessage>();

                    foreach (FailureMessageAccessor failure in failures)
                    {
                        FailureDefinitionId failureId = failure.GetFailureDefinitionId();

                        // Duplicate-value failures are recognised by the Guid of their definition
                        // id; they are resolved with their current resolution when permitted, and
                        // are neither recorded nor allowed to set needsCancelling.
                        if (failureId.Guid.Equals(Autodesk.Revit.DB.BuiltInFailures.GeneralFailures.DuplicateValue.Guid))
                        {
                            if (failure.HasResolutions())
                            {
                                if (fa.IsFailureResolutionPermitted(failure))
                                    fa.ResolveFailure(failure);
                            }

                            continue;
                        }

                        // For every other failure, deletion of the failing elements is chosen as
                        // the resolution; a failure without resolutions, a resolution that is not
                        // permitted, or an exception while resolving sets needsCancelling instead.
                        if (failure.HasResolutions())
                        {
                            if (fa.IsFailureResolutionPermitted(failure))
                            {
                                try
                                {
                                    failure.SetCurrentResolutionType(FailureResolutionType.DeleteElements);
                                    fa.ResolveFailure(failure);
                                }
                                catch (Exception exc)
                                {
                                    RevitTCPServerPlugin.Log("Error", exc);
                                    needsCancelling = true;
                                }
                            }
                            else
                            {
                                needsCancelling = true;
                            }
                        }
                        else
                        {
                            needsCancelling = true;
                        }

                        // Every non-duplicate failure is recorded with Revit's description text,
                        // whether it was resolved or not.
                        RevitObjects.ErrorMessage errorMessage = new RevitObjects.ErrorMessage(failure.GetDescriptionText());

                        List<RevitObjects.ErrorElement> errorElements = new List<RevitObjects.ErrorElement>();
                        foreach (ElementId eID in failure.GetFailingElementIds())
                        {
                            Element elem = RevitTCPServerPlugin.GetElement(doc, eID);
                            // Ids whose element cannot be found and ids of element types are left
                            // out, so a recorded message can end up with no element list.
                            if (elem == null || elem is ElementType)
                                continue;

                            // The element id is sent as its integer value in text form, for
                            // example id 123456 becomes "123456", paired with the element's name.
                            RevitObjects.ErrorElement errorElement = new RevitObjects.ErrorElement(eID.IntegerValue.ToString(), elem.Name);
                            errorElements.Add(errorElement);
                        }

                        // elements stays unset when no failing element passed the filter above.
                        if (errorElements.Count > 0)
                        {
                            errorMessage.elements = new RevitObjects.ErrorElement[errorElements.Count];
                            errorMessage.elements = errorElements.ToArray();
                        }

                        RevitTCPServerPlugin.errorMessages.Add(errorMessage);
                    }
                }

                // Continue hands the failures back to Revit's own handling, while
                // ProceedWithCommit lets the transaction go on to commit with the resolutions
                // applied above; a single unresolved failure is enough to choose Continue.
                if (needsCancelling)
                {
                    e.SetProcessingResult(FailureProcessingResult.Continue);
                }
                else
                {
                    e.SetProcessingResult(FailureProcessingResult.ProceedWithCommit);
                }
            }
            else
            {
                // For the warning path every message is fetched, whatever its severity.
                IList<FailureMessageAccessor> failures = fa.GetFailureMessages();

                // With nothing to handle, Revit's default processing continues unchanged.
                if (failures.Count == 0)
                {
                    e.SetProcessingResult(FailureProcessingResult.Continue);
                }
                else
                {
                    foreach (FailureMessageAccessor failure in failures)
                    {
                        // Each warning is deleted so it does not stop the commit, which is then
                        // allowed to proceed.
                        fa.DeleteWarning(failure);
                    }

                    e.SetProcessingResult(FailureProcessingResult.ProceedWithCommit);
                }

            }

            
        }


        #endregion


        /// <summary>
        /// Collects the document's Material elements by filtering the collector on the Material
        /// class and walking its iterator; the as-cast keeps out anything that is not a Material,
        /// so the list holds only materials, in collector order.
        /// </summary>
        private List<Autodesk.Revit.DB.Material> GetMaterials(Document doc)
        {
            List<Material> materials = new List<Material>();

            FilteredElementCollector collector = new FilteredElementCollector(doc);
            FilteredElementIterator iterator = collector.OfClass(typeof(Material)).GetElementIterator();
            // Reset places the iterator before the first element, so the first MoveNext yields it.
            iterator.Reset();
            while (iterator.MoveNext())
            {
                Material m = iterator.Current as Material;
                if (m != null)
                {
                    materials.Add(m);
                }
            }
            return materials;
        }

        /// <summary>
        /// Loads the active document's materials into m_materialList and sorts them by name; the
        /// new materials are appended to whatever the list already holds.
        /// </summary>
        private void FillMaterials(UIApplication app)
        {
            Document rvtDoc = app.ActiveUIDocument.Document;

            // Uses the UIApplication passed in rather than m_revit; when called from Execute both
            // refer to the same application.
            m_materialList.AddRange(GetMaterials(rvtDoc));
            // Names are ordered with string.CompareTo, a culture-aware comparison, so for example
            // "Brick" sorts before "Concrete".
            m_materialList.Sort((m1, m2) => m1.Name.CompareTo(m2.Name));
        }

        /// <summary>
        /// Linear search by exact, case-sensitive name: "Concrete" does not match "concrete".
        /// Returns the first matching material's id, or null when no name matches, which both
        /// callers treat as nothing to write.
        /// </summary>
        private ElementId GetMaterialByName(string materialName)
        {
            foreach (Material m in m_materialList)
            {
                if (m.Name == materialName)
                {
                    return m.Id;
                }
            }
            return null;
        }

        /// <summary>
        /// Writes the client's values into the active document. It fills the name lists, opens one
        /// transaction with its own failure options, and for each entry finds the element, checks
        /// group, pin and workset state, moves a type change to the front, and applies the values
        /// through the branch chosen by the entry's tag string and the element's class or category.
        /// Failed values are collected per element into RevitTCPServerPlugin.elementsWithErrors;
        /// everything is committed together at the end or rolled back together on an exception.
        /// </summary>
        private void SyncElementsFromClientToRevit(UIApplication app)
        {
            // The name lists must be filled before the loop, since every branch below chooses
            // between its own cases and the generic setters by membership in one of them.
            InitParamLists();

            // A single transaction covers all elements, so the commit at the end or the rollback
            // in the catch applies to the whole batch; its name comes from the plugin settings.
            Transaction trans = new Transaction(m_revit.ActiveUIDocument.Document, RTCPS.syncFromGInfoToRevit);

            FailureHandlingOptions failOpt = trans.GetFailureHandlingOptions();
            // The preprocessor is attached to the transaction's failure options, and the same
            // options object is passed again to Commit at the end.
            FailurePreproccessorHideAllErrors failureProcessor = new FailurePreproccessorHideAllErrors();

            failOpt.SetFailuresPreprocessor(failureProcessor);
            // Modal handling is not forced, so failure handling at commit is not pushed into a
            // modal dialog that blocks the commit call.
            failOpt.SetForcedModalHandling(false);

            trans.SetFailureHandlingOptions(failOpt);

            

            int loopCounter = 0;

            // The three categories are read once so the loop can compare category ids as integers
            // instead of fetching them per element.
            Autodesk.Revit.DB.Category doorCat = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Doors);
            Autodesk.Revit.DB.Category windowCat = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Windows);
            Autodesk.Revit.DB.Category stairCat = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Stairs);

            // A null list skips all work and only resets the progress value; an empty list starts
            // and commits a transaction with no changes.
            if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
            {
                try
                {
                    // Starting the transaction inside the try lets the catch roll it back if
                    // anything below throws.
                    trans.Start();

                    bool isWorkshared = (m_revit.ActiveUIDocument.Document.IsWorkshared);
                    // The dictionary maps workset ids to a flag that is used further down as
                    // whether elements on that workset may be processed; it is built once for the
                    // document.
                    Dictionary<int, bool> worksharedDict = RevitTCPServerPlugin.GetWorksharedDict(m_revit.ActiveUIDocument.Document);

                    // Progress starts at 0 and is raised once for each value handled inside a
                    // branch loop below, so it counts values, not elements.
                    RevitTCPServerPlugin.currentSyncStatus = 0;

                    // Entries are handled in the order the client sent them, all inside the one
                    // transaction.
                    foreach (RevitObjects.RevitElementToBeChangedOrShown rObject in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                    {
                        // Only entries with a non-empty tag string are looked at; an entry without
                        // one is skipped without any error report.
                        if (rObject.imageTargetFilePath != null && rObject.imageTargetFilePath != "")
                        {
                            // An error record is prepared for every tagged entry, keyed by the
                            // client's id, and is only added to the error list if the element is
                            // missing or some value failed.
                            RevitObjects.RevitElementToBeChangedOrShown errorElement = new RevitObjects.RevitElementToBeChangedOrShown(rObject.ID);
                            List<RevitObjects.RevitElementParameterToBeChanged> missingElemParams = new List<RevitObjects.RevitElementParameterToBeChanged>();

                            // The client's integer id is turned into an ElementId and looked up; a
                            // null result leads straight to the error handling after the branches.
                            ElementId elementId = new ElementId(rObject.ID);
                            Element element = RevitTCPServerPlugin.GetElement(app.ActiveUIDocument.Document, elementId);

                            if (element != null)
                            {
                                bool shouldProcess = true;

                                // An element in a group is not written at all and reports a single
                                // GROUPERROR entry under the shared any-parameter name instead of
                                // per-value failures.
                                Autodesk.Revit.DB.Group revitGroup = RevitTCPServerPlugin.GetGroup(element);
                                if (revitGroup != null)
                                {
                                    shouldProcess = false;
                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(RTCPS.anyParameter, "-", "GROUPERROR"));
                                }
                                else
                                {
                                    // A pinned element gets a PINNEDERROR entry and shouldProcess
                                    // false; the workset check that follows assigns shouldProcess
                                    // afresh when the element's workset is in the dictionary.
                                    if (element.Pinned)
                                    {
                                        shouldProcess = false;
                                        missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(RTCPS.anyParameter, "-", "PINNEDERROR"));
                                    }

                                    if (isWorkshared)
                                    {
                                        // Only a valid workset id present in the dictionary
                                        // changes the decision; other worksets, and documents that
                                        // are not workshared, keep the value from the checks
                                        // above.
                                        if (element.WorksetId != null && element.WorksetId.IntegerValue != ElementId.InvalidElementId.IntegerValue)
                                        {
                                            if (worksharedDict.ContainsKey(element.WorksetId.IntegerValue))
                                            {
                                                shouldProcess = worksharedDict[element.WorksetId.IntegerValue];
                                            }
                                        }
                                    }
                                }

                                if (shouldProcess)
                                {
                                    if (rObject.RevitElementParameterToBeChangedList != null)
                                    {
                                        // The first pass only detects whether any value targets
                                        // OBJECT_TYPE; the list is rebuilt only when one does.
                                        bool isTypeSet = false;
                                        foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                        {
                                            if (revitElementParameterToBeChanged.parameterToBeChanged == "OBJECT_TYPE")
                                            {
                                                isTypeSet = true;
                                            }
                                        }

                                        if (isTypeSet)
                                        {
                                            // Two passes rebuild the list with every OBJECT_TYPE
                                            // entry first and all others after, each group in its
                                            // original order; for example WIDTH, OBJECT_TYPE,
                                            // COMMENT becomes OBJECT_TYPE, WIDTH, COMMENT, so a
                                            // type change is applied before the values that follow
                                            // it.
                                            List<RevitObjects.RevitElementParameterToBeChanged> newRevitElementParameterToBeChangedList = new List<RevitObjects.RevitElementParameterToBeChanged>();

                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (revitElementParameterToBeChanged.parameterToBeChanged == "OBJECT_TYPE")
                                                {
                                                    newRevitElementParameterToBeChangedList.Add(revitElementParameterToBeChanged);
                                                }
                                            }

                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (revitElementParameterToBeChanged.parameterToBeChanged != "OBJECT_TYPE")
                                                {
                                                    newRevitElementParameterToBeChangedList.Add(revitElementParameterToBeChanged);
                                                }
                                            }
                                            // The reordered array replaces the entry's own list,
                                            // so the command object itself now holds the new
                                            // order.
                                            rObject.RevitElementParameterToBeChangedList = newRevitElementParameterToBeChangedList.ToArray();
                                        }

                                        // The tag checks are separate ifs, but since the tag holds
                                        // one string at most one of them matches. Most branches
                                        // also test the element's class or category, so a tag that
                                        // does not fit the element writes nothing and reports
                                        // nothing.
                                        if (rObject.imageTargetFilePath == "REVITDBWALL")
                                        {
                                            Autodesk.Revit.DB.Wall wall = element as Autodesk.Revit.DB.Wall;

                                            if (wall != null)
                                            {
                                                foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                {
                                                    // Names in the wall list are handled here and every
                                                    // other name goes to SetElementParameter by
                                                    // parameter name. Names in the list with no case
                                                    // below, such as WIDTH or LEVEL, are neither written
                                                    // nor reported.
                                                    if (defaultWallParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                    {
                                                        if (revitElementParameterToBeChanged.parameterToBeChanged == "WALLNUMBER")
                                                        {
                                                            // WALLNUMBER goes to the built-in Mark parameter;
                                                            // Set returning false adds the name and value to the
                                                            // failures.
                                                            if (!wall.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "WALLCOMMENT")
                                                        {
                                                            if (!wall.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // SetElementParameter adds its own failure entries
                                                        // to missingElemParams through the ref argument.
                                                        SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                    }
                                                    // One step of progress per value, whether it was
                                                    // written, failed or ignored.
                                                    RevitTCPServerPlugin.currentSyncStatus++;
                                                }
                                            }
                                        }

                                        if (rObject.imageTargetFilePath == "REVITDBSTAIR")
                                        {
                                            // Stairs are recognised by category id rather than by
                                            // class; otherwise the branch mirrors the wall one
                                            // with STAIRNUMBER and STAIRCOMMENT.
                                            if (element.Category.Id.IntegerValue == stairCat.Id.IntegerValue)
                                            {
                                                foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                {
                                                    if (defaultStairParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                    {
                                                        if (revitElementParameterToBeChanged.parameterToBeChanged == "STAIRNUMBER")
                                                        {
                                                            if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "STAIRCOMMENT")
                                                        {
                                                            if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                    }
                                                    RevitTCPServerPlugin.currentSyncStatus++;
                                                }
                                            }
                                        }

                                        if (rObject.imageTargetFilePath == "REVITDBROOM")
                                        {
                                            // Only Room elements pass the as-cast; an element of
                                            // another class with this tag is left untouched.
                                            Autodesk.Revit.DB.Architecture.Room room = element as Autodesk.Revit.DB.Architecture.Room;

                                            if (room != null)
                                            {
                                                foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                {
                                                    // Room names are mapped to built-in room parameters
                                                    // or, for OKFFB, OKRFB, FACTOR_TAXABILITY and
                                                    // PLASTER_DEDUCTION, to parameters looked up by
                                                    // name. Names outside the room list go to
                                                    // SetElementParameter with false as the fourth
                                                    // argument.
                                                    if (defaultRoomParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                    {
                                                        if (revitElementParameterToBeChanged.parameterToBeChanged == "ROOMNAME")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_NAME).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "ROOMNUMBER")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_NUMBER).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "ROOMCOMMENT")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "DEPARTMENT")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_DEPARTMENT).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "FINISH_BASE")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_FINISH_BASE).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "FINISH_CEILING")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_FINISH_CEILING).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "FINISH_WALL")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_FINISH_WALL).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "FINISH_FLOOR")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_FINISH_FLOOR).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "OKFFB")
                                                        {
                                                            // Looked up by the parameter's definition name; when
                                                            // the room has no such parameter, the value is
                                                            // skipped without an error entry. OKRFB below works
                                                            // the same way.
                                                            Parameter parameter = room.get_Parameter("OK FFB");

                                                            if (parameter != null)
                                                            {
                                                                if (!parameter.Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "OKRFB")
                                                        {
                                                            Parameter parameter = room.get_Parameter("OK RFB");

                                                            if (parameter != null)
                                                            {
                                                                if (!parameter.Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }

                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "OCCUPANCY")
                                                        {
                                                            if (!room.get_Parameter(BuiltInParameter.ROOM_OCCUPANCY).Set(revitElementParameterToBeChanged.newValueAsString))
                                                            {
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                            }
                                                        }
                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "FACTOR_TAXABILITY")
                                                        {
                                                            // When parsing fails, nothing is written and the
                                                            // value is reported as a failed parameter.
                                                            double factorTaxability = 0.00;

                                                            try
                                                            {
                                                                // A comma is replaced by a dot and the number is
                                                                // parsed with the invariant culture, so "0,75" and
                                                                // "0.75" both give 0.75 under any culture.
                                                                factorTaxability = Convert.ToDouble(revitElementParameterToBeChanged.newValueAsString.Replace(",", "."), CultureInfo.InvariantCulture);
                                                            }
                                                            catch (Exception exc)
                                                            {
                                                                RevitTCPServerPlugin.Log("Error", exc);
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                                continue;
                                                            }

                                                            // Reached only after a successful parse, and the
                                                            // parsed number rather than the text is written. As
                                                            // with OKFFB, a room without this parameter skips
                                                            // the value without an error entry.
                                                            Parameter parameter = room.get_Parameter("Faktor Anrechenbarkeit");

                                                            if (parameter != null)
                                                            {
                                                                if (!parameter.Set(factorTaxability))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }

                                                        else if (revitElementParameterToBeChanged.parameterToBeChanged == "PLASTER_DEDUCTION")
                                                        {
                                                            // Parsed as for FACTOR_TAXABILITY: "12,5" becomes
                                                            // "12.5" and then 12.5, while "1.234,5" becomes
                                                            // "1.234.5", fails to parse and is reported. The
                                                            // catch raises progress itself because continue
                                                            // skips the increment at the end of the loop.
                                                            double plasterDeduction = 0.00;

                                                            try
                                                            {
                                                                plasterDeduction = Convert.ToDouble(revitElementParameterToBeChanged.newValueAsString.Replace(",", "."), CultureInfo.InvariantCulture);
                                                            }
                                                            catch (Exception exc)
                                                            {
                                                                RevitTCPServerPlugin.Log("Error", exc);
                                                                missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                                continue;
                                                            }

                                                            Parameter parameter = room.get_Parameter("Putzabzug");

                                                            if (parameter != null)
                                                            {
                                                                if (!parameter.Set(plasterDeduction))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, false, ref missingElemParams);
                                                    }
                                                    RevitTCPServerPlugin.currentSyncStatus++;
                                                }
                                            }
                                        }

                                        if (rObject.imageTargetFilePath == "REVITDBFLOOR")
                                        {
                                            // The is-test and the later null check test the same
                                            // thing, so a Floor reaches the loop and any other
                                            // class does nothing.
                                            if (element is Autodesk.Revit.DB.Floor)
                                            {
                                                Autodesk.Revit.DB.Floor floor = element as Autodesk.Revit.DB.Floor;

                                                if (floor != null)
                                                {
                                                    foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                    {
                                                        if (defaultFloorParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                        {
                                                            if (revitElementParameterToBeChanged.parameterToBeChanged == "FLOORNAME")
                                                            {
                                                                try
                                                                {
                                                                    // Renaming goes through the Name property; Revit
                                                                    // signals a refused name by throwing, so the
                                                                    // exception is caught and only this value is
                                                                    // reported.
                                                                    floor.Name = revitElementParameterToBeChanged.newValueAsString;
                                                                }
                                                                catch (Exception exc)
                                                                {
                                                                    RevitTCPServerPlugin.Log("Error", exc);
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                            else if (revitElementParameterToBeChanged.parameterToBeChanged == "FLOORNUMBER")
                                                            {
                                                                if (!floor.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                            else if (revitElementParameterToBeChanged.parameterToBeChanged == "FLOORCOMMENT")
                                                            {
                                                                if (!floor.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                        }
                                                        RevitTCPServerPlugin.currentSyncStatus++;
                                                    }
                                                }
                                            }
                                        }

                                        // Levels have LEVELNAME as their only special case; the
                                        // other names in the level list are ignored, and names
                                        // outside it go to SetElementParameter with false.
                                        if (rObject.imageTargetFilePath == "REVITDBLEVEL")
                                        {
                                            if (element is Autodesk.Revit.DB.Level)
                                            {
                                                Autodesk.Revit.DB.Level level = element as Autodesk.Revit.DB.Level;

                                                if (level != null)
                                                {
                                                    foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                    {
                                                        if (defaultLevelParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                        {
                                                            if (revitElementParameterToBeChanged.parameterToBeChanged == "LEVELNAME")
                                                            {
                                                                try
                                                                {
                                                                    // A refused level name throws; the exception is
                                                                    // logged and only this value is reported.
                                                                    level.Name = revitElementParameterToBeChanged.newValueAsString;
                                                                }
                                                                catch (Exception exc)
                                                                {
                                                                    RevitTCPServerPlugin.Log("Error", exc);
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, false, ref missingElemParams);
                                                        }
                                                        RevitTCPServerPlugin.currentSyncStatus++;
                                                    }
                                                }
                                            }
                                        }

                                        // Roofs match on RoofBase, so every roof class deriving
                                        // from it takes this branch with ROOFNUMBER and
                                        // ROOFCOMMENT.
                                        if (rObject.imageTargetFilePath == "REVITDBROOF")
                                        {
                                            if (element is Autodesk.Revit.DB.RoofBase)
                                            {
                                                Autodesk.Revit.DB.RoofBase roofbase = element as Autodesk.Revit.DB.RoofBase;

                                                if (roofbase != null)
                                                {
                                                    foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                    {
                                                        if (defaultRoofParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                        {
                                                            if (revitElementParameterToBeChanged.parameterToBeChanged == "ROOFNUMBER")
                                                            {
                                                                if (!roofbase.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                            else if (revitElementParameterToBeChanged.parameterToBeChanged == "ROOFCOMMENT")
                                                            {
                                                                if (!roofbase.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                        }
                                                        RevitTCPServerPlugin.currentSyncStatus++;
                                                    }
                                                }
                                            }
                                        }

                                        // Door, window and equipment tags are honoured only for
                                        // FamilyInstance elements: doors and windows are told
                                        // apart by category, and any other family instance can
                                        // only take the equipment tag.
                                        if (element is Autodesk.Revit.DB.FamilyInstance)
                                        {
                                            Autodesk.Revit.DB.FamilyInstance father = element as Autodesk.Revit.DB.FamilyInstance;

                                            if (father != null)
                                            {
                                                // Category ids are compared as integers with the
                                                // door and window categories read before the loop.
                                                if (father.Category.Id.IntegerValue == doorCat.Id.IntegerValue || father.Category.Id.IntegerValue == windowCat.Id.IntegerValue)
                                                {
                                                    // A door tag on a window passes the outer category
                                                    // test but writes nothing, and so does the reverse.
                                                    if (rObject.imageTargetFilePath == "REVITDBDOOR")
                                                    {
                                                        if (father.Category.Id.IntegerValue == doorCat.Id.IntegerValue)
                                                        {
                                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                            {
                                                                if (defaultDoorParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                                {
                                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "DOORNUMBER")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "DOORCOMMENT")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    // Names outside the door list may belong to the
                                                                    // instance or to its family type, so the combined
                                                                    // setter is used here and in the window and
                                                                    // equipment branches.
                                                                    SetElementOrTypeParameter(father, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, ref missingElemParams);
                                                                }
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                            }
                                                        }
                                                    }
                                                    // A separate if; since the tag cannot equal both
                                                    // strings, at most one of the door and window loops
                                                    // runs.
                                                    if (rObject.imageTargetFilePath == "REVITDBWINDOW")
                                                    {
                                                        if (father.Category.Id.IntegerValue == windowCat.Id.IntegerValue)
                                                        {
                                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                            {
                                                                if (defaultWindowParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                                {
                                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "WINDOWNUMBER")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "WINDOWCOMMENT")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    SetElementOrTypeParameter(father, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, ref missingElemParams);
                                                                }
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                            }
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    // Other family instances act only on the equipment
                                                    // tag; any other tag on them falls through to the
                                                    // later tag checks, some of which do not test the
                                                    // class.
                                                    if (rObject.imageTargetFilePath == "REVITDBEQUIPMENT")
                                                    {
                                                        // Annotation symbols are family instances too; they
                                                        // skip the equipment mapping and send every value,
                                                        // listed names included, to SetElementParameter.
                                                        if (!(father is Autodesk.Revit.DB.AnnotationSymbol))
                                                        {
                                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                            {
                                                                if (defaultEquipmentParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                                {
                                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NUMBER")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "COMMENT")
                                                                    {
                                                                        if (!father.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                                        {
                                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                        }
                                                                    }
                                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "OBJECT_TYPE")
                                                                    {
                                                                        // OBJECT_TYPE switches the instance to a valid type
                                                                        // whose name equals the value. Every valid type is
                                                                        // checked and ChangeTypeId is called on each match,
                                                                        // so if several share the name the last one wins,
                                                                        // and if none matches nothing is written and nothing
                                                                        // is reported.
                                                                        ICollection<ElementId> typeIDs = father.GetValidTypes();

                                                                        foreach (ElementId typeID in typeIDs)
                                                                        {
                                                                            Element type = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, typeID);

                                                                            if (type != null)
                                                                            {
                                                                                // Type names are compared exactly and
                                                                                // case-sensitively.
                                                                                if (type.Name == revitElementParameterToBeChanged.newValueAsString)
                                                                                {
                                                                                    try
                                                                                    {
                                                                                        // Because OBJECT_TYPE entries were moved to the
                                                                                        // front, the values after it are written once the
                                                                                        // new type is in place.
                                                                                        father.ChangeTypeId(typeID);
                                                                                    }
                                                                                    catch (Exception exc)
                                                                                    {
                                                                                        RevitTCPServerPlugin.Log("Error", exc);
                                                                                        missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    SetElementOrTypeParameter(father, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, ref missingElemParams);
                                                                }
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                            {
                                                                SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                                RevitTCPServerPlugin.currentSyncStatus++;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Areas map AREANUMBER to the built-in room-number
                                        // parameter and AREACOMMENT to comments; unlike the room
                                        // branch, a missing parameter is reported as a failure
                                        // here.
                                        if (rObject.imageTargetFilePath == "REVITDBAREA")
                                        {
                                            if (element is Autodesk.Revit.DB.Area)
                                            {
                                                Autodesk.Revit.DB.Area area = element as Autodesk.Revit.DB.Area;

                                                if (area != null)
                                                {
                                                    foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                                    {
                                                        if (defaultAreaParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                        {
                                                            if (revitElementParameterToBeChanged.parameterToBeChanged == "AREANUMBER")
                                                            {
                                                                // The built-in lookup can return null, so that case
                                                                // is handled and reported as a failed value.
                                                                Parameter parameter = area.get_Parameter(BuiltInParameter.ROOM_NUMBER);

                                                                if (parameter != null)
                                                                {
                                                                    if (!parameter.Set(revitElementParameterToBeChanged.newValueAsString))
                                                                    {
                                                                        missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                            else if (revitElementParameterToBeChanged.parameterToBeChanged == "AREACOMMENT")
                                                            {
                                                                Parameter parameter = area.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);

                                                                if (parameter != null)
                                                                {
                                                                    if (!parameter.Set(revitElementParameterToBeChanged.newValueAsString))
                                                                    {
                                                                        missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                        }
                                                        RevitTCPServerPlugin.currentSyncStatus++;
                                                    }
                                                }
                                            }
                                        }
                                        // The common tag does not test the element's class; NUMBER
                                        // and FREECOMMENT go to Mark and comments, while NAME is
                                        // in the list but has no case, so it is ignored.
                                        if (rObject.imageTargetFilePath == "REVITDBCOMMON")
                                        {
                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (defaultCustomParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                {
                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NUMBER")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "FREECOMMENT")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                }
                                                RevitTCPServerPlugin.currentSyncStatus++;
                                            }
                                        }
                                        // Material entries are renamed through Name; NUMBER and
                                        // COMMENT use the Mark and comment parameters as in the
                                        // other branches.
                                        if (rObject.imageTargetFilePath == "REVITDBMATERIAL")
                                        {
                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (defaultMaterialParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                {
                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NAME")
                                                    {
                                                        try
                                                        {
                                                            // Revit can refuse a rename with an exception, which
                                                            // is caught and reported for this value only.
                                                            element.Name = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "NUMBER")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "COMMENT")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                }
                                                RevitTCPServerPlugin.currentSyncStatus++;
                                            }
                                        }

                                        // Handled like the material tag; AREA is in this list but
                                        // has no case, so it is ignored.
                                        if (rObject.imageTargetFilePath == "REVITDBMEPROOM")
                                        {
                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (defaultMEPRoomParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                {
                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NAME")
                                                    {
                                                        try
                                                        {
                                                            element.Name = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "NUMBER")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "COMMENT")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }

                                                }
                                                else
                                                {
                                                    SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                }
                                                RevitTCPServerPlugin.currentSyncStatus++;
                                            }
                                        }
                                        // Project entries expect the ProjectInfo element: each
                                        // special name sets a ProjectInfo property, and when the
                                        // element is of another class the as-cast gives null, the
                                        // property access throws and the value is reported.
                                        if (rObject.imageTargetFilePath == "REVITDBPROJECT")
                                        {
                                            foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (defaultProjectParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                {
                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NAME")
                                                    {
                                                        try
                                                        {
                                                            element.Name = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "NUMBER")
                                                    {
                                                        // Each ProjectInfo property is set inside its own
                                                        // try, so one refused value does not stop the
                                                        // others.
                                                        try
                                                        {
                                                            (element as ProjectInfo).Number = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "CLIENTNAME")
                                                    {
                                                        try
                                                        {
                                                            (element as ProjectInfo).ClientName = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "ADDRESS")
                                                    {
                                                        try
                                                        {
                                                            (element as ProjectInfo).Address = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "STATUS")
                                                    {
                                                        try
                                                        {
                                                            (element as ProjectInfo).Status = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "DATUM")
                                                    {
                                                        try
                                                        {
                                                            (element as ProjectInfo).IssueDate = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }

                                                }
                                                else
                                                {
                                                    SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                }
                                                RevitTCPServerPlugin.currentSyncStatus++;
                                            }
                                        }
										
										// The three MEP system tags share one mapping: NAME
										// through the Name property and COMMENT through the
										// comments parameter.
										if (rObject.imageTargetFilePath == "REVITDBMEPCIRCUIT" || rObject.imageTargetFilePath == "REVITDBMEPPIPESYSTEM" || rObject.imageTargetFilePath == "REVITDBMEPAIRSYSTEM")
										{
											foreach (RevitObjects.RevitElementParameterToBeChanged revitElementParameterToBeChanged in rObject.RevitElementParameterToBeChangedList)
                                            {
                                                if (defaultMEPSystemParams.Contains(revitElementParameterToBeChanged.parameterToBeChanged))
                                                {
                                                    if (revitElementParameterToBeChanged.parameterToBeChanged == "NAME")
                                                    {
                                                        try
                                                        {
                                                            element.Name = revitElementParameterToBeChanged.newValueAsString;
                                                        }
                                                        catch (Exception exc)
                                                        {
                                                            RevitTCPServerPlugin.Log("Error", exc);
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }
                                                    else if (revitElementParameterToBeChanged.parameterToBeChanged == "COMMENT")
                                                    {
                                                        if (!element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set(revitElementParameterToBeChanged.newValueAsString))
                                                        {
                                                            missingElemParams.Add(new RevitObjects.RevitElementParameterToBeChanged(revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString));
                                                        }
                                                    }

                                                }
                                                else
                                                {
                                                    SetElementParameter(element, revitElementParameterToBeChanged.parameterToBeChanged, revitElementParameterToBeChanged.newValueAsString, true, ref missingElemParams);
                                                }
                                                RevitTCPServerPlugin.currentSyncStatus++;
                                            }
										}
                                        // Counts entries that passed the group, pin and workset
                                        // checks and reached the branches.
                                        loopCounter++;
                                    }
                                }
                            }

                            // A missing element is reported with no value list and the loop moves
                            // on; an element with failed values gets them attached as an array.
                            // Entries skipped by the workset check alone add no failure entry and
                            // are not reported.
                            if (missingElemParams.Count > 0 || element == null)
                            {
                                if (element == null)
                                {
                                    // The prepared record goes out carrying only the client's id,
                                    // marking an id that no longer resolves to an element.
                                    RevitTCPServerPlugin.elementsWithErrors.Add(errorElement);
                                    continue;
                                }
                                else if(missingElemParams.Count > 0)
                                {
                                    // missingElemParams holds group, pin and value failures alike,
                                    // in the order they were added.
                                    errorElement.RevitElementParameterToBeChangedList = new RevitObjects.RevitElementParameterToBeChanged[missingElemParams.Count];
                                    errorElement.RevitElementParameterToBeChangedList = missingElemParams.ToArray();
                                    RevitTCPServerPlugin.elementsWithErrors.Add(errorElement);
                                }
                            }
                        }
                    }

                    // Commit runs only after every entry has been handled, with the failure
                    // options set on the transaction at the start; the progress value then returns
                    // to -1.
                    trans.Commit(failOpt);

                    RevitTCPServerPlugin.currentSyncStatus = -1;
                }
                catch (Exception exc)
                {
                    RevitTCPServerPlugin.Log("Could not update Revit elements. Exception: " + exc);
                    // Any exception inside the loop rolls back the whole transaction, so values
                    // already written for earlier elements are discarded too.
                    trans.RollBack();

                    // The client receives the inner exception and stack trace with code -1, and
                    // the shared flags are reset; since the exception is handled here, Execute
                    // continues along its normal path afterwards.
                    RevitTCPServerPlugin.SendMessageToClient("Could not update Revit elements. Exception: " + exc.InnerException + ", " + exc.StackTrace, -1);
                    RevitTCPServerPlugin.isCompleted = true;
                    RevitTCPServerPlugin.isBusy = false;
                    RevitTCPServerPlugin.command = null;

                    RevitTCPServerPlugin.currentSyncStatus = -1;
                }
            }
            else
            {
                // Reached when the command carries no element list; only a log entry is written.
                RevitTCPServerPlugin.currentSyncStatus = -1;
                RevitTCPServerPlugin.Log("Liste der nach Revit zu uebertragenden Elemente ist leer.");
            }
        }

        /// <summary>
        /// Generic setter that finds a parameter by name on an element or an element type and
        /// converts the text by the parameter's storage type. It adds an entry to missingParams
        /// when a write fails or throws; a missing or read-only parameter, an unknown material
        /// name, ElementId storage and double types other than those handled below add no entry.
        /// </summary>
        private void SetParameter(Element elementOrElementType, string parameterToBeChanged, string newValueAsString, ref List<RevitObjects.RevitElementParameterToBeChanged> missingParams)
        {
            try
            {
                // Returns a parameter whose definition has that name, or null, in which case
                // nothing is written and nothing is reported.
                Parameter parameter = elementOrElementType.get_Parameter(parameterToBeChanged);

                if(parameter != null)
                {
                    // A read-only parameter is passed over quietly; no entry is added.
                    bool isReadOnly = false;
                    isReadOnly = parameter.IsReadOnly;

                    if (!isReadOnly)
                    {
                        // Material parameters hold an ElementId, so the text is resolved through
                        // GetMaterialByName; an unknown name writes nothing.
                        if (parameter.Definition.ParameterType == ParameterType.Material)
                        {
                            ElementId materialID = GetMaterialByName(newValueAsString);
                            if (materialID != null)
                            {
                                try
                                {
                                    if (!parameter.Set(materialID))
                                    {
                                        missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                    }
                                }
                                catch (Exception exc)
                                {
                                    RevitTCPServerPlugin.Log("Error", exc);
                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                }
                            }
                        }
                        else
                        {
                            switch (parameter.StorageType)
                            {
                                // ElementId parameters that are not material-typed are not
                                // written.
                                case StorageType.ElementId:
                                    break;

                                case StorageType.String:
                                    {
                                        // String parameters take the text as is; Set returning
                                        // false adds a failure entry.
                                        if (!parameter.Set(newValueAsString))
                                        {
                                            missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                        }
                                    }
                                    break;

                                case StorageType.Integer:
                                    {
                                        try
                                        {
                                            // Convert.ToInt32 parses with the current culture and
                                            // accepts only whole numbers: "12" gives 12, while
                                            // "12.5" throws and is reported.
                                            if (!parameter.Set(Convert.ToInt32(newValueAsString)))
                                            {
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                        catch (Exception exc)
                                        {
                                            RevitTCPServerPlugin.Log("Error", exc);
                                            missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                        }
                                    }
                                    break;

                                case StorageType.Double:
                                    {
                                        ParameterType parameterType = parameter.Definition.ParameterType;

                                        // Length, area and volume are written as display text with
                                        // the unit suffix of the current value, so plain numbers
                                        // are read in the parameter's current display unit.
                                        if (parameterType == ParameterType.Length || parameterType == ParameterType.Area || parameterType == ParameterType.Volume)
                                        {
                                            try
                                            {
                                                // The suffix is everything from the first space of
                                                // the current display text: "2500 mm" yields " mm",
                                                // and a new value "3000" becomes "3000 mm"; display
                                                // text without a space yields an empty suffix and
                                                // the number is sent alone.
                                                string strUnit = parameter.AsValueString();
                                                int iPos = strUnit.IndexOf(" ");
                                                string strRemainder = "";
                                                if (iPos > -1)
                                                {
                                                    strRemainder = strUnit.Substring(iPos);
                                                }
                                                // SetValueString returns false when it cannot read
                                                // the text; a comma is then swapped for a dot and
                                                // the write tried once more, so "2,5" with suffix "
                                                // m" is retried as "2.5 m". A failure after the
                                                // retry is reported with the dotted value.
                                                if (!parameter.SetValueString(newValueAsString + strRemainder))
                                                {
                                                //Check new value if the "," instand of "." creates trouble
                                                    if (newValueAsString.IndexOf(",") > -1)
                                                    {
                                                        newValueAsString = newValueAsString.Replace(",", ".");
                                                    }
                                                    if (!parameter.SetValueString(newValueAsString + strRemainder))
                                                    {
                                                        missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                                    }
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                RevitTCPServerPlugin.Log("Error", exc);
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                        else if (parameterType == ParameterType.Number || parameterType == ParameterType.Angle || parameterType == (ParameterType)172)
                                        {
                                            try
                                            {
                                                if (!parameter.Set(Convert.ToDouble(newValueAsString)))
                                                {
                                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                RevitTCPServerPlugin.Log("Error", exc);
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Exceptions not caught further in, for instance from the lookup or the Definition
                // access, are logged and reported for this value.
                RevitTCPServerPlugin.Log("Error", exc);
                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
            }
        }

        /// <summary>
        /// Reports the name as missing when the element itself has no parameter of that name, and
        /// otherwise leaves conversion and writing to SetParameter; the element's type is not
        /// searched.
        /// </summary>
        private void SetElementParameter(Element elem, string parameterToBeChanged, string newValueAsString, bool setTypeParams, ref List<RevitObjects.RevitElementParameterToBeChanged> missingParams)
        {
            try
            {
                // This lookup only decides between delegating and reporting; SetParameter looks
                // the parameter up again itself.
                Parameter param = elem.get_Parameter(parameterToBeChanged);

                if (param != null)
                {
                    SetParameter(elem, parameterToBeChanged, newValueAsString, ref missingParams);
                }
                else
                {
                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                }
            }
            catch (Exception exc)
            {
                RevitTCPServerPlugin.Log("Error", exc);
                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
            }
        }

        /// <summary>
        /// Setter for family instances that looks for the parameter on the instance first and on
        /// its family type second. An instance parameter is written directly; one found only on the
        /// type gets a TYPEERROR entry, and one found on neither gets NOTEXISTINGERROR.
        /// </summary>
        private void SetElementOrTypeParameter(Autodesk.Revit.DB.FamilyInstance famInst, string parameterToBeChanged, string newValueAsString, ref List<RevitObjects.RevitElementParameterToBeChanged> missingParams)
        {
            try
            {
                Parameter parameter = famInst.get_Parameter(parameterToBeChanged);

                if (parameter != null)
                {
                    bool isReadOnly = false;
                    isReadOnly = parameter.IsReadOnly;

                    // A read-only instance parameter ends the call with nothing written and
                    // nothing reported.
                    if (!isReadOnly)
                    {
                        // As in SetParameter, an unknown material name writes nothing and adds no
                        // entry.
                        if (parameter.Definition.ParameterType == ParameterType.Material)
                        {
                            ElementId materialID = GetMaterialByName(newValueAsString);
                            if (materialID != null)
                            {
                                try
                                {
                                    if (!parameter.Set(materialID))
                                    {
                                        missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                    }
                                }
                                catch (Exception exc)
                                {
                                    RevitTCPServerPlugin.Log("Error", exc);
                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                }
                            }
                        }
                        else
                        {
                            // Instances without a host go through SetParameter with its
                            // unit-suffix handling for lengths; hosted instances use the switch
                            // below, where Length parameters are skipped entirely.
                            if (famInst.Host == null)//stand alone family instance 
                            {
                                SetParameter(famInst, parameterToBeChanged, newValueAsString, ref missingParams);
                            }
                            else if (parameter.Definition.ParameterType != Autodesk.Revit.DB.ParameterType.Length)
                            {
                                // The storage type picks the conversion; ElementId parameters are
                                // skipped.
                                switch (parameter.StorageType)
                                {
                                    case StorageType.ElementId:
                                        break;

                                    case StorageType.String:
                                        {
                                            try
                                            {
                                                if (!parameter.Set(newValueAsString))
                                                {
                                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                RevitTCPServerPlugin.Log("Error", exc);
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                        break;

                                    case StorageType.Integer:
                                        {
                                            try
                                            {
                                                // Same whole-number parse as in SetParameter: "3"
                                                // works, while "3,0" throws and is reported.
                                                if (!parameter.Set(Convert.ToInt32(newValueAsString)))
                                                {
                                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                RevitTCPServerPlugin.Log("Error", exc);
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                        break;

                                    case StorageType.Double:
                                        {
                                            try
                                            {
                                                // No unit suffix is added on this path; the text is
                                                // passed to SetValueString unchanged.
                                                if (!parameter.SetValueString(newValueAsString))
                                                {
                                                    missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                RevitTCPServerPlugin.Log("Error", exc);
                                                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
                                            }
                                        }
                                        break;
                                    default:
                                        break;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Not found on the instance, so the family type is tried; a type value is
                    // shared by every instance of that type.
                    Parameter paramSymbol = famInst.Symbol.get_Parameter(parameterToBeChanged);

                    if (paramSymbol != null)
                    {
                        // TYPEERROR is added before any write is tried and stays even when the
                        // type write below succeeds, so the result lists the value under TYPEERROR
                        // either way.
                        missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString, "TYPEERROR"));

                        bool isReadOnly = false;
                        isReadOnly = paramSymbol.IsReadOnly;

                        if (!isReadOnly)
                        {
                            // Material and length type parameters are not written; other types go
                            // through SetParameter on the type, which can add a second entry if
                            // that write fails.
                            if (paramSymbol.Definition.ParameterType != ParameterType.Material && paramSymbol.Definition.ParameterType != ParameterType.Length)
                            {
                                SetParameter(famInst.Symbol, parameterToBeChanged, newValueAsString, ref missingParams);
                            }
                        }
                    }
                    else
                    {
                        // Neither the instance nor its type has a parameter of that name.
                        missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString, "NOTEXISTINGERROR"));
                    }
                }
            }
            catch (Exception exc)
            {
                RevitTCPServerPlugin.Log("Error", exc);
                missingParams.Add(new RevitObjects.RevitElementParameterToBeChanged(parameterToBeChanged, newValueAsString));
            }
        }
        
        /// <summary>
        /// Appends the fixed name sets to their lists. In SyncElementsFromClientToRevit each name
        /// decides whether a value goes to that kind's own cases or to the generic setters; calling
        /// this again appends the same names once more, which leaves List.Contains results
        /// unchanged.
        /// </summary>
        private void InitParamLists()
        {
            // The room list holds both names with a written case and names the room branch accepts
            // but ignores, such as WIDTH, LEVEL or PHASE.
            string[] RoomParams = {"WIDTH", "LENGTH", "AREA", "HEIGHTABOVECEILING", "HEIGHT",
                                    "ROOMNAME", "ROOMNUMBER", "ROOMCOMMENT", "LEVEL", "ROOMUPPERLEVEL", "ROOMUPPEROFFSET", "ROOMLOWERFFSET","PERIMETER", "CATEGORY", 
                                    "ROOMKEY", "TAXABILITY", "DEDUCTION", "OCCUPANCY", "DEPARTMENT", "FINISH_BASE", "FINISH_CEILING",
                                    "FINISH_WALL", "FINISH_FLOOR", "FACTOR_TAXABILITY", "PLASTER_DEDUCTION", "DESIGN_OPTION", "PHASE", "DESIGN_OPTION", "OKFFB", "OKRFB", "BUILDING", "AREAOBJECT"
                                };
            defaultRoomParams.AddRange(RoomParams);

            string[] DoorParams = {"WIDTH", "HEIGHT", "ROOM", "TOROOM", "FROMROOM",
                                    "DOORNUMBER", "DOORCOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING"
                                };
            defaultDoorParams.AddRange(DoorParams);

            string[] WindowParams = {"WIDTH", "HEIGHT", "ROOM", "TOROOM", "FROMROOM",
                                    "WINDOWNUMBER", "WINDOWCOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING"
                                };
            defaultWindowParams.AddRange(WindowParams);

            // OBJECT_TYPE must stay in the equipment list, since the type change exists only as an
            // equipment case.
            string[] EquipmentParams = {"WIDTH", "HEIGHT", "ROOM",
                                    "NUMBER", "COMMENT", "LEVEL", "CATEGORY", "PHASE", "DESIGN_OPTION", "BUILDING", "OBJECT_TYPE", "AREAOBJECT", "SUPERCOMPONENTID", "FAMILYNAME", "TYPENAME"
                                };
            defaultEquipmentParams.AddRange(EquipmentParams);

            string[] FloorParams = {"FLOORELEVATION", "FLOORNAME", "FLOORNUMBER", "FLOORCOMMENT", "LEVEL", "FLOORAREA",
                                    "FLOORTHICKNESS", "PHASE", "DESIGN_OPTION", "BUILDING"
                                };
            defaultFloorParams.AddRange(FloorParams);

            string[] LevelParams = {"LEVELELEVATION", "LEVELNAME", "PHASE", "DESIGN_OPTION", "BUILDING"};
            defaultLevelParams.AddRange(LevelParams);

            string[] StairParams = {"RISERCOUNT", "RISER", "TREAD",
                                    "STAIRNUMBER", "STAIRCOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING"
                                };
            defaultStairParams.AddRange(StairParams);

            // ROOFNAME is listed but the roof branch has no case for it, so a roof name sent by
            // the client is ignored.
            string[] RoofParams = {"ROOFNAME", "ROOFNUMBER", "ROOFCOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING"};
            defaultRoofParams.AddRange(RoofParams);

            // WIDTH, LENGTH, HEIGHT and RADIUS are in the wall list, so a wall value with one of
            // these names never reaches the generic setter, even if a parameter of that name
            // exists.
            string[] WallParams = {"WIDTH", "LENGTH", "HEIGHT", "RADIUS",
                                    "WALLNUMBER", "WALLCOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING"
                                };
            defaultWallParams.AddRange(WallParams);

            string[] PhaseParams = {"NAME", "BUILDING"};
            defaultPhaseParams.AddRange(PhaseParams);

            string[] DesignOptionParams = {"NAME", "BUILDING"};
            defaultDesignOptionParams.AddRange(DesignOptionParams);

            // DATUM is the name the project branch uses for the issue date; LATITUDE, LONGITUDE,
            // ISMETRIC and BUILDING are accepted there but not written.
            string[] ProjectParams = {"CLIENTNAME", "ADDRESS", "DATUM", "LATITUDE",
                                        "LONGITUDE", "NAME", "NUMBER", "STATUS", "ISMETRIC", "BUILDING"
                                    };
            defaultProjectParams.AddRange(ProjectParams);

            string[] AreaParams = {"AREA", "PERIMETER",
                                    "AREANAME", "AREANUMBER", "AREACOMMENT", "LEVEL", "PHASE", "DESIGN_OPTION", "BUILDING", "ROOM"
                                };
            defaultAreaParams.AddRange(AreaParams);

            // FREECOMMENT, not COMMENT, is the comment name for the common tag.
            string[] CustomParams = {"NAME", "NUMBER", "FREECOMMENT"};
            defaultCustomParams.AddRange(CustomParams);

            string[] MaterialParams = {"NAME", "NUMBER", "COMMENT"};
            defaultMaterialParams.AddRange(MaterialParams);

            string[] MEPRoomParams = {"NAME", "NUMBER", "COMMENT", "AREA"};
            defaultMEPRoomParams.AddRange(MEPRoomParams);
			
			string[] MEPSystemParams = {"NAME", "COMMENT"};
            defaultMEPSystemParams.AddRange(MEPSystemParams);
		}

        /// <summary>
        /// Name sets filled by InitParamLists; each is read with Contains by its kind's branch,
        /// which keeps a listed name away from the generic setters.
        /// </summary>
        private List<string> defaultRoomParams = new List<string>();
        private List<string> defaultDoorParams = new List<string>();
        private List<string> defaultWindowParams = new List<string>();
        private List<string> defaultEquipmentParams = new List<string>();
        private List<string> defaultFloorParams = new List<string>();
        private List<string> defaultLevelParams = new List<string>();
        private List<string> defaultStairParams = new List<string>();
        private List<string> defaultRoofParams = new List<string>();
        private List<string> defaultWallParams = new List<string>();
        private List<string> defaultPhaseParams = new List<string>();
        private List<string> defaultDesignOptionParams = new List<string>();
        private List<string> defaultProjectParams = new List<string>();
        private List<string> defaultAreaParams = new List<string>();
        private List<string> defaultCustomParams = new List<string>();
        private List<string> defaultMaterialParams = new List<string>();
        private List<string> defaultMEPRoomParams = new List<string>();
        private List<string> defaultMEPSystemParams = new List<string>();
        /// <summary>
        /// The active document's materials sorted by name, filled by FillMaterials and searched by
        /// GetMaterialByName for material-typed parameters.
        /// </summary>
        private List<Material> m_materialList = new List<Material>();
    }
}
