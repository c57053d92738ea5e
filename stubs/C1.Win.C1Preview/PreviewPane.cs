// Stand-in for the ComponentOne print preview control (C1.Win.C1Preview): the pane that shows the
// pages of a document, with only the members the suite calls. Pages are drawn by the
// C1.C1Preview stand-in; zoom, page layout and scrolling are plain.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using C1.C1Preview;

namespace C1.Win.C1Preview
{
    public enum ZoomModeEnum
    {
        Custom = 0,
        WholePage = 1
    }

    public enum MouseModeEnum
    {
        Select = 0,
        TextSelect = 1,
        Pan = 2,
        ZoomIn = 3
    }

    public enum PageLayoutEnum
    {
        Single = 0,
        Facing = 1,
        PagesFacing = 1,
        Custom = 2
    }

    [Flags]
    public enum HideMarginsFlags
    {
        None = 0
    }

    public enum HistorySavedActionsEnum
    {
        All = -1
    }

    public class HistoryOptions
    {
        public HistorySavedActionsEnum SavedActions { get; set; }
    }

    /// <summary>Shows the pages of a C1PrintDocument or C1MultiDocument.</summary>
    public class C1PreviewPane : ScrollableControl, ISupportInitialize
    {
        private const int Gap = 10;

        private object _document;
        private PagedView _view;
        private ReadOnlyCollection<C1Page> _pages = new ReadOnlyCollection<C1Page>(new List<C1Page>());
        private double _zoomFactor = 1.0;
        private ZoomModeEnum _zoomMode = ZoomModeEnum.Custom;
        private int _cols = 1, _rows = 1, _startPageIdx;
        private bool _continuous;
        private PageLayoutEnum _pageLayout = PageLayoutEnum.Single;
        private MouseModeEnum _mouseMode = MouseModeEnum.Select;
        private int _layoutSections;
        private Point _panStart;
        private bool _panning;

        public C1PreviewPane()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            AutoScroll = true;
            BackColor = SystemColors.AppWorkspace;
            MinZoomFactor = 0.05;
            MaxZoomFactor = 10;
            HistoryOptions = new HistoryOptions();
            PrintOptions = new PrintOptions();
            ToolTip = new ToolTip();
        }

        internal event PropertyChangedEventHandler PropertyChanged;
        internal event EventHandler DocumentChanged;

        /// <summary>A C1PrintDocument or C1MultiDocument; setting it lays its pages out.</summary>
        public object Document
        {
            get { return _document; }
            set
            {
                _document = value;
                _view = PagedView.Of(value);
                _pages = new ReadOnlyCollection<C1Page>(_view != null ? _view.Pages : new List<C1Page>());
                _startPageIdx = Math.Max(0, Math.Min(_startPageIdx, _pages.Count - 1));
                UpdateScroll();
                if (DocumentChanged != null) DocumentChanged(this, EventArgs.Empty);
                Changed("Document");
            }
        }

        internal PagedView View { get { return _view; } }

        public ReadOnlyCollection<C1Page> Pages { get { return _pages; } }
        /// <summary>
        /// Always false in this stub, unlike the ComponentOne pane, where it is true while the pane
        /// is still busy with its document.
        /// </summary>
        public bool Busy { get { return false; } }
        public double MinZoomFactor { get; set; }
        public double MaxZoomFactor { get; set; }
        public HideMarginsFlags HideMargins { get; set; }
        public HistoryOptions HistoryOptions { get; private set; }
        public bool IntegrateExternalTools { get; set; }
        public PrintOptions PrintOptions { get; private set; }
        public ToolTip ToolTip { get; private set; }

        private PageSettings _pageSettings;
        private PrinterSettings _printerSettings;

        /// <summary>The printer the pages go to.</summary>
        public PrinterSettings PrinterSettings
        {
            get { return _printerSettings ?? (_printerSettings = new PrinterSettings()); }
            set { _printerSettings = value; }
        }

        /// <summary>The settings the pages are printed with.</summary>
        public PageSettings PageSettings
        {
            get { return _pageSettings ?? (_pageSettings = new PageSettings()); }
            set { _pageSettings = value; }
        }

        private SizeF _dpi;

        public float DpiX { get { return Dpi.Width; } }
        public float DpiY { get { return Dpi.Height; } }

        private SizeF Dpi
        {
            get
            {
                if (_dpi.IsEmpty)
                    using (Graphics g = CreateGraphics()) _dpi = new SizeF(g.DpiX, g.DpiY);
                return _dpi;
            }
        }

        public double ZoomFactor
        {
            get { return _zoomFactor; }
            set
            {
                _zoomFactor = Math.Max(MinZoomFactor, Math.Min(MaxZoomFactor, value));
                _zoomMode = ZoomModeEnum.Custom;
                UpdateScroll();
                Changed("ZoomFactor");
            }
        }

        public ZoomModeEnum ZoomMode
        {
            get { return _zoomMode; }
            set { _zoomMode = value; UpdateScroll(); Changed("ZoomMode"); }
        }

        public int Cols
        {
            get { return _cols; }
            set { _cols = Math.Max(1, value); UpdateScroll(); Changed("Cols"); }
        }

        public int Rows
        {
            get { return _rows; }
            set { _rows = Math.Max(1, value); UpdateScroll(); Changed("Rows"); }
        }

        public bool Continuous
        {
            get { return _continuous; }
            set { _continuous = value; UpdateScroll(); Changed("Continuous"); }
        }

        public PageLayoutEnum PageLayout
        {
            get { return _pageLayout; }
            set { _pageLayout = value; UpdateScroll(); Changed("PageLayout"); }
        }

        public MouseModeEnum MouseMode
        {
            get { return _mouseMode; }
            set { _mouseMode = value; Changed("MouseMode"); }
        }

        /// <summary>Index of the first page shown.</summary>
        public int StartPageIdx
        {
            get { return _startPageIdx; }
            set
            {
                _startPageIdx = Math.Max(0, Math.Min(value, _pages.Count - 1));
                if (_continuous)
                {
                    List<KeyValuePair<int, Rectangle>> rects = PageRects(false);
                    foreach (var r in rects)
                        if (r.Key == _startPageIdx) AutoScrollPosition = new Point(r.Value.X - Gap, r.Value.Y - Gap);
                }
                Invalidate();
                Changed("StartPageIdx");
            }
        }

        public PointF PreviewScrollPosition
        {
            get { return new PointF(-AutoScrollPosition.X, -AutoScrollPosition.Y); }
            set { AutoScrollPosition = new Point((int)value.X, (int)value.Y); Changed("PreviewScrollPosition"); }
        }

        public void GotoAnchor(string name)
        {
            if (_view == null) return;
            int index = _view.FindAnchor(name);
            if (index >= 0) StartPageIdx = index;
        }

        public void GotoDocumentLocation(DocumentLocation location)
        {
            if (location != null) StartPageIdx = location.PageIndex;
        }

        /// <summary>The page under a client point and the point on it in pixels at DpiX, DpiY
        /// (unzoomed); pageIndex is -1 when no page is there.</summary>
        public void ClientToDocument(Point pt, out int pageIndex, out PointF ptOnPage)
        {
            foreach (var r in PageRects(true))
            {
                if (!r.Value.Contains(pt)) continue;
                pageIndex = r.Key;
                ptOnPage = new PointF((float)((pt.X - r.Value.X) / _zoomFactor), (float)((pt.Y - r.Value.Y) / _zoomFactor));
                return;
            }
            pageIndex = -1;
            ptOnPage = PointF.Empty;
        }

        /// <summary>Asks for a printer and page range and prints the pages.</summary>
        public void Print()
        {
            if (_view == null || _pages.Count == 0) return;
            var settings = (PrinterSettings)PrinterSettings.Clone();
            settings.MinimumPage = 1;
            settings.MaximumPage = _pages.Count;
            settings.FromPage = 1;
            settings.ToPage = _pages.Count;
            using (var dialog = new PrintDialog { PrinterSettings = settings, AllowSomePages = true, UseEXDialog = true })
            {
                if (dialog.ShowDialog(FindForm()) != DialogResult.OK) return;
                C1PrintManager.PrintPages(_view, dialog.PrinterSettings, PageSettings, PrintOptions);
            }
        }

        /// <summary>Holds back repainting while several view settings change.</summary>
        public sealed class LayoutSection : IDisposable
        {
            private readonly C1PreviewPane _pane;

            /// <summary>
            /// The stub ignores savedActions and keeps no history; the ComponentOne pane uses it to
            /// choose which view changes go into its navigation history.
            /// </summary>
            public LayoutSection(C1PreviewPane pane, HistorySavedActionsEnum savedActions)
            {
                _pane = pane;
                _pane._layoutSections++;
            }

            public void Dispose()
            {
                _pane._layoutSections--;
                _pane.UpdateScroll();
            }
        }

        public void BeginInit() { }
        public void EndInit() { }

        private void Changed(string property)
        {
            if (_layoutSections == 0) Invalidate();
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null) handler(this, new PropertyChangedEventArgs(property));
        }

        private int ColumnsShown
        {
            get { return _pageLayout == PageLayoutEnum.Custom ? _cols : _pageLayout == PageLayoutEnum.Facing ? 2 : 1; }
        }

        private int RowsShown
        {
            get { return _pageLayout == PageLayoutEnum.Custom ? _rows : 1; }
        }

        private double PixelsPerPoint(double zoom)
        {
            return zoom * DpiX / 72.0;
        }

        /// <summary>Zoom that fits the shown block of pages into the client area (WholePage).</summary>
        private void FitZoom()
        {
            if (_pages.Count == 0 || ClientSize.Width <= 0 || ClientSize.Height <= 0) return;
            SizeF page = PagedView.PageSize(_pages[Math.Min(_startPageIdx, _pages.Count - 1)]);
            double perPoint = DpiX / 72.0;
            double w = ColumnsShown * page.Width * perPoint + (ColumnsShown + 1) * Gap;
            double h = RowsShown * page.Height * perPoint + (RowsShown + 1) * Gap;
            double zx = (ClientSize.Width - (ColumnsShown + 1) * Gap) / (w - (ColumnsShown + 1) * Gap);
            double zy = (ClientSize.Height - (RowsShown + 1) * Gap) / (h - (RowsShown + 1) * Gap);
            _zoomFactor = Math.Max(MinZoomFactor, Math.Min(zx, zy));
        }

        private void UpdateScroll()
        {
            if (_layoutSections > 0) return;
            if (_zoomMode != ZoomModeEnum.Custom) FitZoom();
            Size total = Size.Empty;
            foreach (var r in PageRects(false))
                total = new Size(Math.Max(total.Width, r.Value.Right + Gap), Math.Max(total.Height, r.Value.Bottom + Gap));
            AutoScrollMinSize = total;
            Invalidate();
        }

        /// <summary>The shown pages and their rectangles, in client (scrolled) or content coordinates.</summary>
        private List<KeyValuePair<int, Rectangle>> PageRects(bool scrolled)
        {
            var rects = new List<KeyValuePair<int, Rectangle>>();
            if (_pages.Count == 0) return rects;
            int first = _continuous ? 0 : _startPageIdx;
            int last = _continuous ? _pages.Count - 1 : Math.Min(_pages.Count - 1, _startPageIdx + ColumnsShown * RowsShown - 1);
            double ppp = PixelsPerPoint(_zoomFactor);
            int x = Gap, y = Gap, rowHeight = 0, col = 0;
            for (int i = first; i <= last; i++)
            {
                SizeF size = PagedView.PageSize(_pages[i]);
                var rect = new Rectangle(x, y, (int)(size.Width * ppp), (int)(size.Height * ppp));
                if (scrolled) rect.Offset(AutoScrollPosition);
                rects.Add(new KeyValuePair<int, Rectangle>(i, rect));
                rowHeight = Math.Max(rowHeight, rect.Height);
                x += rect.Width + Gap;
                if (++col == ColumnsShown)
                {
                    col = 0;
                    x = Gap;
                    y += rowHeight + Gap;
                    rowHeight = 0;
                }
            }
            return rects;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            double ppp = PixelsPerPoint(_zoomFactor);
            foreach (var r in PageRects(true))
            {
                if (!r.Value.IntersectsWith(e.ClipRectangle)) continue;
                g.FillRectangle(Brushes.Gray, new Rectangle(r.Value.X + 3, r.Value.Y + 3, r.Value.Width, r.Value.Height));
                g.FillRectangle(Brushes.White, r.Value);
                System.Drawing.Drawing2D.GraphicsState state = g.Save();
                g.SetClip(r.Value);
                g.TranslateTransform(r.Value.X, r.Value.Y);
                g.ScaleTransform((float)ppp, (float)ppp);
                PagedView.Draw(_pages[r.Key], g);
                g.Restore(state);
                g.DrawRectangle(Pens.Black, r.Value);
            }
        }

        protected override void OnScroll(ScrollEventArgs se)
        {
            base.OnScroll(se);
            if (_continuous)
            {
                foreach (var r in PageRects(true))
                    if (r.Value.Bottom > 0) { _startPageIdx = r.Key; break; }
                Changed("StartPageIdx");
            }
            Invalidate();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (_zoomMode != ZoomModeEnum.Custom) UpdateScroll();
        }

        /// <summary>
        /// Only Pan mode acts on the mouse in this stub; in the ComponentOne pane, TextSelect
        /// selects text and ZoomIn zooms in on a click.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (_mouseMode == MouseModeEnum.Pan && e.Button == MouseButtons.Left)
            {
                _panning = true;
                _panStart = e.Location;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (!_panning) return;
            Point pos = PreviewScrollPosition.ToPoint();
            AutoScrollPosition = new Point(pos.X - (e.X - _panStart.X), pos.Y - (e.Y - _panStart.Y));
            _panStart = e.Location;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            _panning = false;
        }
    }

    internal static class PointFExtensions
    {
        public static Point ToPoint(this PointF p) { return new Point((int)p.X, (int)p.Y); }
    }
}
