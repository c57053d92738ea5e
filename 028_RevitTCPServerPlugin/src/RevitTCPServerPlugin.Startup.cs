/*
 * Starts the plug-in inside Revit and connects a TCP server to Revit's Idling event. Each request
 * received by the server is decoded as UTF-8 text and passed to Execute_hiddenFile2014. Commands
 * that GetCommandModus marks as Document are not run there; application_Idling picks them up from
 * the shared static command field and runs them on Revit's API thread. The static fields command,
 * result, isBusy, commandModus and isCompleted coordinate those two sides. DocumentChanged records
 * added, modified and deleted element ids for each document path.
 * GetModifiedAddedOrDeletedCADHandles hands those ids out and clears them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Windows.Automation;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using RevitObjects;
using log4net.Appender;

using log4net.Layout;
using log4net.Repository.Hierarchy;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Receive buffer of the TCP server; a request must arrive in one piece.
        /// </summary>
        private const int bufferSize = 1048576;
        /// <summary>
        /// Passed to revitServer.Start as the listen backlog.
        /// </summary>
        private const int backlog = 10;

        public static BackgroundWorker backgroundWorker1 = null;

        /// <summary>
        /// Starts the plug-in when Revit loads it: the log, the port from Port.xml, the ribbon
        /// button, the Revit events and the TCP server whose requests are handled by
        /// Execute_hiddenFile2014 and run on Revit's API thread by application_Idling.
        /// </summary>
        public Result OnStartup(UIControlledApplication application)
        {
            m_revit = application;
            // InitLog runs outside the try block, so an exception while configuring the log leaves
            // OnStartup by exception instead of returning Result.Failed.
            InitLog();
            Log("OnStartup");
            try
            {
                ReadPortNumber();
                SetPluginVersion();
                // The version, flavour and build are stored statically so that result objects can
                // report them, for example in GetModifiedAddedOrDeletedCADHandles.
                revitVersion = application.ControlledApplication.VersionNumber;
                revitFlavour = application.ControlledApplication.Product.ToString();
                revitBuild = application.ControlledApplication.VersionBuild;
                CreatePanel(application);
                SetMainWindow();

                application.ControlledApplication.DocumentOpened += new EventHandler<DocumentOpenedEventArgs>(this.DocumentOpened);
                application.ControlledApplication.DocumentCreated += new EventHandler<DocumentCreatedEventArgs>(this.DocumentCreated);
                application.ViewActivated += new EventHandler<ViewActivatedEventArgs>(this.viewActivated);
                application.ControlledApplication.DocumentClosed += new EventHandler<DocumentClosedEventArgs>(this.DocumentClosed);
                application.ControlledApplication.DocumentClosing += new EventHandler<DocumentClosingEventArgs>(this.DocumentClosing);
                application.ControlledApplication.DocumentChanged += new EventHandler<DocumentChangedEventArgs>(this.DocumentChanged);
                // Idling is the only place where queued Document commands get run, so without this
                // subscription those commands never execute.
                application.Idling += new EventHandler<IdlingEventArgs>(this.application_Idling);

                revitServer = new TcpServer(portNumber, bufferSize);
                revitServer.OnDataReceived += delegate (Socket client, byte[] data)
                {
                    Execute_hiddenFile2014(client, Encoding.UTF8.GetString(data));
                };
                revitServer.Start(backlog);

                InitServer();
                // canAcceptCommands is set only after every earlier step has succeeded. On an
                // exception it is not set, and handlers subscribed before the failure stay
                // subscribed.
                canAcceptCommands = true;
                return Result.Succeeded;
            }
            catch (Exception e)
            {
                Log("OnStartup error", e);
                return Result.Failed;
            }
        }

        /// <summary>
        /// A rolling log file in the temp folder; tcpServerLogFilePath names it.
        /// </summary>
        private static void InitLog()
        {
            Hierarchy hierarchy = (Hierarchy)log4net.LogManager.GetRepository(typeof(RevitTCPServerPlugin).Assembly);
            tcpServerLogFilePath = Path.Combine(Path.GetTempPath(), "RevitTCPServerPlugin.log");
            PatternLayout layout = new PatternLayout("%date [%thread] %-5level - %message%newline");
            layout.ActivateOptions();
            tcpServerLogFile = new RollingFileAppender();
            tcpServerLogFile.File = tcpServerLogFilePath;
            tcpServerLogFile.AppendToFile = true;
            // The file rolls by size. At 10MB it is renamed and up to 5 backups are kept, so the
            // log takes roughly 60MB at most. StaticLogFileName keeps new entries in
            // RevitTCPServerPlugin.log.
            tcpServerLogFile.RollingStyle = RollingFileAppender.RollingMode.Size;
            tcpServerLogFile.MaxSizeRollBackups = 5;
            tcpServerLogFile.MaximumFileSize = "10MB";
            tcpServerLogFile.StaticLogFileName = true;
            tcpServerLogFile.Layout = layout;
            tcpServerLogFile.ActivateOptions();
            hierarchy.Root.AddAppender(tcpServerLogFile);
            // At level Info, Debug messages are dropped.
            hierarchy.Root.Level = log4net.Core.Level.Info;
            hierarchy.Configured = true;
        }

        /// <summary>
        /// Which commands Execute_hiddenFile2014 answers itself (Application), which it answers
        /// itself only in some states (BothApplicationAndDocument), and which wait for
        /// application_Idling (Document).
        /// </summary>
        public static CommandModus GetCommandModus(string commandText)
        {
            // Any name not listed here falls to Document, so a new command is queued for
            // application_Idling unless it is added above.
            switch (commandText)
            {
                case "GET_INFO":
                case "LIST_CHANGED_OBJECTS":
                case "UPDATE_PORT_FILE":
                case "GET_LAST_SYNC_TO_REVIT_LOG":
                case "GET_LAST_SYNC_FROM_REVIT_LOG":
                    return CommandModus.Application;
                case "LIST_DOCUMENTS":
                case "OPEN_FILE":
                    return CommandModus.BothApplicationAndDocument;
                default:
                    return CommandModus.Document;
            }
        }

        /// <summary>
        /// Runs the pending document command on Revit's API thread. Each handler sets result,
        /// isCompleted and clears command and isBusy when it is done.
        /// </summary>
        private void application_Idling(object sender, IdlingEventArgs e)
        {
            UIApplication app = sender as UIApplication;
            if (app == null)
            {
                return;
            }
            // SetRevitVersion runs only on the first Idling call, while revit is still null. After
            // that, revit is refreshed with the current UIApplication on every call.
            if (revit == null)
            {
                SetRevitVersion(app);
            }
            revit = app;

            // Copying command into a local keeps the rest of this call working on one request even
            // if the field is replaced meanwhile.
            RevitCommand pending = command;
            // This skips the call when nothing is pending, when a result is still waiting to be
            // collected, when a handler is busy, or when the command is answered elsewhere.
            // Example: LIST_DOCUMENTS with commandModus Document passes every test and reaches the
            // default branch.
            if (pending == null || result != null || isBusy || commandModus != CommandModus.Document
                || GetCommandModus(pending.text) == CommandModus.Application || pending.text == "OPEN_FILE")
            {
                return;
            }
            try
            {
                Log("Idling: running " + pending.text);
                // doc is null when no document is active, and ShowElements and DeleteInfosInRooms
                // receive it as null.
                Document doc = app.ActiveUIDocument != null ? app.ActiveUIDocument.Document : null;
                switch (pending.text)
                {
                    case "SET_THIN_LINES":
                    case "GET_THIN_LINES":
                    case "SET_VIEW_PLAN":
                    case "GET_VIEW_PLANS_WITH_ROOMS":
                    case "EXPORT_ROOMPLAN":
                        new Command_ExportView().Execute(app);
                        break;
                    case "SYNC_FROM_DATABASE_TO_REVIT":
                        new Command_WriteFromGInfoToRevit().Execute(app);
                        break;
                    case "SHOW_ELEMENTS":
                        ShowElements(app, doc);
                        break;
                    case "DISPLAY_DATA_IN_REVIT":
                        DisplayInfosInRooms(app);
                        break;
                    case "DELETE_DIAGRAMS_IN_REVIT":
                        DeleteInfosInRooms(app, doc);
                        break;
                    case "GET_SHARED_PARAMETER_PATH":
                        GetSharedParamPath();
                        break;
                    case "SET_SHARED_PARAMETER_PATH":
                        SetSharedParamPath();
                        break;
                    case "IS_VALID_PARAMETERNAME":
                        IsParameterNameValid();
                        break;
                    case "CAN_FILE_BE_OPENED_BY_CURRENT_REVIT":
                        CanFileBeOpenedWithThisRevit();
                        break;
                    case "SET_ACTIVE_DOCUMENT":
                        SetActiveView();
                        break;
                    // Every Document command not listed above goes to Command_GInfo, including
                    // LIST_DOCUMENTS.
                    default:
                        new Command_GInfo().Execute(app);
                        break;
                }
            }
            catch (Exception ex)
            {
                // The exception is logged and reported to the client as "Error: " followed by its
                // message.
                Log("Idling error", ex);
                SendMessageToClient("Error: " + ex.Message, -1);
            }
        }

        /// <summary>
        /// Collects the ids of every committed change per document until the client fetches
        /// them with LIST_CHANGED_OBJECTS.
        /// </summary>
        private void DocumentChanged(object sender, DocumentChangedEventArgs e)
        {
            Document doc = e.GetDocument();
            // Changes made while isStampMode is set are not recorded.
            if (doc == null || isStampMode)
            {
                return;
            }
            // The key is the upper-cased path, so paths that differ only in case share one
            // container.
            ModifiedElementsPerDocument container = GetModifiedElementsContainer(doc.PathName.ToUpper());
            foreach (ElementId id in e.GetAddedElementIds())
            {
                if (!container.addedElementIds.Contains(id.IntegerValue)) container.addedElementIds.Add(id.IntegerValue);
            }
            // An id already recorded as added is not also listed as modified, so the client sees
            // it only as new.
            foreach (ElementId id in e.GetModifiedElementIds())
            {
                if (!container.addedElementIds.Contains(id.IntegerValue) && !container.modifiedElementIds.Contains(id.IntegerValue))
                    container.modifiedElementIds.Add(id.IntegerValue);
            }
            // A deleted id leaves the modified list. If it was added since the last fetch, it
            // disappears from every list. Example: id 42 added and then deleted before
            // LIST_CHANGED_OBJECTS appears in none of the three lists.
            foreach (ElementId id in e.GetDeletedElementIds())
            {
                container.modifiedElementIds.Remove(id.IntegerValue);
                if (!container.addedElementIds.Remove(id.IntegerValue) && !container.deletedElementIds.Contains(id.IntegerValue))
                    container.deletedElementIds.Add(id.IntegerValue);
            }
        }

        /// <summary>
        /// Finds the container whose path matches exactly, or creates and stores one. Callers
        /// therefore pass upper-cased paths. The lock guards the shared list.
        /// </summary>
        private static ModifiedElementsPerDocument GetModifiedElementsContainer(string filePath)
        {
            lock (modifiedElementIdsPerDocumentContainers)
            {
                ModifiedElementsPerDocument container = modifiedElementIdsPerDocumentContainers.FirstOrDefault(c => c.filePath == filePath);
                if (container == null)
                {
                    container = new ModifiedElementsPerDocument(filePath);
                    modifiedElementIdsPerDocumentContainers.Add(container);
                }
                return container;
            }
        }

        /// <summary>
        /// Hands out, and forgets, the changes collected for the document at filePath ("null":
        /// the active document) and answers the client with them.
        /// </summary>
        public static void GetModifiedAddedOrDeletedCADHandles(string filePath, out List<int> modifiedElementIds, out List<int> deletedElementIds, out List<int> addedElementIds)
        {
            // The literal text "null" stands for the active document. Without an active document
            // it stays "null" and is looked up under the key "NULL".
            if (filePath == "null" && revit != null && revit.ActiveUIDocument != null)
            {
                filePath = revit.ActiveUIDocument.Document.PathName;
            }
            // An unknown path creates an empty container, so it yields three empty lists rather
            // than an error.
            ModifiedElementsPerDocument container = GetModifiedElementsContainer(filePath.ToUpper());
            lock (modifiedElementIdsPerDocumentContainers)
            {
                // Copying and clearing inside one lock means each recorded change is handed out
                // exactly once.
                modifiedElementIds = container.modifiedElementIds.ToList();
                deletedElementIds = container.deletedElementIds.ToList();
                addedElementIds = container.addedElementIds.ToList();
                container.modifiedElementIds.Clear();
                container.deletedElementIds.Clear();
                container.addedElementIds.Clear();
            }

            // The answer is stored in result directly, so this command completes without
            // application_Idling. isCompleted and isBusy are reset the same way the handlers reset
            // them.
            result = new RevitObjects.RevitObjects("REVIT_INFO", "List of changed objects", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0, filePath);
            result.ModifiedIdList = new RevitObjects.ModifiedIds { ModifiedIdList = modifiedElementIds.ToArray() };
            result.AddedIdList = new RevitObjects.AddedIds { AddedIdList = addedElementIds.ToArray() };
            result.DeletedIdList = new RevitObjects.DeletedIds { DeletedIdList = deletedElementIds.ToArray() };
            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }

        /// <summary>
        /// The ribbon cannot be reached while a modal dialog blocks Revit's main window.
        /// </summary>
        private static bool isRibbonBarAccessible()
        {
            // The ribbon element is looked up lazily through SetRibbon on first use. If that
            // lookup fails, the ribbon counts as not accessible.
            if (m_ribbonWnd == null && SetRibbon() == false)
            {
                return false;
            }
            // IsEnabled is read live through UI Automation on each call.
            return m_ribbonWnd.Current.IsEnabled;
        }

        /// <summary>
        /// Completes an asynchronous send to a client.
        /// </summary>
        public static void SendData(IAsyncResult iar)
        {
            try
            {
                // AsyncState must be the Socket that was given to BeginSend. Failures such as a
                // closed connection are logged here and not rethrown from the callback.
                Socket client = (Socket)iar.AsyncState;
                client.EndSend(iar);
            }
            catch (Exception e)
            {
                Log("Error", e);
            }
        }
    }
}
