// Stand-in for the ComponentOne print document library (C1.C1Preview): a document made of
// several print documents, page numbering and printing, with only the members the suite calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;

namespace C1.C1Preview
{
    public enum StorageType
    {
        Memory = 0,
        Disk = 1
    }

    public enum PageNumberingChangeModeEnum
    {
        Set = 0,
        ResetTo = 1
    }

    /// <summary>Sets the number of the first page of a multi-document item.</summary>
    public class PageNumberingChange
    {
        public PageNumberingChange(PageNumberingChangeModeEnum mode, int value)
        {
            Mode = mode;
            Value = value;
        }

        internal PageNumberingChangeModeEnum Mode { get; private set; }
        internal int Value { get; private set; }
    }

    public class C1MultiDocumentItem
    {
        internal C1MultiDocumentItem(C1PrintDocument document) { Document = document; }

        internal C1PrintDocument Document { get; private set; }
        public PageNumberingChange PageNumberingChange { get; set; }

        /// <summary>The pages of the item's document, or -1 when it is not laid out yet.</summary>
        public int PageCount
        {
            get { return Document.Layout.Built || Document.IsBuilding ? Document.Pages.Count : -1; }
        }
    }

    public class C1MultiDocumentItemCollection : IEnumerable<C1MultiDocumentItem>
    {
        private readonly List<C1MultiDocumentItem> _items = new List<C1MultiDocumentItem>();

        public int Count { get { return _items.Count; } }
        public C1MultiDocumentItem this[int index] { get { return _items[index]; } }

        public C1MultiDocumentItem Add(C1PrintDocument document)
        {
            var item = new C1MultiDocumentItem(document);
            _items.Add(item);
            return item;
        }

        public C1MultiDocumentItem Insert(int index, C1PrintDocument document)
        {
            var item = new C1MultiDocumentItem(document);
            _items.Insert(index, item);
            return item;
        }

        public void RemoveAt(int index) { _items.RemoveAt(index); }

        public IEnumerator<C1MultiDocumentItem> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>One document that shows the pages of its items one after the other.</summary>
    public class C1MultiDocument
    {
        public C1MultiDocument()
        {
            Items = new C1MultiDocumentItemCollection();
            Outlines = new OutlineNodeCollection();
        }

        public event LongOperationEventHandler LongOperation;

        public C1MultiDocumentItemCollection Items { get; private set; }
        internal OutlineNodeCollection Outlines { get; private set; }

        /// <summary>Where generated pages are kept; this stand-in always keeps them in memory.</summary>
        public void SetStorage(StorageType storage) { }

        /// <summary>Lays out every item that is not laid out yet.</summary>
        public void Generate()
        {
            for (int i = 0; i < Items.Count; i++)
            {
                Items[i].Document.Generate();
                OnLongOperation((i + 1) / (double)Items.Count);
            }
            OnLongOperation(1.0);
        }

        /// <summary>Gathers the outlines of the items into one outline.</summary>
        public void MakeOutlines()
        {
            Outlines.Clear();
            foreach (C1MultiDocumentItem item in Items)
                foreach (OutlineNode node in item.Document.Outlines)
                    Outlines.Add(node.Caption, node.Target);
        }

        internal void OnLongOperation(double complete)
        {
            LongOperationEventHandler handler = LongOperation;
            if (handler != null) handler(this, new LongOperationEventArgs(complete));
        }
    }

    /// <summary>The pages of a print document or a multi-document, numbered, as the preview,
    /// the printer and the exporters see them.</summary>
    internal sealed class PagedView
    {
        private PagedView() { Pages = new List<C1Page>(); Outlines = new List<KeyValuePair<string, DocumentLocation>>(); }

        public List<C1Page> Pages { get; private set; }
        public List<KeyValuePair<string, DocumentLocation>> Outlines { get; private set; }

        /// <summary>The view of a C1PrintDocument or C1MultiDocument; Nothing for anything else.</summary>
        public static PagedView Of(object document)
        {
            var view = new PagedView();
            var single = document as C1PrintDocument;
            var multi = document as C1MultiDocument;
            if (single != null)
            {
                if (!single.Layout.Built && !single.IsBuilding) single.Generate();
                view.AddDocument(single, null);
                view.AddOutlines(single.Outlines, single);
            }
            else if (multi != null)
            {
                int number = 1, done = 0;
                foreach (C1MultiDocumentItem item in multi.Items)
                {
                    if (!item.Document.Layout.Built && !item.Document.IsBuilding) item.Document.Generate();
                    if (item.PageNumberingChange != null) number = item.PageNumberingChange.Value;
                    number = view.AddDocument(item.Document, number);
                    multi.OnLongOperation(++done / (double)multi.Items.Count);
                }
                view.AddOutlines(multi.Outlines, null);
            }
            else return null;
            foreach (C1Page page in view.Pages) page.Count = view.Pages.Count;
            return view;
        }

        private int AddDocument(C1PrintDocument doc, int? firstNumber)
        {
            int number = firstNumber ?? 1;
            foreach (C1Page page in doc.Pages)
            {
                page.Number = number++;
                Pages.Add(page);
            }
            return number;
        }

        private void AddOutlines(OutlineNodeCollection nodes, C1PrintDocument onlyDoc)
        {
            foreach (OutlineNode node in nodes)
            {
                RenderFragment frag = node.Target == null ? null : node.Target.FirstFragment;
                if (frag == null) continue;
                C1Page page = frag.Document.Pages[frag.PageIndex];
                int index = Pages.IndexOf(page);
                if (index >= 0)
                    Outlines.Add(new KeyValuePair<string, DocumentLocation>(node.Caption, new DocumentLocation(index, frag.Bounds.X, frag.Bounds.Y)));
            }
        }

        /// <summary>The index of the first page that holds an object with that anchor, or -1.</summary>
        public int FindAnchor(string name)
        {
            for (int i = 0; i < Pages.Count; i++)
                foreach (RenderFragment frag in Pages[i].Fragments)
                    foreach (C1Anchor anchor in frag.RenderObject.Anchors)
                        if (string.Equals(anchor.Name, name, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        /// <summary>Page size in points.</summary>
        public static SizeF PageSize(C1Page page)
        {
            return new SizeF((float)page.Settings.WidthPt, (float)page.Settings.HeightPt);
        }

        /// <summary>Draws the page at the origin of g, whose units must be points.</summary>
        public static void Draw(C1Page page, Graphics g)
        {
            Canvas.DrawPage(page, new GdiCanvas(g));
        }

        /// <summary>The text of the page, top to bottom.</summary>
        public static string PageText(C1Page page)
        {
            return Canvas.PageText(page);
        }
    }

    public enum PageScalingEnum
    {
        None = 0,
        Fit = 1
    }

    public class PrintOptions
    {
        public PageScalingEnum PageScaling { get; set; }
        public bool CenterPage { get; set; }
        /// <summary>Lets the printer choose the paper tray.</summary>
        public bool AutoPaperSource { get; set; }
    }

    /// <summary>Prints a document through System.Drawing.Printing.</summary>
    public class C1PrintManager
    {
        public C1PrintManager() { PrintOptions = new PrintOptions(); }

        public object Document { get; set; }
        public PrintOptions PrintOptions { get; private set; }

        public bool Print(PrinterSettings printerSettings)
        {
            PagedView view = PagedView.Of(Document);
            if (view == null || view.Pages.Count == 0) return false;
            PrintPages(view, printerSettings, null, PrintOptions);
            return true;
        }

        /// <summary>Prints the pages of the view; pageSettings Nothing takes the printer's defaults.</summary>
        internal static void PrintPages(PagedView view, PrinterSettings printerSettings, PageSettings pageSettings, PrintOptions options)
        {
            int next = 0, last = view.Pages.Count - 1;
            if (printerSettings.PrintRange == PrintRange.SomePages)
            {
                next = Math.Max(0, printerSettings.FromPage - 1);
                last = Math.Min(last, printerSettings.ToPage - 1);
            }
            using (var pd = new PrintDocument())
            {
                pd.PrinterSettings = printerSettings;
                if (pageSettings != null) pd.DefaultPageSettings = pageSettings;
                if (options != null && options.AutoPaperSource)
                    foreach (PaperSource source in printerSettings.PaperSources)
                        if (source.Kind == PaperSourceKind.AutomaticFeed) pd.DefaultPageSettings.PaperSource = source;
                pd.PrintPage += (sender, e) =>
                {
                    C1Page page = view.Pages[next];
                    SizeF size = PagedView.PageSize(page);
                    Graphics g = e.Graphics;
                    // world units are points; Mono's printer graphics draw text too large and too far
                    // out when points reach it through a scale from hundredths of an inch
                    g.PageUnit = GraphicsUnit.Point;
                    float scale = 1f;
                    RectangleF bounds = e.PageBounds; // hundredths of an inch
                    if (options != null && options.PageScaling == PageScalingEnum.Fit)
                        scale = Math.Min(bounds.Width * 0.72f / size.Width, bounds.Height * 0.72f / size.Height);
                    if (options != null && options.CenterPage)
                        g.TranslateTransform((bounds.Width * 0.72f - size.Width * scale) / 2, (bounds.Height * 0.72f - size.Height * scale) / 2);
                    g.ScaleTransform(scale, scale);
                    PagedView.Draw(page, g);
                    next++;
                    e.HasMorePages = next <= last;
                };
                pd.Print();
            }
        }
    }
}
