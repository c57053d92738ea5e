/*
 * Handles text commands from a client socket inside the Revit add-in: it sorts each command by
 * mode, waits for a result produced by other handlers and writes that result back as a ten-digit
 * length header followed by XML. The fields isBusy, command, result, isCompleted and globalClient
 * carry state between this handler, the document and view event handlers, and whatever code fills
 * in result. Document created, view activated and document closing events keep openFiles and
 * windowHandlesPerDocument, keyed by the upper-cased document path, in step with the MDI view
 * windows found through Win32 window enumeration. A background worker started by InitServer polls
 * UI Automation once a second and presses buttons in dialogs while the matching closer flag is
 * set, until LoopEnd or ExitServer clears m_repeatIt. OnShutdown unsubscribes the event handlers,
 * stops the server and the worker, and closes the log file.
 */
using System;
using System.IO;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.ComponentModel;

using System.Windows.Automation;
using System.Threading;
using System.Windows.Forms;
using System.Security.Permissions;

using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.Attributes;

using Autodesk.Revit.UI.Events;
using Autodesk.Revit.DB.Events;

using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Interop;

using System.Runtime.InteropServices;

using System.Xml;
using System.Data;
using System.Windows;

using RevitObjects;
using log4net;
using log4net.Appender;
using log4net.Core;
using log4net.Config;
using log4net.Layout;

using Autodesk.Revit.DB.Architecture;
using System.Drawing;

using AutomationCondition = System.Windows.Automation.Condition;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {

        #region Events and listener

        /// <summary>
        /// Runs one client request from start to finish. It refuses the request with code 12 when
        /// the ribbon bar cannot be reached, and with code 1 when isBusy is set or a command is
        /// still pending. Otherwise it parses text into command through ExecuteCommand, handles the
        /// mode-specific cases, waits for result and sends it. Every reply built here is framed the
        /// same way: a ten-digit, zero-padded decimal byte count of the UTF-8 XML, followed by the
        /// XML itself.
        /// </summary>
        private void Execute_hiddenFile2014(Socket client, string text)
        {
            // These flags are captured once, right after parsing; at the end they keep command set
            // for the two sync commands instead of clearing it.
            bool isSyncFromDatabaseToRevit = false;
            bool isUdlSyncFromRevitToDatabase = false;

            Log("Executing command text: " + text);

            // A ribbon bar that cannot be reached is taken to mean that a modal dialog is open.
            // The client gets a REVIT_INFO reply with code 12, and no command is parsed or
            // executed.
            if (isRibbonBarAccessible() == false)
            {
                LogException("RibbonBar is not accessible.");
                LogException("There is at least one dialog opened that must be closed by user interaction.");

                try
                {
                    UTF8Encoding encoding = new UTF8Encoding();

                    string message = "There is at least one dialog opened that must be closed by user interaction.";
                    RevitObjects.RevitObjects ro = new RevitObjects.RevitObjects("REVIT_INFO", message,
                        revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 12);
                    // The length header is computed from the UTF-8 bytes of the XML alone; header
                    // and XML are then encoded together, so the buffer sent is the ten header
                    // bytes plus the body.
                    string xmlString = GetXmlStringFromRevitObjects(ro);
                    Byte[] sendBytes = encoding.GetBytes(xmlString);
                    int bytesLen = sendBytes.Length;
                    // The format pads the count to ten digits, so a 1234-byte body gets the header
                    // 0000001234, and the header length stays fixed for any count below ten
                    // billion.
                    string bytesLenFormated = string.Format("{0:0000000000}", bytesLen);
                    string header = bytesLenFormated;
                    string fullMessage = header + xmlString;
                    sendBytes = encoding.GetBytes(fullMessage);
                    client.SendTimeout = -1; // no timeout
                    // The send is asynchronous and completes in SendData with the socket as state,
                    // so this method returns without waiting for delivery.
                    client.BeginSend(sendBytes, 0, sendBytes.Length, 0, new AsyncCallback(SendData), client);
                }
                catch (System.Exception e)
                {
                    Log("Error.", e);
                }
                return;
            }

            // isStartPage becomes true when the main window title contains RTCPS.lastUsedFiles.
            // The code treats that as no document being open, and document commands are then
            // answered with code 0.
            bool isStartPage = true;
            string versionName = m_revit.ControlledApplication.VersionName;
            WindowHandle hWndRevit = new WindowHandle(GetMainWindowHandle(m_revit));
            String sAppText = "";
            if (hWndRevit != null)
            {
                sAppText = GetText(hWndRevit.Handle);
            }
            isStartPage = sAppText.Contains(RTCPS.lastUsedFiles);

            try
            {
                UTF8Encoding encoding = new UTF8Encoding();

                int round = 0;

                // isBusy guards the whole command pipeline; when it is set, the final else branch
                // replies with code 1 and leaves command, result and globalClient untouched.
                if (isBusy == false)
                {
                    // globalClient exposes the current socket to other handlers while the command
                    // runs; it is reset to null after this branch, whichever way the branch ends.
                    globalClient = client;

                    // A non-null command means an earlier request is still outstanding, for
                    // example a sync command kept alive below, so a new request is refused with
                    // code 1.
                    if (command == null)
                    {
                        // result is cleared before parsing so that the wait loop below cannot pick
                        // up the result of the previous command.
                        result = null;
                        // ExecuteCommand must leave command set from text. The next lines read
                        // command.text, and a null command would end in the outer catch with only
                        // a log entry and no reply.
                        ExecuteCommand(text);

                        isSyncFromDatabaseToRevit = command.text == "SYNC_FROM_DATABASE_TO_REVIT";
                        isUdlSyncFromRevitToDatabase = command.text == "UDL_SYNC_FROM_REVIT_TO_DATABASE";

                        // The three mode blocks below are not exclusive. LIST_DOCUMENTS with an
                        // open file is switched to Document mode inside the second block and is
                        // then handled by the Document block as well.
                        commandModus = GetCommandModus(command.text);
                        Log(command.text);
                        if (commandModus == CommandModus.Application)
                        {
                            // Application commands run directly here. Any exception they throw is
                            // dropped by the empty catch, and the wait loop still waits for
                            // result.
                            try
                            {
                                if (command.text == "LIST_CHANGED_OBJECTS")
                                {
                                    GetModifiedElements();
                                }
                                if (command.text == "UPDATE_PORT_FILE")
                                {
                                    UpdatePortFile();
                                }
                                if (command.text == "GET_INFO")
                                {
                                    GetFeatures();
                                }

                                if (command.text == "GET_LAST_SYNC_TO_REVIT_LOG")
                                {
                                    GetSyncToRevitLog();
                                }
                                if (command.text == "GET_LAST_SYNC_FROM_REVIT_LOG")
                                {
                                    GetSyncFromRevitLog();
                                }
                            }
                            catch { }
                        }
                        if (commandModus == CommandModus.BothApplicationAndDocument)
                        {
                            // With no open file, the answer is prepared at once, and the wait loop
                            // is skipped because result and isCompleted are both set. Otherwise
                            // the mode changes to Document, so the next block runs too.
                            if (command.text == "LIST_DOCUMENTS")
                            {
                                if (isStartPage)
                                {
                                    result = new RevitObjects.RevitObjects("REVIT_INFO", "There is no opened Revit file.",
                                        revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);
                                    result.IsCompleted = true;
                                    isCompleted = true;
                                    isBusy = false;
                                }
                                else { commandModus = CommandModus.Document; }
                            }
                            // OPEN_FILE accepts only paths ending in .RVT or .RFA. The check
                            // compares the upper-cased path, so model.rvt passes, and any other
                            // extension gets a REVIT_ERROR reply with code -1.
                            if (command.text == "OPEN_FILE")
                            {
                                string cPath = command.filePath.ToUpper();
                                if (cPath.EndsWith(".RVT") == false && cPath.EndsWith(".RFA") == false)
                                {
                                    result = new RevitObjects.RevitObjects("REVIT_ERROR", "Only RVT and RFA files can be opened.",
                                        revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), -1);
                                    result.IsCompleted = true;
                                    isCompleted = true;
                                    command = null;
                                    isBusy = false;
                                }
                                else
                                {
                                    // FileInfo throws for malformed paths, which lands in the
                                    // catch and reports code 9; a well-formed path to a missing
                                    // file reports code 5. Both cases clear command, so the next
                                    // request is not refused as pending.
                                    try
                                    {
                                        FileInfo fi = new FileInfo(command.filePath);
                                        if (fi.Exists)
                                        {
                                            // OpenFile only starts the open; the reply comes from
                                            // whatever later sets result and isCompleted, which
                                            // the loop below waits for.
                                            OpenFile();
                                        }
                                        else
                                        {
                                            SendMessageToClient("File " + fi.FullName + " does not exist.", 5);
                                            isCompleted = true;
                                            command = null;
                                        }
                                    }
                                    catch
                                    {
                                        SendMessageToClient("File " + command.filePath + " is an invalid path.", 9);
                                        isCompleted = true;
                                        command = null;
                                    }
                                }
                            }
                        }
                        if (commandModus == CommandModus.Document)
                        {
                            // Document commands need an open file; with only the start page shown,
                            // the client gets code 0 at once and the wait loop is skipped.
                            if (isStartPage)
                            {
                                result = new RevitObjects.RevitObjects("REVIT_INFO", "There is no opened Revit file.",
                                    revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 0);
                                result.IsCompleted = true;
                                isCompleted = true;
                                isBusy = false;
                            }
                            else if (command.filePath != null)
                            {
                                // For SHOW_ELEMENTS on a file that is open but not active, the
                                // view of that file is made active first, without sending a reply
                                // of its own.
                                if (command.text == "SHOW_ELEMENTS" && documentIsAlreadyOpenedInRevit(command.filePath))
                                {
                                    if (isActiveDocument(command.filePath) == false)
                                    {
                                        SetActiveViewWithoutSending();
                                    }
                                }
                            }
                        }
                        // This busy-waits until another handler sets both result and isCompleted.
                        // Each round sleeps 100 milliseconds; after maxRound
                        // rounds a timeout reply with code -1 is substituted. The message text
                        // assumes the product of the two is about 30 seconds.
                        while (result == null || isCompleted == false)
                        {
                            Thread.Sleep(100);
                            round++;
                            if (round == maxRound)
                            {
                                result = new RevitObjects.RevitObjects("REVIT_INFO", "TimeOut, no data received after 30 sec.",
                                    revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), -1);
                                result.IsCompleted = true;
                                isCompleted = true;
                                isBusy = false;

                                // Clearing warningWindowCloserIsActive stops the background worker
                                // from pressing a warning button for a request that has already
                                // timed out.
                                warningWindowCloserIsActive = false;
                            }
                        }
                        try
                        {
                            // SaveResultToFile runs before the reply is built. If it throws, the
                            // catch below still resets command and isBusy, but no reply is sent.
                            SaveResultToFile();

                            // result is non-null at this point, set either by the command's
                            // handler or by the timeout branch above.
                            string xmlMessage = GetXmlStringFromRevitObjects(result);

                            // The 20000 threshold counts characters, not bytes. Shorter messages
                            // go out as one buffer holding header plus body.
                            if (xmlMessage.Length < 20000)
                            {
                                Byte[] sendBytes = encoding.GetBytes(xmlMessage);
                                int bytesLen = sendBytes.Length;
                                string bytesLenFormated = string.Format("{0:0000000000}", bytesLen);
                                string header = bytesLenFormated;
                                string fullMessage = header + xmlMessage;
                                sendBytes = encoding.GetBytes(fullMessage);
                                client.BeginSend(sendBytes, 0, sendBytes.Length, 0, new AsyncCallback(SendData), client);
                            }
                            else
                            {
                                // Large messages send the header alone first, computed from the
                                // UTF-8 byte count, and then send the body in 1000-character
                                // slices. For 2500 characters that gives chunks = 2 full slices
                                // and restBytes = 500 characters in a final slice; despite its
                                // name, restBytes counts characters.
                                int bytesLen1 = encoding.GetByteCount(xmlMessage);
                                string bytesLenFormated1 = string.Format("{0:0000000000}", bytesLen1);
                                Byte[] sendBytes1 = encoding.GetBytes(bytesLenFormated1);
                                client.BeginSend(sendBytes1, 0, sendBytes1.Length, 0, new AsyncCallback(SendData), client);

                                int chunkSize = 1000;
                                int restBytes = xmlMessage.Length % chunkSize;
                                // Math.Floor on the double quotient gives the same value as
                                // integer division here, because both operands are non-negative.
                                int chunks = (int)System.Math.Floor((double)xmlMessage.Length / chunkSize);

                                for (int i = 0; i < chunks; i++)
                                {
                                    char[] cMessage = new char[chunkSize];
                                    for (int j = 0; j < chunkSize; j++)
                                    {
                                        cMessage[j] = xmlMessage[i * chunkSize + j];
                                    }
                                    // Each slice is encoded on its own. The bytes of all slices
                                    // add up to the count in the header only because the slices
                                    // are taken in order without overlap.
                                    Byte[] sendBytes = encoding.GetBytes(cMessage);
                                    client.BeginSend(sendBytes, 0, sendBytes.Length, SocketFlags.None, new AsyncCallback(SendData), client);
                                }
                                if (restBytes > 0)
                                {
                                    char[] cMessage = new char[restBytes];
                                    for (int j = 0; j < restBytes; j++)
                                    {
                                        cMessage[j] = xmlMessage[xmlMessage.Length - restBytes + j];
                                    }
                                    Byte[] sendBytes = encoding.GetBytes(cMessage);
                                    client.BeginSend(sendBytes, 0, sendBytes.Length, SocketFlags.None, new AsyncCallback(SendData), client);
                                }
                            }

                            // The two sync commands keep command set after their reply, so later
                            // requests are refused with code 1 until other code clears command.
                            if (isSyncFromDatabaseToRevit == false && isUdlSyncFromRevitToDatabase == false)
                            {
                                command = null;
                            }
                            isBusy = false;
                        }
                        catch (System.Exception e)
                        {
                            Log("An error occurred.", e);
                            if (isSyncFromDatabaseToRevit == false && isUdlSyncFromRevitToDatabase == false)
                            {
                                command = null;
                            }
                            isBusy = false;
                        }
                    }
                    else
                    {
                        // This branch is reached when command was left set by an earlier request;
                        // the reply text marks this case with "(Command = null)", and isBusy is
                        // cleared.
                        Log("Server was not ready, another command is not finished.");
                        RevitObjects.RevitObjects ro = new RevitObjects.RevitObjects("REVIT_INFO", "Another command is not finished. Try again later. (Command = null)",
                            revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 1);
                        string xmlString = GetXmlStringFromRevitObjects(ro);
                        Byte[] sendBytes = encoding.GetBytes(xmlString);
                        int bytesLen = sendBytes.Length;
                        string bytesLenFormated = string.Format("{0:0000000000}", bytesLen);
                        string header = bytesLenFormated;
                        string fullMessage = header + xmlString;
                        sendBytes = encoding.GetBytes(fullMessage);
                        client.BeginSend(sendBytes, 0, sendBytes.Length, 0, new AsyncCallback(SendData), client);
                        isBusy = false;
                    }
                    globalClient = null;
                }
                else
                {
                    // Busy branch: only a reply with code 1 is sent, and the running command's
                    // shared state is not touched.
                    RevitObjects.RevitObjects ro = new RevitObjects.RevitObjects("REVIT_INFO", "Another command is not finished. Try again later.",
                        revitVersion.ToString(), revitFlavour, revitBuild, pluginVersion, GetPluginPath(), 1);
                    string xmlString = GetXmlStringFromRevitObjects(ro);
                    Byte[] sendBytes = encoding.GetBytes(xmlString);
                    int bytesLen = sendBytes.Length;
                    string bytesLenFormated = string.Format("{0:0000000000}", bytesLen);
                    string header = bytesLenFormated;
                    string fullMessage = header + xmlString;
                    sendBytes = encoding.GetBytes(fullMessage);
                    client.SendTimeout = -1; // no timeout
                    client.BeginSend(sendBytes, 0, sendBytes.Length, 0, new AsyncCallback(SendData), client);
                }
            }
            catch (System.Exception e)
            {
                Log("Error.", e);
            }
        }
        /// <summary>
        /// Outside stamp mode, a closed document ends any pending command. The client is told with
        /// code 0, and isCompleted, command and isBusy are reset so new requests are accepted. The
        /// catch logs and then makes the same resets, so the flags are also cleared when the first
        /// send throws.
        /// </summary>
        private void DocumentClosed(object sender, DocumentClosedEventArgs e)
        {
            if (isStampMode == false)
            {
                try
                {
                    SendMessageToClient(e.DocumentId + " has been closed.", 0);
                    isCompleted = true;
                    command = null;
                    isBusy = false;
                }
                catch (System.Exception exc)
                {
                    Log("Error", exc);
                    SendMessageToClient(e.DocumentId + " could not be closed.", 0);
                    isCompleted = true;
                    command = null;
                    isBusy = false;
                }
            }
        }

        #endregion

        #region Helpers

        // get the text inside a window
        public static string GetText(IntPtr hWnd)
        {
            // Allocate correct string length first
            int length = GetWindowTextLength(hWnd);
            // length + 1 leaves room for the terminating null that GetWindowText writes, and
            // passing sb.Capacity keeps the copy inside the buffer. A 12-character title gets a
            // 13-character buffer.
            StringBuilder sb = new StringBuilder(length + 1);
            GetWindowText(hWnd, sb, sb.Capacity);
            return sb.ToString();
        }

        // obtain a list of window handles that represents the direct children of any given hWnd
        static bool EnumWindow(IntPtr handle, IntPtr pointer)
        {
            // Callback for EnumChildWindows. The pointer is a GCHandle to the caller's list, so
            // each enumerated handle is appended, and returning true lets enumeration continue.
            GCHandle gch = GCHandle.FromIntPtr(pointer);
            List<IntPtr> list = gch.Target as List<IntPtr>;
            if (list != null)
            {
                list.Add(handle);
            }

            return true;
        }
        /// <summary>
        /// EnumChildWindows visits all descendants, not only direct children, so the collected list
        /// is filtered to the handles whose GetParent equals parent. The GCHandle keeps the list
        /// reachable from the native callback and is freed in finally, even if enumeration throws.
        /// </summary>
        public static List<IntPtr> GetDirectChildWindows(IntPtr parent)
        {
            List<IntPtr> result = new List<IntPtr>();
            List<IntPtr> list = new List<IntPtr>();
            GCHandle listHandle = GCHandle.Alloc(list);
            try
            {
                EnumWindowProc childProc = EnumWindow;
                EnumChildWindows(parent, childProc, GCHandle.ToIntPtr(listHandle));
            }
            finally
            {
                if (listHandle.IsAllocated)
                    listHandle.Free();
            }

            foreach (IntPtr childHandle in list)
            {
                if (GetParent(childHandle).ToInt32() == parent.ToInt32())
                {
                    result.Add(childHandle);
                }
            }

            return result;
        }

        /// <summary>
        /// Reads the port number from Port.xml under the common application data folder and
        /// replaces the static portNumber. On any failure, including a missing file, it logs,
        /// leaves portNumber unchanged and returns false.
        /// </summary>
        public static bool ReadPortNumber()
        {
            const string root = @"Port.xml";
            try
            {
                int oldPortNumber = portNumber;
                string portNumberPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\acadGraph\GInfoPlugin\" + root;
                XmlTextReader xmlTextReader = new XmlTextReader(portNumberPath);
                // With XmlResolver set to null, the reader does not resolve external resources
                // referenced by the file.
                xmlTextReader.XmlResolver = null;
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(PortNumber));
                PortNumber portNumberObject = (PortNumber)xmlSerializer.Deserialize(xmlTextReader);
                xmlTextReader.Close();

                portNumber = portNumberObject.number;
                Log("Portnumber has been read; old port number: " + oldPortNumber + ", new port number: " + portNumber);
                return true;
            }
            catch (Exception e)
            {
                Log("Portnumber could not be changed, port number still is: " + portNumber, e);
                return false;
            }
        }
        /// <summary>
        /// Caches the UI Automation root and the main Revit window element. CloseWindows searches
        /// only under m_mainWndFromHandle, so the worker does nothing while that element stays
        /// null.
        /// </summary>
        private static void SetMainWindow()
        {
            desktopWindow = AutomationElement.RootElement;
            WindowHandle hWndRevit = new WindowHandle(GetMainWindowHandle(m_revit));
            if (hWndRevit != null)
            {
                m_mainWndFromHandle = AutomationElement.FromHandle(hWndRevit.Handle);
                if (m_mainWndFromHandle == null)
                {
                    Log(new Exception("AutomationElement m_mainWndFromHandle == null"));
                }
            }
            else
            {
                Log(new Exception("WindowHandle _hWndRevit == null"));
            }
        }

        /// <summary>
        /// Adds a panel on the Add-Ins tab with one push button that runs Command_ExportFaces from
        /// this assembly. The large image is the embedded bitmap, and the small image is a 16 by 16
        /// copy made by Thumbnail16.
        /// </summary>
        private static void CreatePanel(UIControlledApplication application)
        {
            RibbonPanel ribbonPanel = application.CreateRibbonPanel(Tab.AddIns, RTCPS.gInfoRibbonBarTitle);
            ribbonPanel.Name = "GInfo";
            ribbonPanel.Title = RTCPS.gInfoRibbonBarTitle;
            ImageSource source = null;

            BitmapSource image = Imaging.CreateBitmapSourceFromHBitmap(Images.GInfo.GetHbitmap(), IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());

            source = image;

            PushButtonData pushButtonData2 = new PushButtonData("GInfo2", "Report", Assembly.GetExecutingAssembly().Location, typeof(Command_ExportFaces).FullName)
            {
                ToolTip = RTCPS.gInfoButtonTitle,
                Image = Thumbnail16(source),
                LargeImage = source
            };
            PushButton pushButton2 = ribbonPanel.AddItem(pushButtonData2) as PushButton;
        }

        #endregion

        /// <summary>
        /// Returns at once when revitServer was never created. Otherwise it unsubscribes each event
        /// handler listed, stops the server, ends the window-closer loop through ExitServer and
        /// drops any pending result and command. An error in these steps is logged, and the log
        /// file is still closed afterwards.
        /// </summary>
        public Result OnShutdown(UIControlledApplication application)
        {
            if (revitServer == null)
            {
                Log("RevitServer was not started at all.");
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            else
            {
                try
                {
                    application.ControlledApplication.DocumentOpened -= new EventHandler<DocumentOpenedEventArgs>(this.DocumentOpened);
                    application.ControlledApplication.DocumentCreated -= new EventHandler<DocumentCreatedEventArgs>(this.DocumentCreated);
                    application.ViewActivated -= new EventHandler<ViewActivatedEventArgs>(this.viewActivated);
                    application.ControlledApplication.DocumentClosed -= new EventHandler<DocumentClosedEventArgs>(this.DocumentClosed);
                    application.ControlledApplication.DocumentClosing -= new EventHandler<DocumentClosingEventArgs>(this.DocumentClosing);
                    application.ControlledApplication.DocumentChanged -= new EventHandler<DocumentChangedEventArgs>(this.DocumentChanged);
                    application.Idling -= new EventHandler<IdlingEventArgs>(this.application_Idling);
                    revitServer.Stop();
                    ExitServer();
                    if (result != null) { result = null; }
                    if (command != null) { command = null; }
                }
                catch (System.Exception e)
                {
                    Log("Error", e);
                }

                if (tcpServerLogFile != null)
                {
                    tcpServerLogFile.Close();
                }
            }
            return Autodesk.Revit.UI.Result.Succeeded;
        }
        /// <summary>
        /// Draws source scaled into a 16 by 16 rectangle and renders it to a bitmap at 96 DPI, so
        /// the result is 16 by 16 pixels whatever size the source has.
        /// </summary>
        private static ImageSource Thumbnail16(ImageSource source)
        {
            System.Windows.Rect bounds = new System.Windows.Rect(0, 0, 16, 16);
            DrawingVisual drawingVisual = new DrawingVisual();
            using (DrawingContext drawingContext = drawingVisual.RenderOpen())
            {
                drawingContext.DrawImage(source, bounds);
            }

            RenderTargetBitmap renderTargetBitmap = new RenderTargetBitmap(
              (int)bounds.Width, (int)bounds.Height,
              96, 96, PixelFormats.Default);
            renderTargetBitmap.Render(drawingVisual);
            return renderTargetBitmap;
        }


        /// <summary>
        /// Handlers are attached before RunWorkerAsync, and LoopStart sets m_repeatIt before the
        /// worker starts. CloseWindows returns at once when m_repeatIt is false, so this order must
        /// stay.
        /// </summary>
        public static void InitServer()
        {
            backgroundWorker1 = new BackgroundWorker();
            backgroundWorker1.WorkerSupportsCancellation = true;

            InitializeBackgoundWorker();

            LoopStart();
            backgroundWorker1.RunWorkerAsync();

            isRunning = true;
        }
        /// <summary>
        /// Clearing m_repeatIt is what ends the CloseWindows loop. CancelAsync only raises the
        /// cancellation request, which CloseWindows does not read, so the worker stops after
        /// finishing its current pass.
        /// </summary>
        public static void ExitServer()
        {
            LoopEnd();
            backgroundWorker1.CancelAsync();
            isRunning = false;
        }
        public static void InitializeBackgoundWorker()
        {
            backgroundWorker1.DoWork += new DoWorkEventHandler(backgroundWorker1_DoWork);
            backgroundWorker1.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);
            backgroundWorker1.ProgressChanged += new ProgressChangedEventHandler(backgroundWorker1_ProgressChanged);
        }
        /// <summary>
        /// Runs CloseWindows on the worker thread; a false result would cancel the worker and clear
        /// m_repeatIt, but the CloseWindows shown returns only true.
        /// </summary>
        public static void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker worker = sender as BackgroundWorker;
            e.Result = CloseWindows(worker, e);
            if ((bool)e.Result == false)
            {
                worker.CancelAsync();
                m_repeatIt = false;
            }
        }
        /// <summary>
        /// Once a second, for each closer flag that is set, looks for a child window of the main
        /// Revit window and invokes a named button in it. windowCloserIsActive presses RTCPS.OK and
        /// errorCloserIsActive presses RTCPS.close, both in a window named Revit.
        /// warningWindowCloserIsActive presses RTCPS.buttonOKName in a window titled with flavour
        /// and version. The first two flags are cleared once their window is found; the warning
        /// flag is cleared only after its button was invoked without error. Any exception in a pass
        /// clears all three flags, and the loop goes on.
        /// </summary>
        public static bool CloseWindows(BackgroundWorker worker, DoWorkEventArgs e)
        {
            while (m_repeatIt)
            {
                try
                {
                    Thread.Sleep(1000);
                    if (windowCloserIsActive && m_mainWndFromHandle != null)
                    {
                        PropertyCondition controlTypeProperty1 = new PropertyCondition(AutomationElement.LocalizedControlTypeProperty, "window");
                        PropertyCondition nameProperty1 = new PropertyCondition(AutomationElement.NameProperty, "Revit");
                        PropertyCondition controlTypeProperty2 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Window);
                        AutomationCondition automationCondition1 = new AndCondition(nameProperty1, controlTypeProperty2);
                        Thread.Sleep(300);
                        // TreeScope.Children limits the search to direct children of the main
                        // window, so a dialog that is not a direct child of it is not found.
                        AutomationElement testElement1 = m_mainWndFromHandle.FindFirst(TreeScope.Children, automationCondition1);
                        if (testElement1 != null)
                        {
                            PropertyCondition nameProperty2 = new PropertyCondition(AutomationElement.NameProperty, RTCPS.OK);
                            PropertyCondition controlTypeProperty3 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Button);
                            AutomationCondition automationCondition2 = new AndCondition(nameProperty2, controlTypeProperty3);
                            AutomationElement testElement2 = testElement1.FindFirst(TreeScope.Children, automationCondition2);
                            InvokePattern buttonInvPattern = testElement2.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
                            try
                            {
                                buttonInvPattern.Invoke();
                            }
                            catch (Exception ex) { Log("Error", ex); }

                            windowCloserIsActive = false;
                        }
                    }
                    if (errorCloserIsActive && m_mainWndFromHandle != null)
                    {
                        PropertyCondition controlTypeProperty1 = new PropertyCondition(AutomationElement.LocalizedControlTypeProperty, "window");
                        PropertyCondition nameProperty1 = new PropertyCondition(AutomationElement.NameProperty, "Revit");
                        PropertyCondition controlTypeProperty2 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Window);
                        AutomationCondition automationCondition1 = new AndCondition(nameProperty1, controlTypeProperty2);
                        Thread.Sleep(300);
                        AutomationElement testElement1 = m_mainWndFromHandle.FindFirst(TreeScope.Children, automationCondition1);
                        if (testElement1 != null)
                        {
                            PropertyCondition nameProperty2 = new PropertyCondition(AutomationElement.NameProperty, RTCPS.close);
                            PropertyCondition controlTypeProperty3 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Button);
                            AutomationCondition automationCondition2 = new AndCondition(nameProperty2, controlTypeProperty3);
                            AutomationElement testElement2 = testElement1.FindFirst(TreeScope.Children, automationCondition2);
                            InvokePattern buttonInvPattern = testElement2.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
                            try
                            {
                                buttonInvPattern.Invoke();
                            }
                            catch (Exception ex) { Log("Error", ex); }

                            errorCloserIsActive = false;
                        }
                    }
                    if (warningWindowCloserIsActive && m_mainWndFromHandle != null)
                    {
                        // The warning window is matched by its full title: the literal "Autodesk
                        // Revit ", then revitFlavour, a space and revitVersion.
                        PropertyCondition nameProperty1 = new PropertyCondition(AutomationElement.NameProperty, "Autodesk Revit " + revitFlavour + " " + revitVersion);
                        PropertyCondition controlTypeProperty1 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Window);
                        AutomationCondition automationCondition1 = new AndCondition(nameProperty1, controlTypeProperty1);
                        Thread.Sleep(200);
                        AutomationElement testElement1 = m_mainWndFromHandle.FindFirst(TreeScope.Children, automationCondition1);
                        if (testElement1 != null)
                        {
                            PropertyCondition nameProperty2 = new PropertyCondition(AutomationElement.NameProperty, RTCPS.buttonOKName);
                            PropertyCondition controlTypeProperty2 = new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Button);
                            AutomationCondition automationCondition2 = new AndCondition(nameProperty2, controlTypeProperty2);
                            AutomationElement testElement2 = testElement1.FindFirst(TreeScope.Children, automationCondition2);
                            // This branch checks the button for null; when no such button exists,
                            // the flag stays set and the search repeats on the next pass.
                            if (testElement2 != null)
                            {
                                InvokePattern buttonInvPattern = testElement2.GetCurrentPattern(InvokePattern.Pattern) as InvokePattern;
                                try
                                {
                                    buttonInvPattern.Invoke();
                                    warningWindowCloserIsActive = false;
                                }
                                catch (Exception ex) { Log("Error", ex); }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    windowCloserIsActive = false;
                    errorCloserIsActive = false;
                    warningWindowCloserIsActive = false;
                    Log("Error", ex);
                }
            }
            return true;
        }
        /// <summary>
        /// Has no effect on either path; the early return and falling through end the same way.
        /// </summary>
        public static void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (m_repeatIt == false)
            {
                return;
            }
        }
        /// <summary>
        /// When the worker finishes for any reason, the loop flag is cleared, so InitServer has to
        /// run again to restart window closing.
        /// </summary>
        public static void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            m_repeatIt = false;
        }
        public static void LoopStart()
        {
            m_repeatIt = true;
        }

        public static void LoopEnd()
        {
            m_repeatIt = false;
        }

        /// <summary>
        /// Outside stamp mode, makes the new document current in document and revit, and registers
        /// its upper-cased path in openFiles and windowHandlesPerDocument, along with the active
        /// view window when one is found. Documents with an empty PathName are not registered, and
        /// errors are only logged.
        /// </summary>
        private void DocumentCreated(object sender, DocumentCreatedEventArgs e)
        {
            if (isStampMode == false)
            {
                try
                {
                    Document doc = e.Document;

                    if (doc == null) return;

                    document = doc;

                    if (String.IsNullOrEmpty(doc.PathName) == false)
                    {
                        string title = doc.PathName.ToUpper();
                        // Upper-casing the path makes the keys case-insensitive, so paths that
                        // differ only in letter case share one entry; IndexOf and ContainsKey keep
                        // duplicates out.
                        if (openFiles.IndexOf(title) == -1) { openFiles.Add(title); }
                        if (windowHandlesPerDocument.ContainsKey(title) == false)
                        {
                            windowHandlesPerDocument.Add(title, new List<IntPtr>());
                        }
                        IntPtr activeView = GetActiveViewHandle();
                        if (activeView != IntPtr.Zero)
                        {
                            windowHandlesPerDocument[title].Add(activeView);
                        }
                    }
                    revit = new UIApplication(document.Application);
                    isMetric = doc.DisplayUnitSystem == DisplayUnit.METRIC;
                }
                catch (Exception exc)
                {
                    Log("DocumentCreated event error", exc);
                }
            }
        }
        /// <summary>
        /// Looks under the main window for a direct child whose class name contains MDIClient.
        /// Among that child's view windows with titles longer than three characters, it returns the
        /// one equal to what GetTopWindow reports for the MDI client, or IntPtr.Zero when none
        /// matches.
        /// </summary>
        private IntPtr GetActiveViewHandle()
        {
            IntPtr result = IntPtr.Zero;
            WindowHandle hWndRevit = new WindowHandle(GetMainWindowHandle(m_revit));
            if (hWndRevit != null)
            {
                List<IntPtr> directChildren = GetDirectChildWindows(hWndRevit.Handle);
                foreach (IntPtr mdiChild in directChildren)
                { 
                    // 100 is used both as the buffer capacity for the class
                    // name and as the maximum length passed to GetClass.
                    System.Text.StringBuilder sbClass = new System.Text.StringBuilder(100);
                    int lenClass = GetClass(mdiChild, sbClass, 100);
                    if (sbClass.ToString().Contains("MDIClient"))
                    {
                        List<IntPtr> viewWindows = GetDirectChildWindows(mdiChild);
                        List<IntPtr> viewWindowsWithText = new List<IntPtr>();
                        foreach (IntPtr viewWindow in viewWindows)
                        {
                            if (GetWindowTextLength(viewWindow) > 3)
                            {
                                viewWindowsWithText.Add(viewWindow);
                            }
                        }
                        foreach (IntPtr viewWindow in viewWindowsWithText)
                        {
                            // GetTopWindow is called again for each candidate with the same
                            // argument; the first candidate equal to it is returned at once.
                            IntPtr topWindow = GetTopWindow(mdiChild);
                            if (topWindow.ToInt32() == viewWindow.ToInt32())
                            {
                                result = topWindow;
                                return result;
                            }
                        }
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Runs the same search as GetActiveViewHandle but returns every titled view window in the
        /// MDI client; viewActivated uses the list to drop handles of windows that have closed.
        /// </summary>
        private List<IntPtr> GetOpenMDIWindows()
        {
            List<IntPtr> result = new List<IntPtr>();
            WindowHandle hWndRevit = new WindowHandle(GetMainWindowHandle(m_revit));
            if (hWndRevit != null)
            {
                List<IntPtr> directChildren = GetDirectChildWindows(hWndRevit.Handle);
                foreach (IntPtr mdiChild in directChildren)
                {
                    System.Text.StringBuilder sbClass = new System.Text.StringBuilder(100);
                    int lenClass = GetClass(mdiChild, sbClass, 100);
                    if (sbClass.ToString().Contains("MDIClient"))
                    {
                        List<IntPtr> viewWindows = GetDirectChildWindows(mdiChild);
                        foreach (IntPtr viewWindow in viewWindows)
                        {
                            if (GetWindowTextLength(viewWindow) > 3)
                            {
                                result.Add(viewWindow);
                            }
                        }
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// On each view activation outside stamp mode, refreshes revit and isMetric from the view's
        /// document and prunes every handle list to windows still open. It then adds the active
        /// view to the activated document's list, but only when that document already has an entry
        /// and the handle is new.
        /// </summary>
        private void viewActivated(object sender, ViewActivatedEventArgs args)
        {
            if (isStampMode == false)
            {
                if (args != null)
                {
                    if (args.CurrentActiveView != null)
                    {
                        Document doc = args.CurrentActiveView.Document;
                        if (doc != null)
                        {
                            revit = new UIApplication(doc.Application);
                            isMetric = doc.DisplayUnitSystem == DisplayUnit.METRIC;

                            if (String.IsNullOrEmpty(doc.PathName) == false)
                            {
                                string title = doc.PathName.ToUpper();

                                IntPtr activeView = GetActiveViewHandle();

                                List<IntPtr> openMDIWindows = GetOpenMDIWindows();
                                // ToList takes a snapshot of the pairs because the loop assigns
                                // into windowHandlesPerDocument, which would otherwise break
                                // enumeration of the dictionary itself.
                                foreach (var docKV in windowHandlesPerDocument.ToList())
                                {
                                    List<IntPtr> windowHandles = new List<IntPtr>();
                                    foreach (IntPtr windowHandle in docKV.Value)
                                    {
                                        if (openMDIWindows.IndexOf(windowHandle) > -1)
                                        {
                                            windowHandles.Add(windowHandle);
                                        }
                                    }
                                    windowHandlesPerDocument[docKV.Key] = windowHandles;
                                }
                                // Entries are not created here, so a path without a key in
                                // windowHandlesPerDocument gains no handle on activation.
                                if (activeView != IntPtr.Zero
                                    && windowHandlesPerDocument.ContainsKey(title)
                                    && windowHandlesPerDocument[title].IndexOf(activeView) == -1)
                                {
                                    windowHandlesPerDocument[title].Add(activeView);
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Removes the closing document's upper-cased path from openFiles and
        /// windowHandlesPerDocument; documents without a path are ignored. The client notification
        /// comes later from DocumentClosed.
        /// </summary>
        private void DocumentClosing(object sender, DocumentClosingEventArgs e)
        {
            if (e.Document != null)
            {
                Document doc = e.Document;
                if (isStampMode == false)
                {
                    try
                    {
                        if (String.IsNullOrEmpty(doc.PathName) == false)
                        {
                            string title = doc.PathName.ToUpper();
                            // Remove drops only the first match; DocumentCreated adds a path only
                            // when it is not yet present, so one Remove clears it.
                            if (openFiles.IndexOf(title) > -1) { openFiles.Remove(title); }
                            if (windowHandlesPerDocument.ContainsKey(title))
                            {
                                windowHandlesPerDocument.Remove(title);
                            }
                        }
                    }
                    catch (Exception exc)
                    {
                        Log("DocumentClosing event error", exc);
                    }
                }
            }
        }
    }
}
