// Stand-in for the ComponentOne print document library (C1.C1Preview): drawing a laid-out page.
// The same drawing goes to the screen and the printer (GdiCanvas) and to PDF (PdfCanvas in
// Export.cs). All lengths are points from the page's top left corner.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;

namespace C1.C1Preview
{
    internal interface ICanvas
    {
        /// <summary>One line of text in a box of the given width, aligned as the style says.</summary>
        void DrawText(string line, Style style, float x, float y, float width);
        void DrawImage(Image image, RectangleF rect);
        void DrawRectangle(RectangleF rect, float lineWidth, Color lineColor, Color fill);
        void DrawLine(PointF from, PointF to, float lineWidth, Color color);
    }

    internal static class Canvas
    {
        internal static StringFormat Format(Style style)
        {
            var format = new StringFormat(StringFormat.GenericTypographic);
            format.FormatFlags |= StringFormatFlags.NoWrap | StringFormatFlags.NoClip;
            format.Alignment = style.TextAlignHorz == AlignHorzEnum.Right ? StringAlignment.Far
                             : style.TextAlignHorz == AlignHorzEnum.Center ? StringAlignment.Center
                             : StringAlignment.Near;
            return format;
        }

        /// <summary>The page being drawn, whose number and count fill the [PageNo] and [PageCount] tags.</summary>
        [ThreadStatic] private static C1Page _page;

        public static void DrawPage(C1Page page, ICanvas canvas)
        {
            _page = page;
            C1PrintDocument doc = page.Document;
            UnitTypeEnum unit = doc.DefaultUnit;
            float ox = (float)page.Settings.LeftPt, oy = (float)page.Settings.TopPt;
            double width = page.Settings.WidthPt - page.Settings.LeftPt - page.Settings.RightPt;
            PageLayout layout = doc.Layout.EffectiveLayout(page.Index);

            if (layout.Watermark != null) DrawFree(layout.Watermark, canvas, ox, oy, width, unit);
            if (layout.PageHeader != null) DrawFree(layout.PageHeader, canvas, ox, oy, width, unit);
            foreach (RenderFragment frag in page.Fragments.OrderBy(f => f.RenderObject.ZOrder))
                DrawFragment(frag, canvas, ox, oy);
            if (layout.PageFooter != null)
            {
                float offset = (float)Layout.FooterOffset(page, layout.PageFooter, unit, false);
                DrawFree(layout.PageFooter, canvas, ox, oy + offset, width, unit);
            }
        }

        private static void DrawFragment(RenderFragment frag, ICanvas canvas, float ox, float oy)
        {
            RectangleD b = frag.Bounds;
            var rect = new RectangleF(ox + (float)b.X, oy + (float)b.Y, (float)b.Width, (float)b.Height);
            DrawContent(frag.RenderObject, canvas, rect, (float)frag.ContentOffset, frag.Document.DefaultUnit);
            foreach (RenderFragment child in frag.Children.OrderBy(f => f.RenderObject.ZOrder))
                DrawFragment(child, canvas, rect.X, rect.Y);
        }

        /// <summary>Draws a header, footer or watermark: its children at their places from ox, oy.</summary>
        private static void DrawFree(RenderObject obj, ICanvas canvas, float ox, float oy, double width, UnitTypeEnum unit)
        {
            DrawBoxes(Layout.Arrange(obj, width, unit), canvas, ox, oy, unit);
        }

        private static void DrawBoxes(List<Box> boxes, ICanvas canvas, float ox, float oy, UnitTypeEnum unit)
        {
            foreach (Box box in boxes.OrderBy(b => b.Obj.ZOrder))
            {
                var rect = new RectangleF(ox + (float)box.Rect.X, oy + (float)box.Rect.Y, (float)box.Rect.Width, (float)box.Rect.Height);
                DrawContent(box.Obj, canvas, rect, 0, unit);
                DrawBoxes(box.Children, canvas, rect.X, rect.Y, unit);
            }
        }

        /// <summary>
        /// Only text, images, rectangles and lines are drawn here: a render object's Style borders
        /// and background colour are never painted. C1PrintDocument does paint Style.Borders and
        /// Style.BackColor around and behind an object's content.
        /// </summary>
        private static void DrawContent(RenderObject obj, ICanvas canvas, RectangleF rect, float contentOffset, UnitTypeEnum unit)
        {
            string text = obj.PlainText;
            if (text != null)
            {
                if (_page != null)
                    text = text.Replace("[PageNo]", _page.Number.ToString(CultureInfo.InvariantCulture))
                               .Replace("[PageCount]", _page.Count.ToString(CultureInfo.InvariantCulture));
                // the lines whose top lies in this fragment
                double lineHeight = Layout.LineHeight(obj.Style);
                List<string> lines = Layout.Lines(text, obj.Style, rect.Width);
                for (int i = 0; i < lines.Count; i++)
                {
                    double top = i * lineHeight - contentOffset;
                    if (top < -0.01 || top >= rect.Height - 0.01 && i > 0) continue;
                    canvas.DrawText(lines[i], obj.Style, rect.X, rect.Y + (float)top, Math.Max(rect.Width, 1f));
                }
                return;
            }
            var image = obj as RenderImage;
            if (image != null)
            {
                if (image.Image != null) canvas.DrawImage(image.Image, FitImage(image, rect));
                return;
            }
            var rectangle = obj as RenderRectangle;
            if (rectangle != null)
            {
                canvas.DrawRectangle(rect, LineWidth(rectangle.Line, unit), rectangle.Line.Color, rectangle.FillColor);
                return;
            }
            var line = obj as RenderLine;
            if (line != null)
            {
                canvas.DrawLine(new PointF(rect.X + (float)line.X1.ToPoints(unit), rect.Y + (float)line.Y1.ToPoints(unit)),
                                new PointF(rect.X + (float)line.X2.ToPoints(unit), rect.Y + (float)line.Y2.ToPoints(unit)),
                                LineWidth(line.Line, unit), line.Line.Color);
            }
        }

        private static float LineWidth(LineDef line, UnitTypeEnum unit)
        {
            return line.Width.IsAbsolute ? (float)line.Width.ToPoints(unit) : 1f;
        }

        /// <summary>
        /// The fitted image always starts at the box's top left corner. Only KeepAspectRatio is
        /// read from ImageAlign, so AlignHorz, AlignVert and the stretch flags have no effect here.
        /// In C1PrintDocument, ImageAlign's alignment settings place the image inside its box.
        /// </summary>
        private static RectangleF FitImage(RenderImage image, RectangleF rect)
        {
            ImageAlignDef align = image.Style.ImageAlign;
            if (!align.KeepAspectRatio || image.Image.Width == 0 || image.Image.Height == 0) return rect;
            float ratio = (float)image.Image.Width / image.Image.Height;
            float w = rect.Width, h = rect.Height;
            if (w / Math.Max(h, 0.01f) > ratio) w = h * ratio; else h = w / ratio;
            return new RectangleF(rect.X, rect.Y, w, h);
        }

        /// <summary>The text of a page, line by line from top to bottom, as it stands on the page.</summary>
        public static string PageText(C1Page page)
        {
            var items = new List<KeyValuePair<RectangleD, string>>();
            foreach (RenderFragment frag in page.Fragments) CollectText(frag, 0, 0, items);
            var sb = new StringBuilder();
            foreach (var item in items.OrderBy(i => Math.Round(i.Key.Y)).ThenBy(i => i.Key.X))
                if (!string.IsNullOrEmpty(item.Value)) sb.AppendLine(item.Value);
            return sb.ToString();
        }

        private static void CollectText(RenderFragment frag, double ox, double oy, List<KeyValuePair<RectangleD, string>> items)
        {
            var rect = new RectangleD(ox + frag.Bounds.X, oy + frag.Bounds.Y, frag.Bounds.Width, frag.Bounds.Height);
            string text = frag.RenderObject.PlainText;
            if (text != null) items.Add(new KeyValuePair<RectangleD, string>(rect, text));
            foreach (RenderFragment child in frag.Children) CollectText(child, rect.X, rect.Y, items);
        }

        /// <summary>Every text of the page with its box and style, header and footer included.</summary>
        public static List<KeyValuePair<RectangleF, RenderObject>> PageItems(C1Page page)
        {
            var items = new List<KeyValuePair<RectangleF, RenderObject>>();
            DrawPage(page, new Collector(items));
            return items;
        }

        /// <summary>A canvas that notes what would be drawn.</summary>
        private sealed class Collector : ICanvas
        {
            private readonly List<KeyValuePair<RectangleF, RenderObject>> _items;

            public Collector(List<KeyValuePair<RectangleF, RenderObject>> items) { _items = items; }

            public void DrawText(string line, Style style, float x, float y, float width)
            {
                var obj = new RenderText(line);
                obj.Style.Font = style.Font;
                obj.Style.TextColor = style.TextColor;
                obj.Style.TextAlignHorz = style.TextAlignHorz;
                _items.Add(new KeyValuePair<RectangleF, RenderObject>(new RectangleF(x, y, width, (float)Layout.LineHeight(style)), obj));
            }

            public void DrawImage(Image image, RectangleF rect)
            {
                _items.Add(new KeyValuePair<RectangleF, RenderObject>(rect, new RenderImage(image)));
            }

            public void DrawRectangle(RectangleF rect, float lineWidth, Color lineColor, Color fill) { }
            public void DrawLine(PointF from, PointF to, float lineWidth, Color color) { }
        }
    }

    /// <summary>Draws on a System.Drawing surface whose units are points.</summary>
    internal sealed class GdiCanvas : ICanvas
    {
        private readonly Graphics _g;

        public GdiCanvas(Graphics g) { _g = g; }

        public void DrawText(string line, Style style, float x, float y, float width)
        {
            // world units are points, so the font is given in world units
            using (Font font = new Font(style.FontName, style.FontSize, style.Font.Style, GraphicsUnit.World))
            using (var brush = new SolidBrush(style.TextColor))
            using (StringFormat format = Canvas.Format(style))
                _g.DrawString(line, font, brush, new RectangleF(x, y, width, font.Size * 2), format);
        }

        public void DrawImage(Image image, RectangleF rect)
        {
            _g.DrawImage(image, rect);
        }

        public void DrawRectangle(RectangleF rect, float lineWidth, Color lineColor, Color fill)
        {
            if (fill.A != 0)
                using (var brush = new SolidBrush(fill)) _g.FillRectangle(brush, rect);
            using (var pen = new Pen(lineColor, lineWidth)) _g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height);
        }

        public void DrawLine(PointF from, PointF to, float lineWidth, Color color)
        {
            using (var pen = new Pen(color, lineWidth)) _g.DrawLine(pen, from, to);
        }
    }

    /// <summary>The plain text of RTF: control words and groups that hold no text are dropped.</summary>
    internal static class RtfText
    {
        private static readonly HashSet<string> Skipped = new HashSet<string>
        {
            "fonttbl", "colortbl", "stylesheet", "info", "pict", "header", "footer", "headerl", "headerr",
            "footerl", "footerr", "object", "listtable", "listoverridetable", "rsidtbl", "generator", "xmlnstbl"
        };

        public static string ToPlainText(string rtf)
        {
            if (string.IsNullOrEmpty(rtf)) return string.Empty;
            if (!rtf.TrimStart().StartsWith("{\\rtf")) return rtf;
            var sb = new StringBuilder();
            var skipStack = new Stack<bool>();
            bool skip = false;
            int unicodeSkip = 1, pendingSkip = 0;
            for (int i = 0; i < rtf.Length; i++)
            {
                char ch = rtf[i];
                if (ch == '{') { skipStack.Push(skip); continue; }
                if (ch == '}') { skip = skipStack.Count > 0 && skipStack.Pop(); continue; }
                if (ch == '\r' || ch == '\n') continue;
                if (ch != '\\')
                {
                    if (pendingSkip > 0) { pendingSkip--; continue; }
                    if (!skip) sb.Append(ch);
                    continue;
                }
                if (i + 1 >= rtf.Length) break;
                char next = rtf[i + 1];
                if (next == '\\' || next == '{' || next == '}')
                {
                    if (!skip) sb.Append(next);
                    i++;
                    continue;
                }
                if (next == '*') { skip = true; i++; continue; }
                if (next == '\'')
                {
                    if (i + 3 < rtf.Length && pendingSkip == 0 && !skip)
                        sb.Append(Encoding.GetEncoding(1252).GetString(new[] { Convert.ToByte(rtf.Substring(i + 2, 2), 16) }));
                    else if (pendingSkip > 0) pendingSkip--;
                    i += 3;
                    continue;
                }
                if (!char.IsLetter(next))
                {
                    if (next == '~' && !skip) sb.Append('\u00a0');
                    i++;
                    continue;
                }
                int start = i + 1, j = start;
                while (j < rtf.Length && char.IsLetter(rtf[j])) j++;
                string word = rtf.Substring(start, j - start);
                int numStart = j;
                if (j < rtf.Length && rtf[j] == '-') j++;
                while (j < rtf.Length && char.IsDigit(rtf[j])) j++;
                string number = rtf.Substring(numStart, j - numStart);
                if (j < rtf.Length && rtf[j] == ' ') j++;
                i = j - 1;
                if (Skipped.Contains(word)) { skip = true; continue; }
                if (skip) continue;
                switch (word)
                {
                    case "par":
                    case "line":
                    case "page":
                        sb.Append('\n');
                        break;
                    case "tab":
                        sb.Append('\t');
                        break;
                    case "uc":
                        int.TryParse(number, out unicodeSkip);
                        break;
                    case "u":
                        int code;
                        if (int.TryParse(number, out code)) sb.Append((char)(code < 0 ? code + 65536 : code));
                        pendingSkip = unicodeSkip;
                        break;
                }
            }
            return sb.ToString().TrimEnd('\n');
        }
    }
}
