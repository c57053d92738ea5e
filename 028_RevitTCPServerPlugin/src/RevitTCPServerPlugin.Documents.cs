/*
 * Tracks Revit documents as they open and turns client commands into stored replies for a TCP
 * server plugin, all through static state shared across the partial class. A command arrives as a
 * session-number prefix followed by XML; it is parsed into `command`, and handlers read fields
 * such as `filePath` from it. Each handler stores its answer in `result` and then sets
 * `isCompleted` and clears `isBusy`, usually also clearing `command`, so a new command can be
 * accepted. Open files are recorded as uppercase paths in `openFiles`. When that list is empty,
 * the code falls back to scanning the titles of Revit's Win32 MDI child windows. Ribbon actions go
 * through UI Automation on the ribbon element cached by SetRibbon.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Automation;
using System.Diagnostics;
using System.Threading;
using System.Reflection;
using System.IO;
using System.Drawing;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Revit;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.Attributes;

using Timer = System.Threading.Timer;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication 
	{
        #region Event handler
        /// <summary>
        /// Handles Revit's DocumentOpened event. In stamp mode it only logs and returns, leaving
        /// every flag untouched. Otherwise it makes the opened document current, registers its path
        /// for later lookups, refreshes `revit` and `isMetric`, and stores a reply with justLoaded
        /// = 1. If anything throws, it stores error code 4 instead and still releases the busy
        /// state, so a waiting client gets an answer either way.
        /// </summary>
        private void DocumentOpened(object sender, Autodesk.Revit.DB.Events.DocumentOpenedEventArgs args)
        {
            // Calls the one-string overload with the same name, which only logs a snapshot of the
            // command and result flags.
            DocumentOpened("documentOpened");

            if (isStampMode)
                return;

            try
            {
                var eventDoc = args.Document;

                Log("documentOpened: " + eventDoc.PathName);

                if (eventDoc == null)
                    return;

                document = eventDoc;
                // Unsaved documents have an empty PathName; they still become `document` but are
                // not added to `openFiles` or the window-handle map.
                if (!string.IsNullOrEmpty(eventDoc.PathName))
                {
                    // Keys are stored uppercase because every lookup also uppercases. For example,
                    // C:\Proj\a.rvt is stored as C:\PROJ\A.RVT.
                    var filePathUp = eventDoc.PathName.ToUpper();

                    // Keeps `openFiles` free of duplicates when the same file is opened again.
                    if (openFiles.IndexOf(filePathUp) == -1)
                        openFiles.Add(filePathUp);

                    // Creates the handle list once per path; later opens of the same file append
                    // to the existing list.
                    if (!windowHandlesPerDocument.ContainsKey(filePathUp))
                        windowHandlesPerDocument.Add(filePathUp, new List<IntPtr>());

                    // A zero handle means no active view window was found, so nothing is recorded
                    // for this open.
                    var activeViewHandle = GetActiveViewHandle();
                    if (activeViewHandle != IntPtr.Zero)
                        windowHandlesPerDocument[filePathUp].Add(activeViewHandle);
                }

                // Rebuilt from the opened document's Application so that handlers such as
                // isActiveDocument and OpenFile2 use a live UIApplication.
                revit = new UIApplication(document.Application);
                isMetric = (eventDoc.DisplayUnitSystem == DisplayUnit.METRIC);

                // The three-argument overload marks justLoaded as "1" so the client can tell a
                // fresh open from one that was already open (OpenFile passes 0). It also sets the
                // same completion flags as the lines after it.
                SendMessageToClient(document.PathName + " has been opened.", 0, 1);
                isCompleted = true;
                command = null;
                isBusy = false;
            }
            catch (Exception ex)
            {
                Log("DocumentOpened event error", ex);
                SendMessageToClient("Document could not be opened.", 4);
                isCompleted = true;
                command = null;
                isBusy = false;
            }
        }

        /// <summary>
        /// Despite its name, this only writes a trace of isBusy, isCompleted, whether command and
        /// result are null, and result.IsCompleted, labelled with `method`. Any exception inside it
        /// is logged and swallowed, so tracing never breaks the caller.
        /// </summary>
        private static void DocumentOpened(string method)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Command begin, Method: " + method + ", ");
                sb.AppendLine("RevitTCPServerPlugin.isBusy: " + isBusy + ", ");
                sb.AppendLine("RevitTCPServerPlugin.isCompleted: " + isCompleted + ", ");
                sb.AppendLine("RevitTCPServerPlugin.command == null: " + (command == null) + ", ");
                sb.AppendLine("RevitTCPServerPlugin.result == null: " + (result == null) + ", ");
                if (result != null)
                {
                    sb.AppendLine("RevitTCPServerPlugin.result.IsCompleted: " + result.IsCompleted + ", ");
                }
                sb.AppendLine("Command end");
                Log(sb.ToString());
            }
            catch (Exception ex)
            {
                Log("LogCommandAndResultStatus(): ", ex);
            }
        }
        #endregion

        #region SendMessageToClient
        /// <summary>
        /// Nothing is written to a socket here: the reply is built with a caller-chosen info type
        /// and stored in `result`. Marking both result.IsCompleted and the global flags is what
        /// makes it visible to whatever reads `result`. Clearing `command` frees the plugin for the
        /// next request.
        /// </summary>
        public static void SendMessageToClient(string infoType, string infoString, int errorCode)
        {
            try
            {
                result = new RevitObjects.RevitObjects(infoType, infoString, revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), errorCode);
                result.IsCompleted = true;
                isCompleted = true;
                command = null;
                isBusy = false;
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
        }

        /// <summary>
        /// Same as the overload above, but with the fixed type REVIT_INFO and a status trace first.
        /// Callers here use 0 for success, 4 for a file that is not a project, 5 for a missing file
        /// and -1 for failure.
        /// </summary>
        public static void SendMessageToClient(string infoString, int errorCode)
        {
            DocumentOpened("SendMessageToClient");
            try
            {
                result = new RevitObjects.RevitObjects("REVIT_INFO", infoString, revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), errorCode);
                result.IsCompleted = true;
                isCompleted = true;
                command = null;
                isBusy = false;
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
        }

        /// <summary>
        /// Adds justLoaded to the reply. DocumentOpened passes 1 and the already-opened branch of
        /// OpenFile passes 0. The status is traced before and after, so the log shows the state
        /// change.
        /// </summary>
        public static void SendMessageToClient(string infoString, int errorCode, int justLoaded)
        {
            DocumentOpened("Before SendMessageToClient");
            try
            {
                result = new RevitObjects.RevitObjects("REVIT_INFO", infoString, revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), errorCode);
                result.IsCompleted = true;
                result.justLoaded = justLoaded.ToString();
                isCompleted = true;
                command = null;
                isBusy = false;
                DocumentOpened("After SendMessageToClient");
            }
            catch (Exception ex)
            {
                Log("SendMessageToClient error: ", ex);
            }
        }
        #endregion

        #region GetCommandFromXmlString
        /// <summary>
        /// Expects a decimal session number directly followed by XML. For example,
        /// "17&lt;RevitCommand…" yields session 17, and parsing starts at the '&lt;'. Input with no
        /// prefix fails: "&lt;…" gives Substring(0,0) = "", and Convert.ToInt32("") throws. No
        /// '&lt;' at all gives an index of -1, and Substring throws. Every failure, including
        /// invalid XML, is logged and returns null.
        /// </summary>
        public static RevitObjects.RevitCommand GetCommandFromXmlString(string strXmlParam)
        {
            try
            {
                int indexStartXml = strXmlParam.IndexOf("<");
                int sessionID = Convert.ToInt32(strXmlParam.Substring(0, indexStartXml));
                strXmlParam = strXmlParam.Substring(indexStartXml);
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(RevitObjects.RevitCommand));
                StringReader strReader = new StringReader(strXmlParam);
                XmlTextReader tr = new XmlTextReader(strReader);
                // With DTDs prohibited and no resolver, a document type declaration makes
                // deserialization fail instead of being processed, and no external resources are
                // fetched.
                tr.DtdProcessing = DtdProcessing.Prohibit;
                tr.XmlResolver = null;
                RevitObjects.RevitCommand receivedCommand = (RevitObjects.RevitCommand)xmlSerializer.Deserialize(tr);
                tr.Close();
                strReader.Close();

                return receivedCommand;
            }
            catch
            {
                Log("Cannot deserialize command: " + strXmlParam);
                return null;
            }
        }
        #endregion

        #region SetRibbon
        /// <summary>
        /// Looks among the main window element's direct children for a pane named RibbonHostWindow
        /// and caches it in m_ribbonWnd. ResetButtons and SetActiveDocumentViaUIAutomation rely on
        /// that cached element. Returns true whenever the pane is found, even if the expand step
        /// below threw. Returns false if m_mainWndFromHandle is null or no pane matches.
        /// </summary>
        private static bool SetRibbon()
        {
            if (m_mainWndFromHandle != null)
            {
                PropertyCondition nameCondition = new PropertyCondition(AutomationElement.NameProperty, "RibbonHostWindow");
                PropertyCondition controlTypeCondition = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Pane);
                AndCondition andScope = new AndCondition(controlTypeCondition, nameCondition);

                m_ribbonWnd = m_mainWndFromHandle.FindFirst(TreeScope.Children, andScope);
                if (m_ribbonWnd != null)
                {
                    try
                    {
                        // A ribbon shorter than 22 units is treated as collapsed, and its
                        // ID_MinimizeButton is invoked to expand it.
                        if (m_ribbonWnd.Current.BoundingRectangle.Height < 22.0)
                        {
                            PropertyCondition buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "ID_MinimizeButton");
                            AutomationElement btnPin = m_ribbonWnd.FindFirst(TreeScope.Children, buttonIdCondition);
                            InvokePattern pinButtonPattern = btnPin.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
                            pinButtonPattern.Invoke();
                            // The half-second pause gives the ribbon time to expand before callers
                            // search its children.
                            Thread.Sleep(500);
                        }
                    }
                    catch (Exception ex)
                    {
                        Log("SetRibbon error", ex);
                    }
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region ChangeDocument
        public static void ChangeDocument(Document oldDoc, Document newDoc)
        {
        }//ChangeDocument
        #endregion

        #region OpenView
        public static void OpenView(Document doc, ViewType viewType, string viewName)
        {
        }//OpenView
        #endregion

        #region SetPreferredView
        /// <summary>
        /// Only the document's path is used: it is handed to the SetActiveView overload that takes
        /// a string.
        /// </summary>
        public static void SetPreferredView(Document doc, ViewType preferredViewType1 = ViewType.FloorPlan, ViewType preferredViewType2 = ViewType.AreaPlan,
            ViewType preferredViewType3 = ViewType.Elevation)
        {
            SetActiveView(doc.PathName);
        }
        #endregion

        #region OpenFile
        /// <summary>
        /// Uses two strategies. Once `openFiles` has entries, the answer comes only from that list,
        /// comparing uppercase paths, and no window scan happens. While the list is empty, it scans
        /// the titles of Revit's MDI child windows for the file name without its extension. For
        /// example, C:\Data\House.rvt becomes HOUSE, and any child title containing HOUSE counts as
        /// open.
        /// </summary>
        public static bool documentIsAlreadyOpenedInRevit(string revitFileName)
        {
            if (openFiles.Count > 0)
            {
                if (openFiles.IndexOf(revitFileName.ToUpper()) > -1)
                {
                    return true;
                }
            }
            else
            {
                // Uppercasing happens before Replace, so the extension is stripped whatever its
                // original case.
                revitFileName = Path.GetFileName(revitFileName).ToUpper().Replace(".RVT", "");
                IntPtr mainWindowHandle = GetMainWindowHandle(m_revit);
                List<IntPtr> childList = GetDirectChildWindows(mainWindowHandle);
                foreach (var ii in childList)
                {
                    StringBuilder _className = new StringBuilder(100);
                    int nRet = GetClass(ii, _className, 100);

                    // Document view windows sit under the MDIClient child of the main window, so
                    // only that child's direct children are checked.
                    if (_className.ToString().Contains("MDIClient"))
                    {
                        List<IntPtr> childList2 = GetDirectChildWindows(ii);
                        foreach (var j in childList2)
                        {
                            String windowText = GetText(j).ToUpper();
                            if (windowText.Contains(revitFileName))
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Requires a non-null command with a filePath. For a file that is not yet open, an
        /// existing .rvt is launched through the shell and the method returns without storing a
        /// reply; the DocumentOpened event later stores the reply and releases the busy state. A
        /// file that is not a project gets code 4 and a missing file gets code 5. An already-open
        /// file is activated and answered with justLoaded = 0.
        /// </summary>
        private static void OpenFile()
        {
            Log("OpenFile(): " + command.filePath);
            if (!documentIsAlreadyOpenedInRevit(command.filePath))
            {
                FileInfo file = new FileInfo(command.filePath);
                if (file.Exists)
                {
                    if (IsProjectFile(file))
                    {
                        // Starting a process on a document path opens it with its associated
                        // application. The client waits until DocumentOpened fires.
                        Process.Start(file.FullName);
                        return;
                    }
                    // SendMessageToClient has already set isCompleted and cleared command; the two
                    // lines after it set them again.
                    SendMessageToClient("File " + file.FullName + " is not a Revit project file.", 4);
                    isCompleted = true;
                    command = null;
                    return;
                }
                SendMessageToClient("File " + file.FullName + " does not exist.", 5);
                isCompleted = true;
                command = null;
                return;
            }

            SetActiveDocument(command.filePath);
            SendMessageToClient("File " + command.filePath + " is already opened.", 0, 0);
            isCompleted = true;
            command = null;
        }

        /// <summary>
        /// Follows the same checks as OpenFile, but always ends by setting isCompleted and clearing
        /// command, including right after launching the file. It does not activate a file that is
        /// already open. When openDocumentVisible is false, it opens the dummy file, blocks for
        /// five seconds, and then opens the target through the API instead of the shell. That
        /// branch stores no reply of its own.
        /// </summary>
        private static void OpenFile2(bool openDocumentVisible = true)
        {
            Log("OpenFile(): " + command.filePath);
            if (documentIsAlreadyOpenedInRevit(command.filePath))
            {
                Log("File " + command.filePath + " is already opened.");
                SendMessageToClient("File " + command.filePath + " is already opened.", 0, 0);
            }
            else
            {
                FileInfo file = new FileInfo(command.filePath);
                if (!file.Exists)
                {
                    SendMessageToClient("File " + file.FullName + " does not exist.", 5);
                }
                else if (openDocumentVisible)
                {
                    if (IsProjectFile(file))
                    {
                        Log("Trying to open existing file: " + file.FullName);
                        Process.Start(file.FullName);
                    }
                    else
                    {
                        SendMessageToClient("File " + file.FullName + " is not a Revit project file.", 4);
                    }
                }
                else
                {
                    OpenDummyFile();
                    Thread.Sleep(5000);
                    // Opening through Application.OpenDocumentFile loads the document without
                    // opening a view window for it.
                    revit.Application.OpenDocumentFile(file.FullName);
                }
            }
            isCompleted = true;
            command = null;
        }

        /// <summary>
        /// The comparison ignores case, so .RVT and .rvt both pass. A .rfa file, or a file with no
        /// extension (Extension is ""), returns false.
        /// </summary>
        private static bool IsProjectFile(FileInfo file)
        {
            return string.Equals(file.Extension, ".rvt", StringComparison.OrdinalIgnoreCase);
        }
        #endregion

        #region Revit Window Handle
        /// <summary>
        /// Picks the native entry point by pointer size: 8 bytes means a 64-bit process and the
        /// 64-bit variant; any other size uses the 32-bit one.
        /// </summary>
        public static IntPtr GetWindowLongPtr(IntPtr hWnd, int nIndex)
        {
            if (IntPtr.Size == 8)
            {
                return GetWindowLongPtr64(hWnd, nIndex);
            }
            return GetWindowLongPtr32(hWnd, nIndex);
        }

        /// <summary>
        /// Reads the extended window style (index -20) and tests the topmost bit 0x8.
        /// </summary>
        public static bool IsWindowTopMost(IntPtr Handle)
        {
            const int WS_EX_TOPMOST = 0x0000008;
            const int GWL_EXSTYLE = (-20);
            long Parameters = GetWindowLong(Handle, GWL_EXSTYLE);
            return ((Parameters & WS_EX_TOPMOST) != 0);
        }

        /// <summary>
        /// Reads the normal window style (index -16) and tests the minimized bit 0x20000000.
        /// </summary>
        public static bool IsWindowMinimized(IntPtr Handle)
        {
            const int WS_MINIMIZE = 0x20000000;
            const int GWL_STYLE = (-16);
            long Parameters = GetWindowLong(Handle, GWL_STYLE);
            return ((Parameters & WS_MINIMIZE) != 0);
        }
        #endregion

        #region ResetButtons
        /// <summary>
        /// Invokes the ribbon element whose AutomationId is StartTab. SetRibbon must have filled
        /// m_ribbonWnd first, and the tab must exist; otherwise a null dereference throws here.
        /// </summary>
        public static void ResetButtons()
        {
            PropertyCondition buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "StartTab");
            AutomationElement btnPin = m_ribbonWnd.FindFirst(TreeScope.Children, buttonIdCondition);
            InvokePattern btnPinPattern = btnPin.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
            btnPinPattern.Invoke();
        }
        #endregion

        #region UIAutomation
        /// <summary>
        /// When `revit` is set, the file counts as active only if it is the active UI document's
        /// path, compared in uppercase. A family document never counts. Without `revit`, it falls
        /// back to the main window title, which must contain .RVT and the uppercase file name
        /// including its extension, and the file must also exist on disk. For example,
        /// C:\A\House.rvt needs HOUSE.RVT in the title.
        /// </summary>
        public static bool isActiveDocument(string filePath)
        {
            if (revit != null)
            {
                Document activeDoc = null;
                if ((revit.ActiveUIDocument != null) && (revit.ActiveUIDocument.Document != null))
                {
                    if (!revit.ActiveUIDocument.Document.IsFamilyDocument)
                    {
                        activeDoc = revit.ActiveUIDocument.Document;
                    }
                }
                if (activeDoc != null)
                {
                    if (activeDoc.PathName.ToUpper() == filePath.ToUpper())
                    {
                        return true;
                    }
                }
            }
            else
            {
                // Get a handle to Revit's main window
                WindowHandle mainWin = new WindowHandle(GetMainWindowHandle(m_revit));
                string title = "";
                if (mainWin != null)
                {
                    title = GetText(mainWin.Handle).ToUpper();
                }
                if (title.Contains(".RVT") && File.Exists(filePath))
                {
                    string fileName = Path.GetFileName(filePath).ToUpper();
                    if (title.Contains(fileName))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Opens the dummy file first. It then closes every document whose path matches
        /// command.filePath (ignoring case) and that has no active view, saving only if asked.
        /// Iterating a ToList copy keeps closing a document from altering the collection being
        /// enumerated. No reply is stored.
        /// </summary>
        public static void CloseFileViaUIAutomation_hidden2014(bool saveBeforeClosing)
        {
            OpenDummyFile();
            foreach (Autodesk.Revit.DB.Document d in revit.Application.Documents.Cast<Autodesk.Revit.DB.Document>().ToList())
            {
                if (d.PathName.ToUpper() == command.filePath.ToUpper())
                {
                    if (d.ActiveView == null)
                    {
                        d.Close(saveBeforeClosing);
                    }
                }
            }


        }

        /// <summary>
        /// Touches no window; it only stores a failure reply with code -1 for command.filePath.
        /// </summary>
        public static void CloseFileViaUIAutomation(bool saveBeforeClosing)
        {
            SendMessageToClient("File " + command.filePath + " could not be closed.", -1);
        }

        /// <summary>
        /// Finds the save prompt among the main window's direct children by the title in the
        /// settings. It then invokes the No button, or the Yes button when saveBeforeClosing is
        /// true. All three labels come from settings, so they must match the UI text exactly. A
        /// missing dialog or button throws a null dereference.
        /// </summary>
        public static void CloseSaveRequestDlg(bool saveBeforeClosing, AutomationElement mainWndFromHandle)
        {
            // Get a handle to Revit's main window
            PropertyCondition titleCondition = new PropertyCondition(AutomationElement.NameProperty, RTCPS.saveFileDlgTitle);
            AutomationElement SaveRequestDlg = mainWndFromHandle.FindFirst(TreeScope.Children, titleCondition);
            PropertyCondition defaultButtonCondition;
            defaultButtonCondition = new PropertyCondition(AutomationElement.NameProperty, RTCPS.saveFileDlgNo);
            if (saveBeforeClosing)
            {
                defaultButtonCondition = new PropertyCondition(AutomationElement.NameProperty, RTCPS.saveFileDlgYes);
            }
            AutomationElement DefaultButton = SaveRequestDlg.FindFirst(TreeScope.Children, defaultButtonCondition);

            InvokePattern pinButtonPattern = DefaultButton.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
            pinButtonPattern.Invoke();
        }

        /// <summary>
        /// Invokes the AnsichtTab ribbon tab and waits a second for its panels to render. It then
        /// walks down through the panel bar, the manageviews_shr panel and its item control to the
        /// manage_views button. Finally it moves the cursor onto that button and sends two
        /// button-down/up pairs to the main window. Needs m_ribbonWnd from SetRibbon, and each
        /// FindFirst must succeed, or the next call throws.
        /// </summary>
        public static void SetActiveDocumentViaUIAutomation()
        {
            #region UIAutomation using ManageViews
            WindowHandle mainWin = new WindowHandle(GetMainWindowHandle(m_revit));

            PropertyCondition buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "AnsichtTab");
            AutomationElement btnViewTab = m_ribbonWnd.FindFirst(TreeScope.Children, buttonIdCondition);
            InvokePattern btnViewPattern = btnViewTab.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
            btnViewPattern.Invoke();
            Thread.Sleep(1000);

            buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "AnsichtTab_PanelBarScrollViewer");
            AutomationElement panelBar = m_ribbonWnd.FindFirst(TreeScope.Children, buttonIdCondition);

            buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "manageviews_shr");
            AutomationElement panelManageViews = panelBar.FindFirst(TreeScope.Children, buttonIdCondition);

            buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "manage_views_RibbonItemControl");
            AutomationElement panelViewsManageViews = panelManageViews.FindFirst(TreeScope.Children, buttonIdCondition);

            buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "manage_views");
            AutomationElement btnManageViews = panelViewsManageViews.FindFirst(TreeScope.Children, buttonIdCondition);

            buttonIdCondition = new PropertyCondition(AutomationElement.AutomationIdProperty, "mCollapsedToggleButton");
            AutomationElement btnSelectManageViews = btnManageViews.FindFirst(TreeScope.Children, buttonIdCondition);
            System.Windows.Point p1 = btnManageViews.GetClickablePoint();
            // The clickable point is in screen coordinates and is truncated to integers for the
            // cursor position.
            System.Windows.Forms.Cursor.Position = new System.Drawing.Point((int)p1.X, (int)p1.Y);
            Thread.Sleep(200);
            SendMessage(mainWin.Handle, WM_LBUTTONDOWN, IntPtr.Zero, IntPtr.Zero);
            SendMessage(mainWin.Handle, WM_LBUTTONUP, IntPtr.Zero, IntPtr.Zero);
            SendMessage(mainWin.Handle, WM_LBUTTONDOWN, IntPtr.Zero, IntPtr.Zero);
            SendMessage(mainWin.Handle, WM_LBUTTONUP, IntPtr.Zero, IntPtr.Zero);
            #endregion
        }

        /// <summary>
        /// Searches the same way as SetActiveView but stores no reply. Inside the MDIClient window,
        /// it picks the first child whose title contains the file name but not the schedule text
        /// from settings. It then minimizes and maximizes that window to bring it forward.
        /// </summary>
        public static void SetActiveViewWithoutSending()
        {
            String scheduleText = RTCPS.schedule;
            scheduleText = scheduleText.ToUpper();
            string fileName = Path.GetFileName(command.filePath).ToUpper();
            WindowHandle mainWin = new WindowHandle(GetMainWindowHandle(m_revit));
            if (mainWin != null)
            {
                List<IntPtr> childList = GetDirectChildWindows(mainWin.Handle);
                foreach (var ii in childList)
                {
                    StringBuilder _className = new StringBuilder(100);
                    int nRet = GetClass(ii, _className, 100);

                    if (_className.ToString().Contains("MDIClient"))
                    {
                        List<IntPtr> childList2 = GetDirectChildWindows(ii);
                        List<IntPtr> childList3 = new List<IntPtr>();
                        foreach (var j in childList2)
                        {
                            int wtLength = GetWindowTextLength(j);
                            // Titles of three characters or fewer, including empty ones, are
                            // dropped before any text comparison.
                            if (wtLength > 3) { childList3.Add(j); }
                        }
                        foreach (var j in childList3)
                        {
                            String windowText = GetText(j).ToUpper();
                            // Schedule windows of the same file are skipped, so a model view is
                            // brought forward instead.
                            if (!windowText.Contains(scheduleText) && windowText.Contains(fileName))
                            {
                                // minimize, then maximize to bring the view to the front
                                ShowWindow(j, 2);
                                ShowWindow(j, 3);
                                break;
                            }
                        }
                    }
                }

            }
        }
        
        /// <summary>
        /// Brings a view of command.filePath forward exactly like SetActiveViewWithoutSending. The
        /// log entry and the success reply (code 0) are stored after the scan whether or not a
        /// matching window was found.
        /// </summary>
        public static void SetActiveView()
        {
            String scheduleText = RTCPS.schedule;
            scheduleText = scheduleText.ToUpper();
            string fileName = Path.GetFileName(command.filePath).ToUpper();
            WindowHandle mainWin = new WindowHandle(GetMainWindowHandle(m_revit));
            if (mainWin != null)
            {
                List<IntPtr> childList = GetDirectChildWindows(mainWin.Handle);
                foreach (var ii in childList)
                {
                    StringBuilder _className = new StringBuilder(100);
                    int nRet = GetClass(ii, _className, 100);

                    if (_className.ToString().Contains("MDIClient"))
                    {
                        List<IntPtr> childList2 = GetDirectChildWindows(ii);
                        List<IntPtr> childList3 = new List<IntPtr>();
                        foreach (var j in childList2)
                        {
                            int wtLength = GetWindowTextLength(j);
                            if (wtLength > 3) { childList3.Add(j); }
                        }
                        foreach (var j in childList3)
                        {
                            String windowText = GetText(j).ToUpper();
                            if (!windowText.Contains(scheduleText) && windowText.Contains(fileName))
                            {
                                // minimize, then maximize to bring the view to the front
                                ShowWindow(j, 2);
                                ShowWindow(j, 3);
                                break;
                            }
                        }
                    }
                }
                Log("File " + command.filePath + " is now active document.");
                SendMessageToClient("File " + command.filePath + " is now active document.", 0);
            }
        }
        #endregion
        #region Modified Elements

        /// <summary>
        /// Passes command.filePath to GetModifiedAddedOrDeletedCADHandles, or the literal text
        /// "null" when there is no command or no path. The three lists receive that call's outputs,
        /// and this method stores no reply.
        /// </summary>
        public static void GetModifiedElements()
        {
            List<int> modifiedElementIds = new List<int>();
            List<int> deletedElementIds = new List<int>();
            List<int> addedElementIds = new List<int>();
            if (command != null)
            {
                if (command.filePath != null)
                {
                    GetModifiedAddedOrDeletedCADHandles(command.filePath, out modifiedElementIds, out deletedElementIds,
                        out addedElementIds);
                }
                else
                {
                    GetModifiedAddedOrDeletedCADHandles("null", out modifiedElementIds, out deletedElementIds,
                        out addedElementIds);
                }
            }
            else
            {
                GetModifiedAddedOrDeletedCADHandles("null", out modifiedElementIds, out deletedElementIds,
                    out addedElementIds);
            }
        }
#endregion

        #region ExecuteCommand
        /// <summary>
        /// A message that fails to parse sets `command` to null, which discards any command held
        /// before.
        /// </summary>
        public static void ExecuteCommand(string commandText)
        {
            command = GetCommandFromXmlString(commandText);
        }
        #endregion

        #region UpdatePortFile
        /// <summary>
        /// Clears `command`, then rereads the port file. On success it copies portNumber into
        /// revitServer.port and replies with code 0; otherwise it replies with code -1. Both
        /// branches mark the request completed and not busy.
        /// </summary>
        public static void UpdatePortFile()
        {
            command = null;
            bool ok = ReadPortNumber();
            if (ok)
            {
                revitServer.port = portNumber;
                result = new RevitObjects.RevitObjects("REVIT_INFO", "Portfile updated.", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);
                result.IsCompleted = true;
                isCompleted = true;
                isBusy = false;
            }
            else
            {
                result = new RevitObjects.RevitObjects("REVIT_INFO", "Portfile could not be updated.", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), -1);
                result.IsCompleted = true;
                isCompleted = true;
                isBusy = false;
            }
        }
        #endregion

        #region GetPluginPath

        /// <summary>
        /// This is the full path of the loaded plugin assembly, which every reply carries.
        /// </summary>
        public static string GetPluginPath()
        {
            return Assembly.GetExecutingAssembly().Location;
        }


        #endregion

        #region SyncProtocol

        /// <summary>
        /// Packs the accumulated element errors and error messages into the reply, then clears both
        /// lists, so each entry is reported only once. ToArray copies the lists before Clear, so
        /// the reply keeps its entries. An empty list leaves the corresponding reply array unset.
        /// GetSyncToRevitLog drains the same two lists.
        /// </summary>
        public static void GetSyncFromRevitLog()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO",
                "Elements and Properties that have not been read during last synchronization from Revit",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            if (elementsWithErrors.Count > 0)
            {
                result.RevitElementToBeChangedList = new RevitObjects.RevitElementToBeChangedOrShown[elementsWithErrors.Count];
                result.RevitElementToBeChangedList = elementsWithErrors.ToArray();
            }

            if (errorMessages.Count > 0)
            {
                result.ErrorMessageList = new RevitObjects.ErrorMessage[errorMessages.Count];
                result.ErrorMessageList = errorMessages.ToArray();
            }
            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;

            elementsWithErrors.Clear();
            errorMessages.Clear();
        }

        /// <summary>
        /// Same as GetSyncFromRevitLog apart from the reply text. Because both read the same lists,
        /// whichever runs first takes the entries.
        /// </summary>
        public static void GetSyncToRevitLog()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO",
                "Elements and Properties that have not been set during last synchronization to Revit",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            if (elementsWithErrors.Count > 0)
            {
                result.RevitElementToBeChangedList = new RevitObjects.RevitElementToBeChangedOrShown[elementsWithErrors.Count];
                result.RevitElementToBeChangedList = elementsWithErrors.ToArray();
            }

            if (errorMessages.Count > 0)
            {
                result.ErrorMessageList = new RevitObjects.ErrorMessage[errorMessages.Count];
                result.ErrorMessageList = errorMessages.ToArray();
            }
            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;

            elementsWithErrors.Clear();
            errorMessages.Clear();
        }
        #endregion

        #region SharedParameterFile
        /// <summary>
        /// The new shared parameter file path arrives in command.imageTargetFilePath. The reply is
        /// created before the assignment, so if the setter throws, `result` exists but is not
        /// marked completed.
        /// </summary>
        public static void SetSharedParamPath()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO", "Shared Params Path",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            m_revit.ControlledApplication.SharedParametersFilename = command.imageTargetFilePath;

            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }

        /// <summary>
        /// Returns the current shared parameter file path as the single GInfoTypenList entry, with
        /// filePath left blank.
        /// </summary>
        public static void GetSharedParamPath()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO", "Shared Params Path",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            result.filePath = "";
            result.GInfoTypenList = new RevitObjects.GInfoCADObject[1];
            result.GInfoTypenList[0] = new RevitObjects.GInfoCADObject(m_revit.ControlledApplication.SharedParametersFilename);

            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }
        #endregion

        #region ParameterName
        /// <summary>
        /// Rejects a name containing any of these characters: backslash, colon, braces, brackets,
        /// semicolon, angle brackets, question mark, backtick or tilde. For example, "Wall:Height"
        /// gives false and "Wall Height" gives true. A null name throws.
        /// </summary>
        public static bool isValidName(String name)
        {
            string symbols = "\\:{}[];<>?`~";

            int idx = name.IndexOfAny(symbols.ToCharArray());

            return (idx == -1);
        }

        /// <summary>
        /// The name to test arrives in command.imageTargetFilePath. The answer is "TRUE" or
        /// "FALSE": bool.ToString gives True/False, which is then uppercased.
        /// </summary>
        public static void IsParameterNameValid()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO", "Shared Params Path",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            String name = command.imageTargetFilePath;

            result.filePath = "";
            result.GInfoTypenList = new RevitObjects.GInfoCADObject[1];
            result.GInfoTypenList[0] = new RevitObjects.GInfoCADObject(isValidName(name).ToString().ToUpper());

            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }

        /// <summary>
        /// Answers in the same single-entry "TRUE"/"FALSE" form, based on
        /// IsFileReadableWithThisRevit for command.filePath.
        /// </summary>
        public static void CanFileBeOpenedWithThisRevit()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO", "Test if Revit can open this file",
                revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            result.filePath = "";
            result.GInfoTypenList = new RevitObjects.GInfoCADObject[1];
            result.GInfoTypenList[0] = new RevitObjects.GInfoCADObject(IsFileReadableWithThisRevit(command.filePath).ToString().ToUpper());

            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }

        #endregion

        #region Get_Set Plugin Features

        /// <summary>
        /// Copies every entry of featureList into the reply. When there are no features,
        /// result.featureList stays unset instead of holding an empty array.
        /// </summary>
        public static void GetFeatures()
        {
            result = new RevitObjects.RevitObjects("REVIT_INFO", "List of available features", revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);

            var revitPluginFeatureList = new List<RevitObjects.RevitPluginFeature>();
            foreach (var rfeature in featureList)
                revitPluginFeatureList.Add(new RevitObjects.RevitPluginFeature(rfeature));

            if (revitPluginFeatureList.Count > 0)
            {
                result.featureList = new RevitObjects.RevitPluginFeatures();
                result.featureList.features = revitPluginFeatureList.ToArray();
            }

            result.IsCompleted = true;
            isCompleted = true;
            isBusy = false;
        }

        /// <summary>
        /// ElementId is labelled "ElementID"; None and any unlisted storage type give "None".
        /// </summary>
        public static string GetStorageType(StorageType storgeType)
        {
            switch (storgeType)
            {
                case StorageType.Double:
                    return "Double";
                case StorageType.ElementId:
                    return "ElementID";
                case StorageType.Integer:
                    return "Integer";
                case StorageType.String:
                    return "String";
                default:
                    return "None";
            }
        }

        public static string GetDisplayUnitType(DisplayUnitType dut)
        {
            return "DUT";
        }

        /// <summary>
        /// Number and Text both map to "Text"; any parameter type not listed gives "Invalid".
        /// </summary>
        public static string GetParameterType(Autodesk.Revit.DB.ParameterType parameterType)
        {
            switch (parameterType)
            {
                case Autodesk.Revit.DB.ParameterType.Integer:
                    return "Integer";
                case Autodesk.Revit.DB.ParameterType.YesNo:
                    return "YesNo";
                case Autodesk.Revit.DB.ParameterType.Number:
                case Autodesk.Revit.DB.ParameterType.Text:
                    return "Text";
                case Autodesk.Revit.DB.ParameterType.Angle:
                    return "Angle";
                case Autodesk.Revit.DB.ParameterType.Area:
                    return "Area";
                case Autodesk.Revit.DB.ParameterType.Length:
                    return "Length";
                case Autodesk.Revit.DB.ParameterType.Volume:
                    return "Volume";
                case Autodesk.Revit.DB.ParameterType.Currency:
                    return "Currency";
                default:
                    return "Invalid";
            }
        }
        /// <summary>
        /// Values within 1e-8 of zero print as "0". Anything else gets two decimals, and commas
        /// become dots, so a decimal-comma culture still yields a dot. For example, 3.14159 gives
        /// "3.14" even where it would format as "3,14".
        /// </summary>
        public static string Show(double d)
        {
            int precision = 2;
            var s = "";
            if (Math.Abs(d) < 0.00000001)
            {
                d = 0;
                s = string.Format(@"{0:0}", d);
            }
            else
            {
                if (precision == 2) s = string.Format(@"{0:0.00}", d);
                if (precision == 4) s = string.Format(@"{0:0.0000}", d);
                if (precision == 6) s = string.Format(@"{0:0.000000}", d);
                s = s.Replace(",", ".");
            }
            return s;
        }

        /// <summary>
        /// Reads the value according to its storage type. Doubles use the default culture-dependent
        /// ToString on AsDouble, which is in Revit's internal units. ElementIds are shown as their
        /// integer value. An empty string becomes "NULL", but a null from AsString is returned as
        /// null.
        /// </summary>
        public static string DisplayParameter(Autodesk.Revit.DB.Parameter param)
        {
            var s = "";
            switch (param.StorageType)
            {
                case StorageType.String:
                    s = param.AsString();
                    break;
                case StorageType.Integer:
                    s = param.AsInteger().ToString();
                    break;
                case StorageType.Double:
                    s = param.AsDouble().ToString();
                    break;
                case StorageType.ElementId:
                    s = param.AsElementId().IntegerValue.ToString();
                    break;
                case StorageType.None:
                    s = param.AsString();
                    break;
                default:
                    s = param.AsString();
                    break;
            }
            if (s == "")
            {
                s = "NULL";
            }
            return s;
        }
        #endregion

        #region ClientVersion
        public static void SetPluginVersion()
        {
            try
            {
                var plugAssemblyVersion = Assembly.GetExecutingAssembly().GetName().Version;
                var plugVersion = new Version(CADVersion, plugAssemblyVersion.Major, plugAssemblyVersion.Minor,
                    plugAssemblyVersion.Revision);
                pluginVersion = plugVersion.ToString();
            }
            catch ( Exception ex)
            {
                Log("Error", ex);
                pluginVersion = "2012.0.0.0";
            }
        }
        #endregion

        #region SaveProjectPicture2

        /// <summary>
        /// Needs an active UI document, since the lookup happens outside the try. Any existing
        /// target file is deleted first, then the current view is exported at 150 DPI, 512 pixels
        /// wide, fitted horizontally. If the export throws and a file now exists at the target,
        /// that file is deleted and the export is retried once. Returns true only when an export
        /// call completes without throwing. The local `result` and `document` hide the static
        /// fields of the same names.
        /// </summary>
        public static bool SaveProjectPicture(UIApplication app, string pictureTargetFilePath, int size)
        {
            bool result = false;
            var uidoc = app.ActiveUIDocument;
            var document = uidoc.Document;

            try
            {
                FileInfo file1 = new FileInfo(pictureTargetFilePath);
                if (file1.Exists)
                    file1.Delete();

                ImageExportOptions ieo = new ImageExportOptions();
                ieo.FilePath = pictureTargetFilePath;
                ieo.ImageResolution = ImageResolution.DPI_150;
                ieo.ZoomType = ZoomFitType.FitToPage;
                ieo.FitDirection = FitDirectionType.Horizontal;
                ieo.PixelSize = 512;
                ieo.ExportRange = ExportRange.CurrentView;
                ieo.ViewName = "ViewXY";
                ieo.ShadowViewsFileType = ImageFileType.JPEGLossless;

                try
                {
                    document.ExportImage(ieo);
                    result = true;
                }
                catch (Exception ex)
                {
                    Log("Error", ex);

                    if (File.Exists(pictureTargetFilePath))
                    {
                        try
                        {
                            File.Delete(pictureTargetFilePath);
                            document.ExportImage(ieo);
                            result = true;
                        }
                        catch (Exception e)
                        {
                            Log("Error", e);
                        }
                    }
                }
            }
            catch( Exception ex)
            {
                Log("Error", ex);
            }

            return result;
        }
        #endregion
    }
}
