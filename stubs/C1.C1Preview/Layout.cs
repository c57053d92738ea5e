// Stand-in for the ComponentOne print document library (C1.C1Preview): a plain layout of render
// objects on pages. Body objects flow top to bottom (or stand at their X and Y), text that runs
// past the body's bottom goes on to the next page, RenderDirect places an object on the current
// page. Text is measured with System.Drawing; all lengths here are points.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace C1.C1Preview
{
    /// <summary>A render object and its place, relative to its parent's box.</summary>
    internal struct Box
    {
        public RenderObject Obj;
        public RectangleD Rect;
        public List<Box> Children;
    }

    internal sealed class Layout
    {
        private sealed class Placed
        {
            public RenderObject Obj;
            public LayoutChangeBase Before, After;
            public PageLayout BeforeCopy, AfterCopy;
        }

        private static readonly object MeasureLock = new object();
        private static Graphics _measure;

        private readonly C1PrintDocument _doc;
        private readonly List<Placed> _placed = new List<Placed>();
        private double _cursorY;

        public Layout(C1PrintDocument doc) { _doc = doc; }

        /// <summary>True once the pages are complete (after EndDoc or Generate).</summary>
        public bool Built { get; set; }

        /// <summary>True once the document was built with StartDoc: its pages hold RenderDirect objects
        /// and are not laid out again.</summary>
        public bool Live { get; set; }

        private UnitTypeEnum DocUnit { get { return _doc.DefaultUnit; } }

        public void Reset()
        {
            foreach (Placed p in _placed) ClearFragments(p.Obj);
            _placed.Clear();
            _doc.Pages.Clear();
            Built = false;
        }

        private C1Page Current
        {
            get { return _doc.Pages.Count > 0 ? _doc.Pages[_doc.Pages.Count - 1] : NewPage(); }
        }

        private C1Page NewPage()
        {
            var page = new C1Page(_doc, _doc.Pages.Count, _doc.PageLayout.PageSettings);
            _doc.Pages.Add(page);
            page.BodyTop = BodyTop(page);
            page.BodyBottom = BodyBottom(page);
            _cursorY = page.BodyTop;
            _doc.OnPageAdded(page);
            return page;
        }

        private static double ContentWidth(C1Page page)
        {
            return page.Settings.WidthPt - page.Settings.LeftPt - page.Settings.RightPt;
        }

        private static double ContentHeight(C1Page page)
        {
            return page.Settings.HeightPt - page.Settings.TopPt - page.Settings.BottomPt;
        }

        /// <summary>Where the body starts: below what the header's children fill (at most half the page).</summary>
        private double BodyTop(C1Page page)
        {
            RenderObject header = EffectiveLayout(page.Index).PageHeader;
            if (header == null) return 0;
            double top, bottom;
            Extent(header, ContentWidth(page), DocUnit, out top, out bottom);
            return Math.Min(Math.Max(0, bottom), ContentHeight(page) / 2);
        }

        /// <summary>Where the body ends: above the footer.</summary>
        private double BodyBottom(C1Page page)
        {
            double height = ContentHeight(page);
            return height - FooterOffset(page, EffectiveLayout(page.Index).PageFooter, DocUnit, true);
        }

        /// <summary>A footer whose children stand in the lower half of the page is drawn where they stand;
        /// any other footer is drawn at the bottom of the page. Returns the drawing offset, or with
        /// forHeight the height the footer takes from the body.</summary>
        internal static double FooterOffset(C1Page page, RenderObject footer, UnitTypeEnum docUnit, bool forHeight)
        {
            if (footer == null) return 0;
            double height = ContentHeight(page);
            double top, bottom;
            Extent(footer, ContentWidth(page), docUnit, out top, out bottom);
            if (bottom <= top) return 0;
            if (bottom > height / 2)
                return forHeight ? Math.Max(0, Math.Min(height / 2, height - top)) : 0;
            return forHeight ? bottom : height - bottom;
        }

        /// <summary>The page layout in force on a page: the document's, changed by the layout changes
        /// of the objects that start on earlier pages.</summary>
        internal PageLayout EffectiveLayout(int pageIndex)
        {
            var result = new PageLayout();
            result.PageHeader = _doc.PageLayout.PageHeader;
            result.PageFooter = _doc.PageLayout.PageFooter;
            result.Watermark = _doc.PageLayout.Watermark;
            foreach (Placed p in _placed)
            {
                RenderFragment first = p.Obj.FirstFragment;
                if (first == null || first.PageIndex >= pageIndex) continue;
                Apply(result, p.Obj.LayoutChangeBefore == p.Before ? p.BeforeCopy : Copy(p.Obj.LayoutChangeBefore));
                Apply(result, p.Obj.LayoutChangeAfter == p.After ? p.AfterCopy : Copy(p.Obj.LayoutChangeAfter));
            }
            return result;
        }

        private static PageLayout Copy(LayoutChangeBase change)
        {
            if (change == null || change.PageLayout == null) return null;
            var copy = new PageLayout();
            copy.PageHeader = change.PageLayout.PageHeader;
            copy.PageFooter = change.PageLayout.PageFooter;
            copy.Watermark = change.PageLayout.Watermark;
            return copy;
        }

        private static void Apply(PageLayout target, PageLayout change)
        {
            if (change == null) return;
            if (change.PageHeader != null) target.PageHeader = change.PageHeader;
            if (change.PageFooter != null) target.PageFooter = change.PageFooter;
            if (change.Watermark != null) target.Watermark = change.Watermark;
        }

        private void Remember(RenderObject obj)
        {
            _placed.Add(new Placed
            {
                Obj = obj,
                Before = obj.LayoutChangeBefore,
                After = obj.LayoutChangeAfter,
                BeforeCopy = Copy(obj.LayoutChangeBefore),
                AfterCopy = Copy(obj.LayoutChangeAfter)
            });
        }

        /// <summary>Places a body object in the flow.</summary>
        public void PlaceFlow(RenderObject obj)
        {
            ClearFragments(obj);
            if (obj.BreakBefore == BreakEnum.Page) NewPage();
            C1Page page = Current;
            double x = obj.X.IsAbsolute ? obj.X.ToPoints(DocUnit) : 0;
            double w = obj.Width.IsAbsolute ? obj.Width.ToPoints(DocUnit) : Math.Max(0, ContentWidth(page) - x);
            bool fixedY = obj.Y.IsAbsolute;
            double y = fixedY ? obj.Y.ToPoints(DocUnit) : _cursorY;
            double h = obj.Height.IsAbsolute ? obj.Height.ToPoints(DocUnit) : MeasureHeight(obj, w, DocUnit);
            double bottom = page.BodyBottom;

            bool splittable = obj.PlainText != null && obj.SplitVertBehavior != SplitBehaviorEnum.Never && !obj.Height.IsAbsolute;
            if (splittable && y + h > bottom + 0.01 && bottom - page.BodyTop > 1)
            {
                double line = LineHeight(obj);
                double offset = 0, avail = bottom - y;
                if (avail < line)
                {
                    page = NewPage();
                    y = _cursorY;
                    avail = page.BodyBottom - y;
                }
                while (true)
                {
                    // whole lines only, so no line is cut in two
                    double part = h - offset <= avail ? h - offset : Math.Max(line, Math.Floor(avail / line) * line);
                    AddFragment(obj, page, new RectangleD(x, y, w, part), offset);
                    offset += part;
                    if (offset >= h - 0.01) break;
                    page = NewPage();
                    y = _cursorY;
                    avail = Math.Max(line, page.BodyBottom - y);
                }
            }
            else AddFragment(obj, page, new RectangleD(x, y, w, h), 0);

            if (!fixedY) _cursorY = obj.LastFragment.Bounds.Bottom;
            Remember(obj);
        }

        /// <summary>Places an object at x, y of the current page; it is never split.</summary>
        public void PlaceDirect(RenderObject obj, Unit x, Unit y)
        {
            ClearFragments(obj);
            C1Page page = Current;
            double px = x.IsAbsolute ? x.ToPoints(DocUnit) : 0;
            double py = y.IsAbsolute ? y.ToPoints(DocUnit) : _cursorY;
            double w = obj.Width.IsAbsolute ? obj.Width.ToPoints(DocUnit)
                     : Math.Min(NaturalWidth(obj, DocUnit), Math.Max(1, ContentWidth(page) - px));
            double h = obj.Height.IsAbsolute ? obj.Height.ToPoints(DocUnit) : MeasureHeight(obj, w, DocUnit);
            AddFragment(obj, page, new RectangleD(px, py, w, h), 0);
            Remember(obj);
        }

        public void Unplace(RenderObject obj)
        {
            ClearFragments(obj);
            _placed.RemoveAll(p => p.Obj == obj);
        }

        private void ClearFragments(RenderObject obj)
        {
            foreach (RenderFragment frag in obj.Fragments)
                if (frag.PageIndex < _doc.Pages.Count) _doc.Pages[frag.PageIndex].Fragments.Remove(frag);
            ClearChildFragments(obj);
        }

        private static void ClearChildFragments(RenderObject obj)
        {
            obj.Fragments.Clear();
            foreach (RenderObject child in obj.Children) ClearChildFragments(child);
        }

        private void AddFragment(RenderObject obj, C1Page page, RectangleD bounds, double offset)
        {
            var frag = new RenderFragment(obj, _doc, page.Index, bounds, offset);
            obj.Fragments.Add(frag);
            page.Fragments.Add(frag);
            if (obj.Children.Count > 0)
                AddChildFragments(frag, Arrange(obj, bounds.Width, DocUnit), page.Index);
        }

        private void AddChildFragments(RenderFragment parent, List<Box> boxes, int pageIndex)
        {
            foreach (Box box in boxes)
            {
                var frag = new RenderFragment(box.Obj, _doc, pageIndex, box.Rect, 0);
                box.Obj.Fragments.Add(frag);
                parent.Children.Add(frag);
                AddChildFragments(frag, box.Children, pageIndex);
            }
        }

        // ---------------------------------------------------------------- measuring

        /// <summary>The children of obj placed inside a box of the given width.</summary>
        internal static List<Box> Arrange(RenderObject obj, double width, UnitTypeEnum docUnit)
        {
            var boxes = new List<Box>();
            double cursor = 0;
            foreach (RenderObject child in obj.Children)
            {
                double x = child.X.IsAbsolute ? child.X.ToPoints(docUnit) : 0;
                double w = child.Width.IsAbsolute ? child.Width.ToPoints(docUnit)
                         : child is RenderLine || child is RenderImage ? NaturalWidth(child, docUnit)
                         : Math.Max(0, width - x);
                double y = child.Y.IsAbsolute ? child.Y.ToPoints(docUnit) : cursor;
                double h = child.Height.IsAbsolute ? child.Height.ToPoints(docUnit) : MeasureHeight(child, w, docUnit);
                var rect = new RectangleD(x, y, w, h);
                boxes.Add(new Box { Obj = child, Rect = rect, Children = Arrange(child, w, docUnit) });
                if (!child.Y.IsAbsolute) cursor = y + h;
            }
            return boxes;
        }

        /// <summary>The top and bottom of what the children of obj fill.</summary>
        internal static void Extent(RenderObject obj, double width, UnitTypeEnum docUnit, out double top, out double bottom)
        {
            top = double.MaxValue;
            bottom = 0;
            foreach (Box box in Arrange(obj, width, docUnit))
            {
                top = Math.Min(top, box.Rect.Y);
                bottom = Math.Max(bottom, box.Rect.Bottom);
            }
            if (top == double.MaxValue) top = 0;
        }

        internal static double MeasureHeight(RenderObject obj, double width, UnitTypeEnum docUnit)
        {
            if (obj.Height.IsAbsolute) return obj.Height.ToPoints(docUnit);
            string text = obj.PlainText;
            if (text != null) return MeasureText(text, obj.Style, width).Height;
            var image = obj as RenderImage;
            if (image != null && image.Image != null)
            {
                SizeD natural = ImageSize(image.Image);
                if (obj.Width.IsAbsolute && natural.Width > 0) return width * natural.Height / natural.Width;
                return natural.Height;
            }
            var line = obj as RenderLine;
            if (line != null) return Math.Max(line.Y1.ToPoints(docUnit), line.Y2.ToPoints(docUnit));
            double top, bottom;
            Extent(obj, width, docUnit, out top, out bottom);
            return bottom;
        }

        internal static double NaturalWidth(RenderObject obj, UnitTypeEnum docUnit)
        {
            if (obj.Width.IsAbsolute) return obj.Width.ToPoints(docUnit);
            string text = obj.PlainText;
            if (text != null) return MeasureText(text, obj.Style, 0).Width;
            var image = obj as RenderImage;
            if (image != null && image.Image != null) return ImageSize(image.Image).Width;
            var line = obj as RenderLine;
            if (line != null) return Math.Max(line.X1.ToPoints(docUnit), line.X2.ToPoints(docUnit));
            double right = 0;
            foreach (Box box in Arrange(obj, 0, docUnit)) right = Math.Max(right, box.Rect.Right);
            return right;
        }

        private static SizeD ImageSize(Image image)
        {
            float dpiX = image.HorizontalResolution > 0 ? image.HorizontalResolution : 96f;
            float dpiY = image.VerticalResolution > 0 ? image.VerticalResolution : 96f;
            return new SizeD(image.Width * 72.0 / dpiX, image.Height * 72.0 / dpiY);
        }

        private static double LineHeight(RenderObject obj)
        {
            return LineHeight(obj.Style);
        }

        private static Graphics Measure
        {
            get
            {
                if (_measure == null) _measure = Graphics.FromImage(new Bitmap(1, 1)); // pixels at 96 dpi
                return _measure;
            }
        }

        /// <summary>Height of one line of text in points.</summary>
        internal static double LineHeight(Style style)
        {
            lock (MeasureLock)
                using (Font font = style.Font)
                    return font.GetHeight(Measure) * 72.0 / Measure.DpiY;
        }

        /// <summary>Width of one line of text in points.</summary>
        internal static double TextWidth(string line, Style style)
        {
            lock (MeasureLock)
                using (Font font = style.Font)
                    return TextWidth(line, font);
        }

        private static double TextWidth(string line, Font font)
        {
            if (line.Length == 0) return 0;
            return Measure.MeasureString(line, font, new PointF(0, 0), StringFormat.GenericTypographic).Width * 72.0 / Measure.DpiX;
        }

        /// <summary>The text broken into lines that fit the width (0: only at line ends).</summary>
        internal static List<string> Lines(string text, Style style, double width)
        {
            var lines = new List<string>();
            if (string.IsNullOrEmpty(text)) return lines;
            lock (MeasureLock)
                using (Font font = style.Font)
                {
                    foreach (string paragraph in text.Replace("\r\n", "\n").Replace('\r', '\n').Replace("\t", "    ").Split('\n'))
                    {
                        // a little slack: the width may have passed through a float on its way here
                        if (width <= 0 || TextWidth(paragraph, font) <= width + 0.01)
                        {
                            lines.Add(paragraph);
                            continue;
                        }
                        string line = string.Empty;
                        foreach (string word in paragraph.Split(' '))
                        {
                            string candidate = line.Length == 0 ? word : line + " " + word;
                            if (TextWidth(candidate, font) <= width + 0.01)
                            {
                                line = candidate;
                                continue;
                            }
                            if (line.Length > 0) lines.Add(line);
                            line = word;
                            // a word wider than the line is cut where it has to be
                            while (line.Length > 1 && TextWidth(line, font) > width + 0.01)
                            {
                                int n = line.Length - 1;
                                while (n > 1 && TextWidth(line.Substring(0, n), font) > width + 0.01) n--;
                                lines.Add(line.Substring(0, n));
                                line = line.Substring(n);
                            }
                        }
                        lines.Add(line);
                    }
                }
            return lines;
        }

        /// <summary>The size of the text in points, wrapped at width (0: not wrapped).</summary>
        internal static SizeD MeasureText(string text, Style style, double width)
        {
            List<string> lines = Lines(text, style, width);
            double widest = 0;
            foreach (string line in lines) widest = Math.Max(widest, TextWidth(line, style));
            return new SizeD(widest, lines.Count * LineHeight(style));
        }
    }
}
