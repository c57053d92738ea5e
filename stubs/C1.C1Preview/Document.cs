// Stand-in for the ComponentOne print document library (C1.C1Preview): the print document, its
// page layout, pages and outlines, with only the members the suite calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Imaging;
using System.Drawing.Printing;

namespace C1.C1Preview
{
    public enum MeasurementDeviceEnum
    {
        Screen = 0
    }

    public class LongOperationEventArgs : EventArgs
    {
        public LongOperationEventArgs(double complete) { Complete = complete; }

        /// <summary>How much is done, from 0 to 1.</summary>
        public double Complete { get; private set; }
    }

    public delegate void LongOperationEventHandler(object sender, LongOperationEventArgs e);

    public class PageEventArgs : EventArgs
    {
        internal PageEventArgs(C1Page page) { Page = page; }

        internal C1Page Page { get; private set; }
    }

    public delegate void PageEventHandler(object sender, PageEventArgs e);

    public class DocumentInfo
    {
        public string Creator { get; set; }
    }

    /// <summary>Paper size, orientation and margins of a page layout.</summary>
    public class C1PageSettings
    {
        // Stored in points, for the current orientation.
        private double _width = Unit.ToPoints(210, UnitTypeEnum.Mm);
        private double _height = Unit.ToPoints(297, UnitTypeEnum.Mm);
        private double _left = 72, _right = 72, _top = 72, _bottom = 72;
        private bool _landscape;
        private PaperKind _paperKind = PaperKind.A4;

        internal PageLayout Owner { get; set; }

        private UnitTypeEnum DocUnit
        {
            get { return Owner != null && Owner.Document != null ? Owner.Document.DefaultUnit : C1PrintDocument.FallbackUnit; }
        }

        private Unit Out(double points) { return new Unit(Unit.FromPoints(points, DocUnit), DocUnit); }
        private double In(Unit value) { return value.ToPoints(DocUnit); }

        /// <summary>Width of the page as it is oriented, in the document's unit.</summary>
        public Unit Width { get { return Out(_width); } set { _width = In(value); } }
        public Unit Height { get { return Out(_height); } set { _height = In(value); } }
        public Unit LeftMargin { get { return Out(_left); } set { _left = In(value); } }
        public Unit RightMargin { get { return Out(_right); } set { _right = In(value); } }
        public Unit TopMargin { get { return Out(_top); } set { _top = In(value); } }
        public Unit BottomMargin { get { return Out(_bottom); } set { _bottom = In(value); } }

        public bool Landscape
        {
            get { return _landscape; }
            set
            {
                if (value == _landscape) return;
                _landscape = value;
                double w = _width;
                _width = _height;
                _height = w;
            }
        }

        public PaperKind PaperKind
        {
            get { return _paperKind; }
            set
            {
                _paperKind = value;
                double w, h;
                switch (value)
                {
                    case PaperKind.A3: w = Unit.ToPoints(297, UnitTypeEnum.Mm); h = Unit.ToPoints(420, UnitTypeEnum.Mm); break;
                    case PaperKind.A5: w = Unit.ToPoints(148, UnitTypeEnum.Mm); h = Unit.ToPoints(210, UnitTypeEnum.Mm); break;
                    case PaperKind.Letter: w = 612; h = 792; break;
                    case PaperKind.Legal: w = 612; h = 1008; break;
                    default: w = Unit.ToPoints(210, UnitTypeEnum.Mm); h = Unit.ToPoints(297, UnitTypeEnum.Mm); break;
                }
                _width = _landscape ? h : w;
                _height = _landscape ? w : h;
            }
        }

        internal double WidthPt { get { return _width; } }
        internal double HeightPt { get { return _height; } }
        internal double LeftPt { get { return _left; } }
        internal double TopPt { get { return _top; } }
        internal double RightPt { get { return _right; } }
        internal double BottomPt { get { return _bottom; } }

        internal C1PageSettings Clone()
        {
            var copy = (C1PageSettings)MemberwiseClone();
            copy.Owner = null;
            return copy;
        }
    }

    /// <summary>Page settings, header, footer and watermark of pages.</summary>
    public class PageLayout
    {
        private C1PageSettings _pageSettings;

        public PageLayout()
        {
            PageSettings = new C1PageSettings();
        }

        internal C1PrintDocument Document { get; set; }

        public C1PageSettings PageSettings
        {
            get { return _pageSettings; }
            set { _pageSettings = value ?? new C1PageSettings(); _pageSettings.Owner = this; }
        }

        public RenderObject PageHeader { get; set; }
        public RenderObject PageFooter { get; set; }
        public RenderObject Watermark { get; set; }

        public PageLayout Clone()
        {
            var copy = new PageLayout();
            copy.PageSettings = _pageSettings.Clone();
            copy.PageHeader = PageHeader;
            copy.PageFooter = PageFooter;
            copy.Watermark = Watermark;
            return copy;
        }

        /// <summary>Drops header, footer and watermark.</summary>
        public void Clear()
        {
            PageHeader = null;
            PageFooter = null;
            Watermark = null;
        }
    }

    /// <summary>A change of the page layout that a render object carries.</summary>
    public abstract class LayoutChangeBase
    {
        public PageLayout PageLayout { get; set; }

        public LayoutChangeBase Clone()
        {
            var copy = (LayoutChangeBase)MemberwiseClone();
            copy.PageLayout = PageLayout == null ? null : PageLayout.Clone();
            return copy;
        }
    }

    /// <summary>A new page layout for the following pages, without a page break.</summary>
    public class LayoutChangeNoBreak : LayoutChangeBase
    {
        public LayoutChangeNoBreak() { }

        public LayoutChangeNoBreak(PageLayout pageLayout) { PageLayout = pageLayout; }
    }

    /// <summary>A generated page: the fragments placed on it.</summary>
    public class C1Page
    {
        internal C1Page(C1PrintDocument doc, int index, C1PageSettings settings)
        {
            Document = doc;
            Index = index;
            Settings = settings.Clone();
            Fragments = new RenderFragmentCollection();
        }

        internal C1PrintDocument Document { get; private set; }
        /// <summary>Zero-based index of the page in its document.</summary>
        internal int Index { get; private set; }
        public RenderFragmentCollection Fragments { get; private set; }
        internal C1PageSettings Settings { get; private set; }
        /// <summary>Top and bottom of the body flow on this page (points).</summary>
        internal double BodyTop { get; set; }
        internal double BodyBottom { get; set; }
        /// <summary>The number shown for the page (one-based, after numbering changes).</summary>
        internal int Number { get; set; }
        /// <summary>The number of pages of the document or multi-document that the page is shown in.</summary>
        internal int Count { get; set; }
    }

    public class C1PageCollection : IEnumerable<C1Page>
    {
        private readonly List<C1Page> _pages = new List<C1Page>();

        public int Count { get { return _pages.Count; } }
        public C1Page this[int index] { get { return _pages[index]; } }

        internal void Add(C1Page page) { _pages.Add(page); }
        internal void Clear() { _pages.Clear(); }

        public IEnumerator<C1Page> GetEnumerator() { return _pages.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>An entry of the document outline.</summary>
    public class OutlineNode
    {
        internal OutlineNode(string caption, RenderObject target)
        {
            Caption = caption;
            Target = target;
        }

        public string Caption { get; set; }
        internal RenderObject Target { get; private set; }
    }

    public class OutlineNodeCollection : IEnumerable<OutlineNode>
    {
        private readonly List<OutlineNode> _nodes = new List<OutlineNode>();

        public int Count { get { return _nodes.Count; } }
        public OutlineNode this[int index] { get { return _nodes[index]; } }

        /// <summary>Adds an entry that leads to the render object; returns its index.</summary>
        public int Add(string caption, RenderObject target)
        {
            _nodes.Add(new OutlineNode(caption, target));
            return _nodes.Count - 1;
        }

        internal void Clear() { _nodes.Clear(); }

        public IEnumerator<OutlineNode> GetEnumerator() { return _nodes.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A place in a document: a page and a point on it (points).</summary>
    public class DocumentLocation
    {
        internal DocumentLocation(int pageIndex, double x, double y)
        {
            PageIndex = pageIndex;
            X = x;
            Y = y;
        }

        internal int PageIndex { get; private set; }
        internal double X { get; private set; }
        internal double Y { get; private set; }
    }

    /// <summary>The body of a document: what is added in StartDoc mode is laid out at once.</summary>
    public class BodyObjectCollection : RenderObjectCollection
    {
        private readonly C1PrintDocument _doc;

        internal BodyObjectCollection(RenderArea body, C1PrintDocument doc) : base(body) { _doc = doc; }

        internal override void OnAdded(RenderObject item)
        {
            item.Document = _doc;
            if (_doc.IsBuilding) _doc.Layout.PlaceFlow(item);
            else if (!_doc.Layout.Live) _doc.Layout.Built = false; // laid out again by Generate
        }

        internal override void OnRemoved(RenderObject item)
        {
            _doc.Layout.Unplace(item);
        }
    }

    public class BodyArea : RenderArea
    {
        internal BodyArea(C1PrintDocument doc)
        {
            BodyChildren = new BodyObjectCollection(this, doc);
            Document = doc;
        }

        internal BodyObjectCollection BodyChildren { get; private set; }

        public new BodyObjectCollection Children { get { return BodyChildren; } }
    }

    /// <summary>A document built of render objects and laid out on pages.</summary>
    public class C1PrintDocument : Component, ISupportInitialize
    {
        internal const UnitTypeEnum FallbackUnit = UnitTypeEnum.Mm;

        private PageLayout _pageLayout;

        public C1PrintDocument()
        {
            DefaultUnit = FallbackUnit;
            DocumentInfo = new DocumentInfo();
            Outlines = new OutlineNodeCollection();
            Pages = new C1PageCollection();
            Layout = new Layout(this);
            Body = new BodyArea(this);
            PageLayout = new PageLayout();
            EmfType = EmfType.EmfPlusDual;
        }

        /// <summary>The device the text is measured for; this stand-in always measures for the screen.</summary>
        public static MeasurementDeviceEnum MeasurementDevice { get; set; }

        public event PageEventHandler PageAdded;

        public BodyArea Body { get; private set; }
        public DocumentInfo DocumentInfo { get; private set; }
        public OutlineNodeCollection Outlines { get; private set; }
        public C1PageCollection Pages { get; private set; }
        public UnitTypeEnum DefaultUnit { get; set; }
        public bool AllowNonReflowableDocs { get; set; }
        public bool DisableUserReflow { get; set; }
        public EmfType EmfType { get; set; }

        public PageLayout PageLayout
        {
            get { return _pageLayout; }
            set
            {
                _pageLayout = value ?? new PageLayout();
                _pageLayout.Document = this;
            }
        }

        /// <summary>True between StartDoc and EndDoc: objects are laid out as they are added.</summary>
        internal bool IsBuilding { get; private set; }

        internal Layout Layout { get; private set; }

        /// <summary>Starts building: what is in the body is laid out, and what follows is placed at once.</summary>
        public void StartDoc()
        {
            Layout.Reset();
            Layout.Live = true;
            IsBuilding = true;
            foreach (RenderObject item in Body.Children) Layout.PlaceFlow(item);
        }

        public void EndDoc()
        {
            IsBuilding = false;
            Layout.Built = true;
        }

        /// <summary>Lays the body out on pages, unless the document was built with StartDoc.</summary>
        public void Generate()
        {
            if (!Layout.Built && !IsBuilding)
            {
                Layout.Reset();
                foreach (RenderObject item in Body.Children) Layout.PlaceFlow(item);
                Layout.Built = true;
            }
        }

        /// <summary>Places the object at x, y of the current page, outside the body flow.</summary>
        public void RenderDirect(Unit x, Unit y, RenderObject ro)
        {
            ro.Document = this;
            Layout.PlaceDirect(ro, x, y);
        }

        public double FromRU(double value, UnitTypeEnum units)
        {
            return Unit.FromPoints(value, units == UnitTypeEnum.Document ? DefaultUnit : units);
        }

        public RectangleD FromRU(RectangleD rect, UnitTypeEnum units, float dpiX, float dpiY)
        {
            UnitTypeEnum u = units == UnitTypeEnum.Document ? DefaultUnit : units;
            return new RectangleD(Unit.FromPoints(rect.X, u, dpiX), Unit.FromPoints(rect.Y, u, dpiY),
                                  Unit.FromPoints(rect.Width, u, dpiX), Unit.FromPoints(rect.Height, u, dpiY));
        }

        internal void OnPageAdded(C1Page page)
        {
            PageEventHandler handler = PageAdded;
            if (handler != null) handler(this, new PageEventArgs(page));
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
