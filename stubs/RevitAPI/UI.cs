// Stand-in for the Revit API user interface classes (RevitAPIUI, see Types.cs): the session's active
// document, the ribbon items the add-in creates, selection, and the Idling and ViewActivated events
// that the host raises.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Events;

namespace Autodesk.Revit.UI
{
    public enum Result { Failed = -1, Succeeded = 0, Cancelled = 1 }
    public enum Tab { AddIns, Analyze }

    public interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);
        Result OnShutdown(UIControlledApplication application);
    }
    public interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }
    public interface IExternalCommandAvailability
    {
        bool IsCommandAvailable(UIApplication applicationData, CategorySet selectedCategories);
    }

    // What Revit's user interface holds for one session: the active document, the ribbon and the events.
    internal class UISession
    {
        internal static readonly Dictionary<Application, UISession> sessions = new Dictionary<Application, UISession>();
        internal static UISession Of(Application app)
        {
            lock (sessions)
            {
                UISession s;
                if (!sessions.TryGetValue(app, out s)) sessions[app] = s = new UISession();
                return s;
            }
        }
        internal Document activeDocument;
        internal readonly Dictionary<Document, Selection.Selection> selections = new Dictionary<Document, Selection.Selection>();
        internal readonly List<RibbonPanel> panels = new List<RibbonPanel>();
        internal EventHandler<IdlingEventArgs> idling;
        internal EventHandler<ViewActivatedEventArgs> viewActivated;
        internal IntPtr mainWindowHandle = new IntPtr(0x10000);
        internal IntPtr mdiClient;
        internal readonly List<PostableCommand> posted = new List<PostableCommand>();
    }

    // Revit's own commands that an add-in may post; Revit runs them once the add-in returns.
    public enum PostableCommand { TileWindows, ExitRevit }
    public partial class RevitCommandId
    {
        RevitCommandId(PostableCommand command) { Command = command; }
        internal PostableCommand Command { get; }
        public static RevitCommandId LookupPostableCommandId(PostableCommand postableCommand) { return new RevitCommandId(postableCommand); }
    }

    public partial class UIControlledApplication
    {
        readonly Application app;
        readonly UISession ui;
        // Host side: the object that Revit hands to OnStartup.
        public UIControlledApplication(Application application)
        {
            app = application;
            ui = UISession.Of(app);
            ControlledApplication = new ControlledApplication(app);
        }
        public ControlledApplication ControlledApplication { get; }
        public IntPtr MainWindowHandle { get { return ui.mainWindowHandle; } }
        public RibbonPanel CreateRibbonPanel(string panelName) { return CreateRibbonPanel(Tab.AddIns, panelName); }
        /// <summary>
        /// The tab is ignored and a repeated name is not refused; Revit places the panel on the
        /// given tab and throws for a panel name that already exists.
        /// </summary>
        public RibbonPanel CreateRibbonPanel(Tab tab, string panelName)
        {
            RibbonPanel p = new RibbonPanel { Name = panelName, Title = panelName };
            ui.panels.Add(p);
            return p;
        }
        public List<RibbonPanel> GetRibbonPanels() { return ui.panels.ToList(); }
        // Host side: the commands that add-ins posted, for the host to run (and forget).
        public List<PostableCommand> TakePostedCommands()
        {
            lock (ui.posted) { List<PostableCommand> p = ui.posted.ToList(); ui.posted.Clear(); return p; }
        }
        public event EventHandler<IdlingEventArgs> Idling { add { ui.idling += value; } remove { ui.idling -= value; } }
        public event EventHandler<ViewActivatedEventArgs> ViewActivated { add { ui.viewActivated += value; } remove { ui.viewActivated -= value; } }

        // Host side: Revit raises Idling whenever it waits for the user; the sender is the UIApplication.
        public void RaiseIdling()
        {
            EventHandler<IdlingEventArgs> h = ui.idling;
            if (h != null) h(new UIApplication(app), new IdlingEventArgs());
        }
    }

    public partial class UIApplication
    {
        readonly UISession ui;
        public UIApplication(Application application) { Application = application; ui = UISession.Of(application); }
        public Application Application { get; }
        public IntPtr MainWindowHandle { get { return ui.mainWindowHandle; } }
        public UIDocument ActiveUIDocument
        {
            get
            {
                Document d = ui.activeDocument;
                if (d == null || !Application.Documents.Contains(d)) d = ui.activeDocument = Application.Documents.LastOrDefault();
                return d == null ? null : new UIDocument(d);
            }
        }
        public UIDocument OpenAndActivateDocument(string fileName)
        {
            Document d = Application.Documents.FirstOrDefault(x => string.Equals(x.PathName, fileName, StringComparison.OrdinalIgnoreCase))
                ?? Application.OpenDocumentFile(fileName);
            if (d.ActiveView == null) d.ActiveView = d.StartingView ?? new FilteredElementCollector(d).OfClass(typeof(View)).Cast<View>().FirstOrDefault();
            Activate(d);
            return new UIDocument(d);
        }
        internal void Activate(Document d)
        {
            ui.activeDocument = d;
            if (d.ActiveView != null) ViewWindows.Open(this, d.ActiveView);
            if (d.ActiveView != null && ui.viewActivated != null) ui.viewActivated(this, new ViewActivatedEventArgs(d.ActiveView));
        }
        public event EventHandler<IdlingEventArgs> Idling { add { ui.idling += value; } remove { ui.idling -= value; } }
        public event EventHandler<ViewActivatedEventArgs> ViewActivated { add { ui.viewActivated += value; } remove { ui.viewActivated -= value; } }
        internal UISession Session { get { return ui; } }
        public void PostCommand(RevitCommandId commandId) { lock (ui.posted) ui.posted.Add(commandId.Command); }
    }

    // Revit's view windows as the add-in finds them through user32 (the native stand-in, stubs/win32): the
    // main window's MDI client holds a window for each view shown, titled "<view type>: <view name> - <file
    // name>"; showing one makes its view the active one, and its picture (gdi32's BitBlt) is the view's
    // drawing with the selection in blue.
    internal static class ViewWindows
    {
        [DllImport("user32")] static extern IntPtr CreateStandInWindow(IntPtr parent, string className, string title, int width, int height);
        [DllImport("user32")] static extern void DestroyStandInWindow(IntPtr window);
        [DllImport("user32")] static extern void SetStandInShowHandler(ShowHandler show);
        // Named by its file: Mono maps the name gdi32 to libgdiplus.
        [DllImport("libgdi32")] static extern void SetStandInPaintHandler(PaintHandler paint);
        delegate void ShowHandler(IntPtr window, int command);
        delegate IntPtr PaintHandler(IntPtr window);
        static readonly ShowHandler show = Show;
        static readonly PaintHandler paint = Paint;
        static readonly Dictionary<IntPtr, View> views = new Dictionary<IntPtr, View>();
        const int size = 640;

        internal static void Open(UIApplication app, View view)
        {
            UISession ui = app.Session;
            lock (views)
            {
                foreach (IntPtr closed in views.Where(w => !app.Application.Documents.Contains(w.Value.Document)).Select(w => w.Key).ToList())
                {
                    DestroyStandInWindow(closed);
                    views.Remove(closed);
                }
                if (views.ContainsValue(view)) return;
                if (ui.mdiClient == IntPtr.Zero)
                {
                    SetStandInShowHandler(show);
                    SetStandInPaintHandler(paint);
                    ui.mdiClient = CreateStandInWindow(ui.mainWindowHandle, "MDIClient", "", size, size);
                }
                string type = view.ViewType == ViewType.ThreeD ? "3D View" : System.Text.RegularExpressions.Regex.Replace(view.ViewType.ToString(), "(?<=[a-z])(?=[A-Z])", " ");
                views[CreateStandInWindow(ui.mdiClient, "AfxFrameOrView", type + ": " + view.Name + " - " + System.IO.Path.GetFileName(view.Document.PathName), size, size)] = view;
            }
        }

        // Shown normally, maximized or restored (SW_SHOWNORMAL, SW_MAXIMIZE, SW_SHOW, SW_RESTORE).
        static void Show(IntPtr window, int command)
        {
            View view;
            lock (views) if (!views.TryGetValue(window, out view)) return;
            if (new[] { 1, 3, 5, 9 }.Contains(command) && view.Document.Application.Documents.Contains(view.Document)) new UIDocument(view.Document).ActiveView = view;
        }

        static IntPtr Paint(IntPtr window)
        {
            View view;
            lock (views) if (!views.TryGetValue(window, out view)) return IntPtr.Zero;
            using (System.Drawing.Bitmap picture = ImageExport.Draw(view.Document, view, size, new UIDocument(view.Document).Selection.GetElementIds()))
                return picture.GetHbitmap();
        }
    }

    public partial class UIDocument
    {
        public UIDocument(Document document) { Document = document; }
        public Document Document { get; }
        public Selection.Selection Selection
        {
            get
            {
                UISession ui = UISession.Of(Document.Application);
                Selection.Selection s;
                if (!ui.selections.TryGetValue(Document, out s)) ui.selections[Document] = s = new Selection.Selection(Document);
                return s;
            }
        }
        public View ActiveView
        {
            get { return Document.ActiveView; }
            set
            {
                Document.ActiveView = value;
                UIApplication app = new UIApplication(Document.Application);
                app.Activate(Document);
            }
        }
        public View ActiveGraphicalView { get { return Document.ActiveView; } }
        public IList<UIView> GetOpenUIViews()
        {
            // Only the active view, if any; Revit returns a UIView for every open view window of
            // the document.
            return Document.ActiveView == null ? new List<UIView>() : new List<UIView> { new UIView(Document.ActiveView) };
        }
        public void ShowElements(ElementId id) { ShowElements(new List<ElementId> { id }); }
        /// <summary>
        /// Only records the ids in the static shown list; Revit zooms the active view to those
        /// elements.
        /// </summary>
        public void ShowElements(ICollection<ElementId> ids) { shown = ids.ToList(); }
        public void ShowElements(ElementSet elements) { shown = elements.Cast<Element>().Select(e => e.Id).ToList(); }
        /// <summary>
        /// Does nothing here; in Revit it redraws the active view.
        /// </summary>
        public void RefreshActiveView() { }
        public bool SaveAndClose() { Document.Close(true); return true; }
        // Host side: the ids that the last ShowElements call zoomed to.
        public static List<ElementId> shown = new List<ElementId>();
    }

    public partial class UIView
    {
        readonly View view;
        internal UIView(View view) { this.view = view; }
        public ElementId ViewId { get { return view.Id; } }
        public IList<XYZ> GetZoomCorners()
        {
            BoundingBoxXYZ b = view.CropBox ?? new BoundingBoxXYZ { Min = new XYZ(-50, -50, 0), Max = new XYZ(50, 50, 0) };
            return new List<XYZ> { b.Min, b.Max };
        }
        /// <summary>
        /// Zooming overwrites the view's crop box here, which GetZoomCorners and ZoomToFit also
        /// read and write; in Revit zooming changes only the window's visible area and leaves the
        /// crop box alone.
        /// </summary>
        public void ZoomAndCenterRectangle(XYZ viewCorner1, XYZ viewCorner2) { view.CropBox = new BoundingBoxXYZ { Min = viewCorner1, Max = viewCorner2 }; }
        // Zooms to the extents of what the view shows.
        public void ZoomToFit()
        {
            BoundingBoxXYZ b = Boxes.Of(new FilteredElementCollector(view.Document, view.Id).Select(e => e.get_BoundingBox(view)).Where(x => x != null).SelectMany(x => new[] { x.Min, x.Max }));
            if (b != null) view.CropBox = b;
        }
        /// <summary>
        /// Zoom and Close do nothing here, while Revit zooms the window by the factor and closes
        /// the view window.
        /// </summary>
        public void Zoom(double zoomFactor) { }
        public void Close() { }
        /// <summary>
        /// A fixed rectangle; Revit reports the view window's real position on screen.
        /// </summary>
        public Rectangle GetWindowRectangle() { return new Rectangle(0, 0, 1024, 768); }
    }

    public partial class Rectangle
    {
        public Rectangle(int left, int top, int right, int bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public int Left { get; }
        public int Top { get; }
        public int Right { get; }
        public int Bottom { get; }
    }

    public partial class ExternalCommandData
    {
        // Host side: what Revit hands to IExternalCommand.Execute.
        public ExternalCommandData(UIApplication application) { Application = application; }
        public UIApplication Application { get; }
        public View View { get { UIDocument d = Application.ActiveUIDocument; return d == null ? null : d.ActiveView; } }
        public IDictionary<string, string> JournalData { get; } = new Dictionary<string, string>();
    }

    public abstract partial class RibbonItem
    {
        public string Name { get; set; }
        public string ItemText { get; set; }
        public string ToolTip { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
    }
    public partial class RibbonPanel
    {
        internal readonly List<RibbonItem> items = new List<RibbonItem>();
        public string Name { get; set; }
        public string Title { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public RibbonItem AddItem(RibbonItemData itemData)
        {
            // Any item data other than PushButtonData fails this cast with an
            // InvalidCastException, while Revit also accepts other kinds such as pulldown or split
            // button data.
            PushButtonData d = (PushButtonData)itemData;
            PushButton b = new PushButton(d);
            items.Add(b);
            return b;
        }
        public IList<RibbonItem> GetItems() { return items.ToList(); }
    }
    public abstract partial class RibbonItemData
    {
        protected RibbonItemData(string name) { Name = name; }
        public string Name { get; }
        public string Text { get; set; }
        public string ToolTip { get; set; }
    }
    public abstract partial class ButtonData : RibbonItemData
    {
        protected ButtonData(string name, string text) : base(name) { Text = text; }
        public System.Windows.Media.ImageSource Image { get; set; }
        public System.Windows.Media.ImageSource LargeImage { get; set; }
    }
    public partial class PushButtonData : ButtonData
    {
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text)
        {
            AssemblyName = assemblyName; ClassName = className;
        }
        public string AssemblyName { get; set; }
        public string ClassName { get; set; }
        public string AvailabilityClassName { get; set; }
    }
    public abstract partial class RibbonButton : RibbonItem
    {
        public System.Windows.Media.ImageSource Image { get; set; }
        public System.Windows.Media.ImageSource LargeImage { get; set; }
    }
    public partial class PushButton : RibbonButton
    {
        internal PushButton(PushButtonData d)
        {
            Name = d.Name; ItemText = d.Text; ToolTip = d.ToolTip; Image = d.Image; LargeImage = d.LargeImage;
            AssemblyName = d.AssemblyName; ClassName = d.ClassName;
        }
        public string AssemblyName { get; }
        public string ClassName { get; }
    }

    public enum TaskDialogResult { None, Ok, Yes, No, Cancel, Close, Retry }
    // No user sits at the stand-in host: a task dialog is logged and answered with its first button.
    public partial class TaskDialog
    {
        public static readonly List<string> shown = new List<string>();
        public TaskDialog(string title) { Title = title; }
        public string Title { get; set; }
        public string MainInstruction { get; set; }
        public string MainContent { get; set; }
        public TaskDialogResult Show() { lock (shown) shown.Add(Title + ": " + MainInstruction + " " + MainContent); return TaskDialogResult.Ok; }
        public static TaskDialogResult Show(string title, string mainInstruction)
        {
            lock (shown) shown.Add(title + ": " + mainInstruction);
            return TaskDialogResult.Ok;
        }
    }
}

namespace Autodesk.Revit.UI.Events
{
    public partial class IdlingEventArgs : EventArgs
    {
        /// <summary>
        /// Does nothing here; in Revit it asks for the next Idling event without the usual wait.
        /// </summary>
        public void SetRaiseWithoutDelay() { }
    }
    public partial class ViewActivatedEventArgs : EventArgs
    {
        public ViewActivatedEventArgs(View currentActiveView) { CurrentActiveView = currentActiveView; Document = currentActiveView.Document; }
        public View CurrentActiveView { get; }
        /// <summary>
        /// Activate never sets this, so it stays null; Revit gives the view that was active before.
        /// </summary>
        public View PreviousActiveView { get; set; }
        public Document Document { get; }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum ObjectType { Nothing, Element, PointOnElement, Edge, Face }
    public interface ISelectionFilter
    {
        bool AllowElement(Element elem);
        bool AllowReference(Reference reference, XYZ position);
    }
    public partial class Selection
    {
        readonly Document doc;
        List<ElementId> ids = new List<ElementId>();
        internal Selection(Document doc) { this.doc = doc; }
        public ICollection<ElementId> GetElementIds() { return ids.Where(i => doc.GetElement(i) != null).ToList(); }
        public void SetElementIds(ICollection<ElementId> elementIds) { ids = elementIds.ToList(); }
        public ElementSet Elements
        {
            get { ElementSet s = new ElementSet(); foreach (ElementId i in GetElementIds()) s.Insert(doc.GetElement(i)); return s; }
        }
        // No user picks at the stand-in host: a pick is cancelled as if Esc had been pressed.
        public Reference PickObject(ObjectType type) { throw new Exceptions.OperationCanceledException("Pick cancelled."); }
        public Reference PickObject(ObjectType type, string statusPrompt) { throw new Exceptions.OperationCanceledException("Pick cancelled."); }
        public Reference PickObject(ObjectType type, ISelectionFilter filter, string statusPrompt) { throw new Exceptions.OperationCanceledException("Pick cancelled."); }
        public IList<Reference> PickObjects(ObjectType type, ISelectionFilter filter, string statusPrompt) { throw new Exceptions.OperationCanceledException("Pick cancelled."); }
        // Host side: the points that the user clicks at the next point picks; without one the pick is cancelled.
        public static readonly Queue<XYZ> PointPicks = new Queue<XYZ>();
        public XYZ PickPoint(string statusPrompt)
        {
            lock (PointPicks)
            {
                if (PointPicks.Count == 0) throw new Exceptions.OperationCanceledException("Pick cancelled.");
                return PointPicks.Dequeue();
            }
        }
        // Host side: the rectangle (in model coordinates of the plan) that the user draws at the next
        // rectangle pick; without one the pick is cancelled.
        public static Outline RectanglePick { get; set; }
        public IList<Element> PickElementsByRectangle(string statusPrompt)
        {
            Outline o = RectanglePick;
            if (o == null) throw new Exceptions.OperationCanceledException("Pick cancelled.");
            View v = doc.ActiveView;
            return (v == null ? new FilteredElementCollector(doc) : new FilteredElementCollector(doc, v.Id)).Where(e =>
            {
                BoundingBoxXYZ b = e.get_BoundingBox(v);
                return b != null && b.Min.X >= o.MinimumPoint.X && b.Min.Y >= o.MinimumPoint.Y && b.Max.X <= o.MaximumPoint.X && b.Max.Y <= o.MaximumPoint.Y;
            }).ToList();
        }
        /// <summary>
        /// Always cancels, even when RectanglePick is set; Revit lets the user draw a rectangle and
        /// keeps the elements the filter allows.
        /// </summary>
        public IList<Element> PickElementsByRectangle(ISelectionFilter filter, string statusPrompt) { throw new Exceptions.OperationCanceledException("Pick cancelled."); }
    }
}
