// Example host of 028_RevitTCPServerPlugin: does Revit's part and no more. It puts Port.xml where the
// add-in reads it, loads the add-in named by the .addin manifest, calls OnStartup with the stand-in
// UIControlledApplication, opens the stand-in document Sample.rvt and raises Idling while the add-in's
// TCP server waits for commands.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Automation;
using System.Xml.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitHost
{
    public class Host
    {
        public Application Application { get; } = new Application();
        public UIControlledApplication UIControlledApplication { get; private set; }
        public IExternalApplication AddIn { get; private set; }
        public AutomationElement Ribbon { get; private set; }
        public AutomationElement ThinLines { get; private set; }
        volatile bool running;

        /// <summary>
        /// While set, Revit raises no Idling event (it is busy with something of its own).
        /// </summary>
        public volatile bool Busy;
        Thread idling;

        /// <summary>
        /// The commands that the add-in posted, in the order Revit ran them once Idling had returned:
        /// the host shows no view windows, so there is nothing to tile; ExitRevit sets Exited.
        /// </summary>
        public readonly List<PostableCommand> RanCommands = new List<PostableCommand>();
        public readonly ManualResetEvent Exited = new ManualResetEvent(false);

        /// <summary>
        /// The folder that holds Port.xml for the add-in (CommonApplicationData\acadGraph\GInfoPlugin).
        /// </summary>
        public static string PortFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "acadGraph", "GInfoPlugin"); }
        }

        public static void InstallPortFile(string portXml)
        {
            Directory.CreateDirectory(PortFolder);
            File.Copy(portXml, Path.Combine(PortFolder, "Port.xml"), true);
        }

        /// <summary>
        /// Loads the add-in of the manifest and starts it; documents with the name Sample.rvt open
        /// as the sample model.
        /// </summary>
        public Result Start(string addinManifest)
        {
            Application.DocumentLoader = (app, path) =>
                Path.GetFileName(path).Equals("Sample.rvt", StringComparison.OrdinalIgnoreCase) ? SampleModel.Create(app, path) : SampleModel.CreateEmpty(app, path);
            UIControlledApplication = new UIControlledApplication(Application);

            // Revit's main window with its ribbon, as UI Automation sees it.
            AutomationElement mainWindow = new AutomationElement("Autodesk Revit " + Application.VersionNumber, ControlType.Window, "");
            Ribbon = mainWindow.Add(new AutomationElement("RibbonHostWindow", ControlType.Pane, "RibbonHostWindow") { BoundingRectangle = new System.Windows.Rect(0, 0, 1600, 150) });
            AutomationElement.Register(UIControlledApplication.MainWindowHandle, mainWindow);
            // Revit's ribbon frame window: the quick access toolbar in its first child holds the Thin Lines toggle.
            IntPtr frame = CreateStandInWindow(UIControlledApplication.MainWindowHandle, "AdImpApplicationFrame", "AdImpApplicationFrame", 1600, 150);
            AutomationElement frameChild = new AutomationElement("", ControlType.Pane, "");
            AutomationElement.Register(CreateStandInWindow(frame, "AdImpApplicationFrameChild", "", 1600, 150), frameChild);
            ThinLines = frameChild.Add(new AutomationElement("Quick Access Toolbar", ControlType.Custom, "QuickAccessToolbar"))
                .Add(new AutomationElement("Thin Lines", ControlType.Custom, "ID_THIN_LINES_RibbonItemControl"))
                .Add(new AutomationElement("Thin Lines", ControlType.Button, "ID_THIN_LINES"));

            XElement addIn = XDocument.Load(addinManifest).Root.Elements("AddIn").First(a => (string)a.Attribute("Type") == "Application");
            string assemblyPath = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(addinManifest)), (string)addIn.Element("Assembly"));
            Assembly assembly = Assembly.LoadFrom(assemblyPath);
            AddIn = (IExternalApplication)Activator.CreateInstance(assembly.GetType((string)addIn.Element("FullClassName"), true));
            Result result = AddIn.OnStartup(UIControlledApplication);

            running = true;
            idling = new Thread(() =>
            {
                while (running)
                {
                    if (!Busy)
                    {
                        UIControlledApplication.RaiseIdling();
                        foreach (PostableCommand posted in UIControlledApplication.TakePostedCommands())
                        {
                            lock (RanCommands) RanCommands.Add(posted);
                            if (posted == PostableCommand.ExitRevit) Exited.Set();
                        }
                    }
                    Thread.Sleep(20);
                }
            });
            idling.IsBackground = true;
            idling.Start();
            return result;
        }

        [DllImport("user32")]
        static extern IntPtr CreateStandInWindow(IntPtr parent, string className, string title, int width, int height);

        /// <summary>
        /// Opens a document as a user would, on Revit's thread (between two Idling events).
        /// </summary>
        public Document Open(string path)
        {
            Document doc = null;
            Exception error = null;
            EventHandler<Autodesk.Revit.UI.Events.IdlingEventArgs> once = null;
            ManualResetEvent done = new ManualResetEvent(false);
            once = (sender, e) =>
            {
                UIControlledApplication.Idling -= once;
                try { doc = ((UIApplication)sender).OpenAndActivateDocument(path).Document; }
                catch (Exception ex) { error = ex; }
                done.Set();
            };
            UIControlledApplication.Idling += once;
            done.WaitOne();
            if (error != null) throw error;
            return doc;
        }

        public void Stop()
        {
            running = false;
            idling.Join();
            AddIn.OnShutdown(UIControlledApplication);
        }
    }

    public static class Program
    {
        /// <summary>
        /// RevitHost.exe [work folder] [seconds]: serves until Enter is pressed (or the seconds have passed),
        /// or until a client has Revit exit (KILLREVIT).
        /// </summary>
        public static int Main(string[] args)
        {
            string exeFolder = AppDomain.CurrentDomain.BaseDirectory;
            string workFolder = args.Length > 0 ? args[0] : Path.Combine(Path.GetTempPath(), "RevitHost");
            Directory.CreateDirectory(workFolder);
            Host.InstallPortFile(Path.Combine(exeFolder, "Port.xml"));

            Host host = new Host();
            if (host.Start(Path.Combine(exeFolder, "RevitTCPServerPlugin.addin")) != Result.Succeeded)
            {
                Console.WriteLine("The add-in did not start.");
                return 1;
            }
            string sample = Path.Combine(workFolder, "Sample.rvt");
            if (!File.Exists(sample))
            {
                SampleModel.Create(host.Application, sample).SaveAs(sample);
            }
            host.Open(sample);
            // The user's answer to a rectangle pick: a rectangle around the office (room 101).
            Autodesk.Revit.UI.Selection.Selection.RectanglePick = new Outline(new XYZ(-1, -1, -100), new XYZ(20.5, 21, 100));
            Console.WriteLine("Serving " + sample + " on port " + XDocument.Load(Path.Combine(Host.PortFolder, "Port.xml")).Root.Attribute("Number").Value);
            Task serving = args.Length > 1 ? Task.Delay(TimeSpan.FromSeconds(double.Parse(args[1], System.Globalization.CultureInfo.InvariantCulture)))
                : Task.Run(() => Console.ReadLine());
            if (WaitHandle.WaitAny(new[] { ((IAsyncResult)serving).AsyncWaitHandle, host.Exited }) == 1)
            {
                // Revit exits a moment after the command that asked for it, whose reply goes out first.
                Thread.Sleep(1000);
            }
            host.Stop();
            return 0;
        }
    }
}
