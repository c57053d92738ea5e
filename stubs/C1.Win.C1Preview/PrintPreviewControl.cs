// Stand-in for the ComponentOne print preview control (C1.Win.C1Preview): the control with its
// tool bars, page thumbnails, outline, text search and preview pane, with only the members the
// suite calls. The tool bars hold plain tool strip items.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using C1.C1Preview;
using C1.C1Preview.Export;

namespace C1.Win.C1Preview
{
    [Flags]
    public enum C1PreviewActionFlags : long
    {
        /// <summary>
        /// Only None is defined in this stub, while the library's enum has a flag for each preview
        /// action the control can offer.
        /// </summary>
        None = 0
    }

    public enum ImageSetEnum
    {
        Professional = 0
    }

    public class FileToolBar
    {
        internal FileToolBar()
        {
            ToolStrip = new ToolStrip();
            Open = new ToolStripButton();
            PageSetup = new ToolStripButton();
            Parameters = new ToolStripButton();
            Print = new ToolStripButton();
            PrintLayout = new ToolStripButton();
            Reflow = new ToolStripButton();
            Save = new ToolStripButton();
            Stop = new ToolStripButton();
            ToolStrip.Items.AddRange(new ToolStripItem[] { Open, Save, Print, PageSetup, PrintLayout, Reflow, Parameters, Stop });
        }

        public ToolStrip ToolStrip { get; private set; }
        public ToolStripButton Open { get; private set; }
        public ToolStripButton PageSetup { get; private set; }
        public ToolStripButton Parameters { get; private set; }
        public ToolStripButton Print { get; private set; }
        public ToolStripButton PrintLayout { get; private set; }
        public ToolStripButton Reflow { get; private set; }
        public ToolStripButton Save { get; private set; }
        public ToolStripButton Stop { get; private set; }
    }

    public class NavigationToolBar
    {
        internal NavigationToolBar()
        {
            ToolStrip = new ToolStrip();
            NavigationPane = new ToolStripButton();
            GoFirst = new ToolStripButton();
            GoPrev = new ToolStripButton();
            GoNext = new ToolStripButton();
            GoLast = new ToolStripButton();
            LblPage = new ToolStripLabel();
            PageNo = new ToolStripTextBox();
            LblOfPages = new ToolStripLabel();
            HistoryPrev = new ToolStripButton();
            HistoryNext = new ToolStripButton();
            ToolStrip.Items.AddRange(new ToolStripItem[] { NavigationPane, GoFirst, GoPrev, LblPage, PageNo, LblOfPages, GoNext, GoLast, HistoryPrev, HistoryNext });
        }

        public ToolStrip ToolStrip { get; private set; }
        public ToolStripButton NavigationPane { get; private set; }
        public ToolStripButton GoFirst { get; private set; }
        public ToolStripButton GoPrev { get; private set; }
        public ToolStripButton GoNext { get; private set; }
        public ToolStripButton GoLast { get; private set; }
        public ToolStripLabel LblPage { get; private set; }
        public ToolStripTextBox PageNo { get; private set; }
        public ToolStripLabel LblOfPages { get; private set; }
        public ToolStripButton HistoryPrev { get; private set; }
        public ToolStripButton HistoryNext { get; private set; }
        public string ToolTipPageNo { get; set; }
    }

    public class PageToolBar
    {
        internal PageToolBar()
        {
            ToolStrip = new ToolStrip();
            Single = new ToolStripButton();
            Continuous = new ToolStripButton();
            Facing = new ToolStripButton();
            FacingContinuous = new ToolStripButton();
            ToolStrip.Items.AddRange(new ToolStripItem[] { Single, Continuous, Facing, FacingContinuous });
        }

        internal ToolStrip ToolStrip { get; private set; }
        public ToolStripButton Single { get; private set; }
        public ToolStripButton Continuous { get; private set; }
        public ToolStripButton Facing { get; private set; }
        public ToolStripButton FacingContinuous { get; private set; }
    }

    public class SearchToolBar
    {
        internal SearchToolBar()
        {
            ToolStrip = new ToolStrip();
            SearchLabel = new ToolStripLabel();
            SearchText = new ToolStripTextBox();
            SearchNext = new ToolStripButton();
            SearchPrevious = new ToolStripButton();
            MatchCase = new ToolStripButton { CheckOnClick = true };
            MatchWholeWord = new ToolStripButton { CheckOnClick = true };
            CloseSearch = new ToolStripButton();
            ToolStrip.Items.AddRange(new ToolStripItem[] { SearchLabel, SearchText, SearchNext, SearchPrevious, MatchCase, MatchWholeWord, CloseSearch });
        }

        public ToolStrip ToolStrip { get; private set; }
        public ToolStripLabel SearchLabel { get; private set; }
        public ToolStripTextBox SearchText { get; private set; }
        public ToolStripButton SearchNext { get; private set; }
        public ToolStripButton SearchPrevious { get; private set; }
        public ToolStripButton MatchCase { get; private set; }
        public ToolStripButton MatchWholeWord { get; private set; }
        public ToolStripButton CloseSearch { get; private set; }
    }

    public class TextToolBar
    {
        internal TextToolBar()
        {
            ToolStrip = new ToolStrip();
            Hand = new ToolStripButton();
            SelectText = new ToolStripButton();
            Find = new ToolStripButton();
            ToolStrip.Items.AddRange(new ToolStripItem[] { Hand, SelectText, Find });
        }

        internal ToolStrip ToolStrip { get; private set; }
        public ToolStripButton Hand { get; private set; }
        public ToolStripButton SelectText { get; private set; }
        public ToolStripButton Find { get; private set; }
    }

    public class ZoomToolBar
    {
        internal ZoomToolBar()
        {
            ToolStrip = new ToolStrip();
            ZoomOut = new ToolStripButton();
            ZoomIn = new ToolStripButton();
            ZoomFactor = new ToolStripTextBox();
            DropZoomFactor = new ToolStripDropDownButton();
            ZoomTool = new ToolStripSplitButton();
            ZoomInTool = new ToolStripMenuItem();
            ZoomOutTool = new ToolStripMenuItem();
            ToolStrip.Items.AddRange(new ToolStripItem[] { ZoomTool, ZoomOut, ZoomFactor, DropZoomFactor, ZoomIn });
        }

        internal ToolStrip ToolStrip { get; private set; }
        public ToolStripButton ZoomOut { get; private set; }
        public ToolStripButton ZoomIn { get; private set; }
        public ToolStripTextBox ZoomFactor { get; private set; }
        public ToolStripDropDownButton DropZoomFactor { get; private set; }
        public ToolStripSplitButton ZoomTool { get; private set; }
        public ToolStripMenuItem ZoomInTool { get; private set; }
        public ToolStripMenuItem ZoomOutTool { get; private set; }
        public string ToolTipToolZoomIn { get; set; }
        public string ToolTipToolZoomOut { get; set; }
        public string ToolTipZoomFactor { get; set; }
    }

    public class PreviewToolBars
    {
        internal PreviewToolBars()
        {
            File = new FileToolBar();
            Navigation = new NavigationToolBar();
            Page = new PageToolBar();
            Search = new SearchToolBar();
            Text = new TextToolBar();
            Zoom = new ZoomToolBar();
        }

        public FileToolBar File { get; private set; }
        public NavigationToolBar Navigation { get; private set; }
        public PageToolBar Page { get; private set; }
        public SearchToolBar Search { get; private set; }
        public TextToolBar Text { get; private set; }
        public ZoomToolBar Zoom { get; private set; }
    }

    /// <summary>Finds text on the pages and lists the pages it is on.</summary>
    public class C1PreviewTextSearchPanel : UserControl
    {
        private readonly TextBox _searchText = new TextBox { Width = 150 };
        private readonly ListBox _results = new ListBox { IntegralHeight = false };
        private C1PreviewPane _pane;

        public C1PreviewTextSearchPanel()
        {
            FindWhatLabel = new Label { Text = "Find what:", AutoSize = true };
            HideButton = new Button { Text = "Close", AutoSize = true };
            SearchButton = new Button { Text = "Search", AutoSize = true };
            MatchCaseCheckBox = new CheckBox { Text = "Match case", AutoSize = true };
            MatchWordCheckBox = new CheckBox { Text = "Match whole word", AutoSize = true };
            SearchUpCheckBox = new CheckBox { Text = "Search up", AutoSize = true };
            FindWhatText = "Find what:";
            PageCaptionText = "Page";
            _results.Size = new Size(170, 300);
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
            // the search text is the third control of the first child, where focus goes
            panel.Controls.AddRange(new Control[] { FindWhatLabel, HideButton, _searchText, SearchButton, MatchCaseCheckBox, MatchWordCheckBox, SearchUpCheckBox, _results });
            Controls.Add(panel);
            Width = 180;
            SearchButton.Click += (s, e) => Search();
            HideButton.Click += (s, e) => Hide();
            _results.SelectedIndexChanged += (s, e) =>
            {
                var hit = _results.SelectedItem as Hit;
                if (hit != null && _pane != null) _pane.StartPageIdx = hit.Page;
            };
        }

        public Button SearchButton { get; private set; }
        public Button HideButton { get; private set; }
        public CheckBox MatchCaseCheckBox { get; private set; }
        public CheckBox MatchWordCheckBox { get; private set; }
        public CheckBox SearchUpCheckBox { get; private set; }
        public Label FindWhatLabel { get; private set; }
        public string FindWhatText { get { return FindWhatLabel.Text; } set { FindWhatLabel.Text = value; } }
        /// <summary>The word put before the page number of each page found.</summary>
        public string PageCaptionText { get; set; }

        internal void Attach(C1PreviewPane pane) { _pane = pane; }

        private sealed class Hit
        {
            public int Page;
            public string Caption;
            public override string ToString() { return Caption; }
        }

        /// <summary>
        /// This stub tests each page's whole text against one regular expression and lists a
        /// matching page at most once. It marks nothing in the pane. The real panel lists each
        /// occurrence it finds and highlights it in the preview.
        /// </summary>
        private void Search()
        {
            _results.Items.Clear();
            if (_pane == null || _pane.View == null || _searchText.Text.Length == 0) return;
            string pattern = Regex.Escape(_searchText.Text);
            if (MatchWordCheckBox.Checked) pattern = @"\b" + pattern + @"\b";
            var regex = new Regex(pattern, MatchCaseCheckBox.Checked ? RegexOptions.None : RegexOptions.IgnoreCase);
            int count = _pane.View.Pages.Count;
            for (int k = 0; k < count; k++)
            {
                int i = SearchUpCheckBox.Checked ? count - 1 - k : k;
                if (regex.IsMatch(PagedView.PageText(_pane.View.Pages[i])))
                    _results.Items.Add(new Hit { Page = i, Caption = PageCaptionText + " " + _pane.View.Pages[i].Number });
            }
            if (_results.Items.Count > 0) _results.SelectedIndex = 0;
        }
    }

    /// <summary>The preview: tool bars on top, thumbnails and outline on the left, pages on the right.</summary>
    public class C1PrintPreviewControl : UserControl, ISupportInitialize
    {
        private readonly TabControl _tabs = new TabControl { Dock = DockStyle.Fill };
        private readonly TabPage _thumbnailPage = new TabPage("Pages");
        private readonly TabPage _outlinePage = new TabPage("Outline");
        private readonly ImageList _thumbnails = new ImageList { ImageSize = new Size(64, 90), ColorDepth = ColorDepth.Depth24Bit };

        public C1PrintPreviewControl()
        {
            ToolBars = new PreviewToolBars();
            PreviewPane = new C1PreviewPane { Dock = DockStyle.Fill };
            PreviewThumbnailView = new ListView { Dock = DockStyle.Fill, LargeImageList = _thumbnails, MultiSelect = false, HideSelection = false };
            PreviewOutlineView = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
            PreviewNavigationPanel = new Panel { Dock = DockStyle.Left, Width = 170 };
            PreviewTextSearchPanel = new C1PreviewTextSearchPanel { Dock = DockStyle.Right, Visible = false };
            PreviewTextSearchPanel.Attach(PreviewPane);

            _thumbnailPage.Controls.Add(PreviewThumbnailView);
            _outlinePage.Controls.Add(PreviewOutlineView);
            _tabs.TabPages.Add(_thumbnailPage);
            _tabs.TabPages.Add(_outlinePage);
            PreviewNavigationPanel.Controls.Add(_tabs);

            var bars = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true, WrapContents = true };
            bars.Controls.AddRange(new Control[] { ToolBars.File.ToolStrip, ToolBars.Navigation.ToolStrip, ToolBars.Page.ToolStrip,
                                                   ToolBars.Zoom.ToolStrip, ToolBars.Text.ToolStrip, ToolBars.Search.ToolStrip });
            Controls.Add(PreviewPane);
            Controls.Add(PreviewTextSearchPanel);
            Controls.Add(PreviewNavigationPanel);
            Controls.Add(bars);

            PreviewPane.DocumentChanged += (s, e) => FillNavigation();
            PreviewPane.PropertyChanged += (s, e) => { if (PropertyChanged != null) PropertyChanged(s, e); };
            PreviewPane.MouseMove += (s, e) => { if (MouseMove != null) MouseMove(s, e); };
            PreviewPane.MouseClick += (s, e) => { if (Click != null) Click(s, e); };
            PreviewThumbnailView.SelectedIndexChanged += (s, e) =>
            {
                if (PreviewThumbnailView.SelectedIndices.Count > 0) PreviewPane.StartPageIdx = PreviewThumbnailView.SelectedIndices[0];
            };
            PreviewOutlineView.AfterSelect += (s, e) => PreviewPane.GotoDocumentLocation(e.Node.Tag as DocumentLocation);

            // Only Print, Save and the four page buttons get click handlers in this stub; the
            // other tool bar buttons, the page number box and the zoom items do nothing when used.
            // The real control carries out each of its tool bar actions itself.
            ToolBars.File.Print.Click += (s, e) => PreviewPane.Print();
            ToolBars.File.Save.Click += (s, e) => SavePdf();
            ToolBars.Navigation.GoFirst.Click += (s, e) => PreviewPane.StartPageIdx = 0;
            ToolBars.Navigation.GoPrev.Click += (s, e) => PreviewPane.StartPageIdx -= 1;
            ToolBars.Navigation.GoNext.Click += (s, e) => PreviewPane.StartPageIdx += 1;
            ToolBars.Navigation.GoLast.Click += (s, e) => PreviewPane.StartPageIdx = PreviewPane.Pages.Count - 1;
        }

        /// <summary>The pane's mouse moves; the sender is the C1PreviewPane.</summary>
        public new event MouseEventHandler MouseMove;
        /// <summary>The pane's mouse clicks; the sender is the C1PreviewPane.</summary>
        public new event MouseEventHandler Click;
        /// <summary>A property of the pane changed; the sender is the C1PreviewPane.</summary>
        public event PropertyChangedEventHandler PropertyChanged;

        public PreviewToolBars ToolBars { get; private set; }
        public C1PreviewPane PreviewPane { get; private set; }
        public ListView PreviewThumbnailView { get; private set; }
        public TreeView PreviewOutlineView { get; private set; }
        public Panel PreviewNavigationPanel { get; private set; }
        public C1PreviewTextSearchPanel PreviewTextSearchPanel { get; private set; }
        /// <summary>
        /// In this stub, AvailablePreviewActions and ImageSet only store their values: no tool bar
        /// item is hidden, shown or given new images when they change. In the real control, the
        /// flags decide which preview actions are offered, and the image set picks the tool bar
        /// icons.
        /// </summary>
        public C1PreviewActionFlags AvailablePreviewActions { get; set; }
        public ImageSetEnum ImageSet { get; set; }

        public string ThumbnailViewCaption { get { return _thumbnailPage.Text; } set { _thumbnailPage.Text = value; } }
        public string OutlineViewCaption { get { return _outlinePage.Text; } set { _outlinePage.Text = value; } }

        /// <summary>A C1PrintDocument or C1MultiDocument, shown in the pane.</summary>
        public object Document
        {
            get { return PreviewPane.Document; }
            set { PreviewPane.Document = value; }
        }

        public void BeginInit() { }
        public void EndInit() { }

        private void FillNavigation()
        {
            PreviewThumbnailView.BeginUpdate();
            PreviewThumbnailView.Items.Clear();
            _thumbnails.Images.Clear();
            PreviewOutlineView.Nodes.Clear();
            PagedView view = PreviewPane.View;
            if (view != null)
            {
                for (int i = 0; i < view.Pages.Count; i++)
                {
                    _thumbnails.Images.Add(Thumbnail(view.Pages[i]));
                    PreviewThumbnailView.Items.Add(new ListViewItem(view.Pages[i].Number.ToString(), i));
                }
                foreach (var entry in view.Outlines)
                    PreviewOutlineView.Nodes.Add(new TreeNode(entry.Key) { Tag = entry.Value });
            }
            PreviewThumbnailView.EndUpdate();
        }

        private Image Thumbnail(C1Page page)
        {
            Size size = _thumbnails.ImageSize;
            var bitmap = new Bitmap(size.Width, size.Height);
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                g.Clear(Color.White);
                SizeF pageSize = PagedView.PageSize(page);
                float scale = Math.Min(size.Width / pageSize.Width, size.Height / pageSize.Height);
                g.PageUnit = GraphicsUnit.Pixel;
                g.ScaleTransform(scale, scale);
                PagedView.Draw(page, g);
            }
            return bitmap;
        }

        private void SavePdf()
        {
            if (Document == null) return;
            using (var dialog = new SaveFileDialog { Filter = "PDF (*.pdf)|*.pdf" })
            {
                if (dialog.ShowDialog(FindForm()) != DialogResult.OK) return;
                var exporter = new PdfExporter { Document = Document };
                exporter.Export(dialog.FileName);
            }
        }
    }
}
