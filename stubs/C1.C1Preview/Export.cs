// Stand-in for the ComponentOne print document exporters (C1.C1Preview.Export), with only the
// members the suite calls: PDF through PDFsharp, RTF and HTML as plain text files of the pages.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace C1.C1Preview.Export
{
    /// <summary>What all exporters share.</summary>
    public abstract class Exporter
    {
        /// <summary>A C1PrintDocument or a C1MultiDocument.</summary>
        public object Document { get; set; }
        /// <summary>Whether an options dialog would be shown first; this stand-in has none.</summary>
        public bool ShowOptions { get; set; }
        /// <summary>Opens the file with its viewer after the export.</summary>
        public bool Preview { get; set; }
        /// <summary>
        /// Paginated is stored but never read by this stub: the PDF and HTML output is always split
        /// into pages, and so is the RTF output, with one RTF page break per page. In ComponentOne
        /// the flag chooses between paginated and flowing output for the formats that allow it.
        /// </summary>
        public bool Paginated { get; set; }

        public event LongOperationEventHandler LongOperation;

        public void Export(string fileName)
        {
            PagedView view = PagedView.Of(Document);
            if (view == null) throw new InvalidOperationException("There is no document to export.");
            Write(view, fileName);
            if (Preview)
            {
                try
                {
                    // Mono opens no document by shell execution; on Unix the desktop's opener does.
                    if (Environment.OSVersion.Platform == PlatformID.Unix)
                        Process.Start("xdg-open", "\"" + fileName + "\"");
                    else
                        Process.Start(new ProcessStartInfo(fileName) { UseShellExecute = true });
                }
                catch (Exception)
                {
                    // no viewer for the file type on this machine
                }
            }
        }

        internal abstract void Write(PagedView view, string fileName);

        internal void Progress(int done, int total)
        {
            LongOperationEventHandler handler = LongOperation;
            if (handler != null) handler(this, new LongOperationEventArgs(total == 0 ? 1.0 : done / (double)total));
        }

        internal static byte[] Png(Image image)
        {
            using (var ms = new MemoryStream())
            {
                if (image is Metafile)
                    using (var bitmap = new Bitmap(image)) bitmap.Save(ms, ImageFormat.Png);
                else image.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }

    /// <summary>Writes the pages as a PDF file.</summary>
    public class PdfExporter : Exporter
    {
        public PdfExporter() { UseCompression = true; }

        public bool UseCompression { get; set; }
        /// <summary>The fonts are always embedded by PDFsharp.</summary>
        public bool EmbedTrueTypeFonts { get; set; }

        internal override void Write(PagedView view, string fileName)
        {
            FontFiles.Install();
            using (var pdf = new PdfDocument())
            {
                pdf.Options.CompressContentStreams = UseCompression;
                for (int i = 0; i < view.Pages.Count; i++)
                {
                    C1Page page = view.Pages[i];
                    SizeF size = PagedView.PageSize(page);
                    PdfPage pdfPage = pdf.AddPage();
                    pdfPage.Width = XUnit.FromPoint(size.Width);
                    pdfPage.Height = XUnit.FromPoint(size.Height);
                    using (XGraphics gfx = XGraphics.FromPdfPage(pdfPage))
                        Canvas.DrawPage(page, new PdfCanvas(gfx));
                    Progress(i + 1, view.Pages.Count);
                }
                if (pdf.PageCount == 0) pdf.AddPage();
                pdf.Save(fileName);
            }
        }
    }

    /// <summary>Writes the text and pictures of the pages as RTF, one RTF page per page.</summary>
    public class RtfExporter : Exporter
    {
        /// <summary>Kept; this stand-in writes the page's items in reading order.</summary>
        public bool FixedPositioning { get; set; }

        internal override void Write(PagedView view, string fileName)
        {
            var fonts = new List<string>();
            var colors = new List<Color>();
            var body = new StringBuilder();
            for (int i = 0; i < view.Pages.Count; i++)
            {
                if (i > 0) body.Append("\\page\n");
                foreach (var item in Ordered(Canvas.PageItems(view.Pages[i])))
                {
                    var image = item.Value as RenderImage;
                    if (image != null)
                    {
                        byte[] png = Png(image.Image);
                        body.AppendFormat(CultureInfo.InvariantCulture, "{{\\pict\\pngblip\\picwgoal{0}\\pichgoal{1} ",
                                          (int)(item.Key.Width * 20), (int)(item.Key.Height * 20));
                        foreach (byte b in png) body.Append(b.ToString("x2"));
                        body.Append("}\\par\n");
                        continue;
                    }
                    Style style = item.Value.Style;
                    int font = IndexOf(fonts, style.FontName);
                    int color = IndexOf(colors, style.TextColor) + 1;
                    body.AppendFormat(CultureInfo.InvariantCulture, "\\pard{0}\\plain\\f{1}\\fs{2}\\cf{3}{4}{5}{6}{7} ",
                                      style.TextAlignHorz == AlignHorzEnum.Right ? "\\qr" : style.TextAlignHorz == AlignHorzEnum.Center ? "\\qc" : "",
                                      font, (int)Math.Round(style.FontSize * 2), color,
                                      style.FontBold ? "\\b" : "", style.FontItalic ? "\\i" : "",
                                      style.FontUnderline ? "\\ul" : "", style.FontStrikeout ? "\\strike" : "");
                    body.Append(Escape(item.Value.PlainText)).Append("\\par\n");
                }
                Progress(i + 1, view.Pages.Count);
            }
            var rtf = new StringBuilder("{\\rtf1\\ansi\\deff0\n{\\fonttbl");
            for (int f = 0; f < fonts.Count; f++) rtf.AppendFormat("{{\\f{0} {1};}}", f, fonts[f]);
            rtf.Append("}\n{\\colortbl;");
            foreach (Color c in colors) rtf.AppendFormat("\\red{0}\\green{1}\\blue{2};", c.R, c.G, c.B);
            rtf.Append("}\n").Append(body).Append("}");
            File.WriteAllText(fileName, rtf.ToString(), Encoding.ASCII);
        }

        private static int IndexOf<T>(List<T> list, T value)
        {
            int index = list.IndexOf(value);
            if (index >= 0) return index;
            list.Add(value);
            return list.Count - 1;
        }

        private static string Escape(string text)
        {
            var sb = new StringBuilder();
            foreach (char ch in text)
            {
                if (ch == '\\' || ch == '{' || ch == '}') sb.Append('\\').Append(ch);
                else if (ch == '\n') sb.Append("\\line ");
                else if (ch == '\r') continue;
                else if (ch == '\t') sb.Append("\\tab ");
                else if (ch > 127) sb.Append("\\u").Append((int)(short)ch).Append('?');
                else sb.Append(ch);
            }
            return sb.ToString();
        }

        internal static IEnumerable<KeyValuePair<RectangleF, RenderObject>> Ordered(List<KeyValuePair<RectangleF, RenderObject>> items)
        {
            return items.OrderBy(i => Math.Round(i.Key.Y)).ThenBy(i => i.Key.X);
        }
    }

    /// <summary>Writes the pages as one HTML file; each item stands at its place on its page.</summary>
    public class HtmlExporter : Exporter
    {
        internal override void Write(PagedView view, string fileName)
        {
            var html = new StringBuilder("<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title>")
                .Append(System.Net.WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(fileName)))
                .Append("</title></head>\n<body style=\"background:#888\">\n");
            for (int i = 0; i < view.Pages.Count; i++)
            {
                C1Page page = view.Pages[i];
                SizeF size = PagedView.PageSize(page);
                html.AppendFormat(CultureInfo.InvariantCulture,
                    "<div style=\"position:relative;width:{0}pt;height:{1}pt;margin:8pt auto;background:#fff;overflow:hidden\">\n",
                    size.Width, size.Height);
                foreach (var item in RtfExporter.Ordered(Canvas.PageItems(page)))
                {
                    RectangleF r = item.Key;
                    string place = string.Format(CultureInfo.InvariantCulture,
                        "position:absolute;left:{0}pt;top:{1}pt;width:{2}pt;height:{3}pt;", r.X, r.Y, r.Width, r.Height);
                    var image = item.Value as RenderImage;
                    if (image != null)
                    {
                        html.Append("<img style=\"").Append(place).Append("\" src=\"data:image/png;base64,")
                            .Append(Convert.ToBase64String(Png(image.Image))).Append("\">\n");
                        continue;
                    }
                    Style s = item.Value.Style;
                    html.AppendFormat(CultureInfo.InvariantCulture,
                        "<div style=\"{0}overflow:hidden;white-space:pre-wrap;font-family:'{1}';font-size:{2}pt;color:#{3:x2}{4:x2}{5:x2};text-align:{6};{7}{8}{9}\">",
                        place, s.FontName, s.FontSize, s.TextColor.R, s.TextColor.G, s.TextColor.B,
                        s.TextAlignHorz == AlignHorzEnum.Right ? "right" : s.TextAlignHorz == AlignHorzEnum.Center ? "center" : "left",
                        s.FontBold ? "font-weight:bold;" : "", s.FontItalic ? "font-style:italic;" : "",
                        s.FontUnderline ? "text-decoration:underline;" : s.FontStrikeout ? "text-decoration:line-through;" : "");
                    html.Append(System.Net.WebUtility.HtmlEncode(item.Value.PlainText)).Append("</div>\n");
                }
                html.Append("</div>\n");
                Progress(i + 1, view.Pages.Count);
            }
            html.Append("</body></html>\n");
            File.WriteAllText(fileName, html.ToString(), new UTF8Encoding(false));
        }
    }

    public abstract class ExportProvider
    {
        public abstract Exporter NewExporter();
    }

    public class PdfExportProvider : ExportProvider
    {
        public override Exporter NewExporter() { return new PdfExporter(); }
    }

    public class RtfExportProvider : ExportProvider
    {
        public override Exporter NewExporter() { return new RtfExporter(); }
    }

    public class HtmlExportProvider : ExportProvider
    {
        public override Exporter NewExporter() { return new HtmlExporter(); }
    }

    /// <summary>The export formats there are.</summary>
    public static class ExportProviders
    {
        public static readonly PdfExportProvider PdfExportProvider = new PdfExportProvider();
        public static readonly RtfExportProvider RtfExportProvider = new RtfExportProvider();
        public static readonly HtmlExportProvider HtmlExportProvider = new HtmlExportProvider();
    }

    /// <summary>Draws a page with PDFsharp; lengths are points.</summary>
    internal sealed class PdfCanvas : ICanvas
    {
        private readonly XGraphics _gfx;

        public PdfCanvas(XGraphics gfx) { _gfx = gfx; }

        public void DrawText(string line, Style style, float x, float y, float width)
        {
            var fs = XFontStyleEx.Regular;
            if (style.FontBold) fs |= XFontStyleEx.Bold;
            if (style.FontItalic) fs |= XFontStyleEx.Italic;
            if (style.FontUnderline) fs |= XFontStyleEx.Underline;
            if (style.FontStrikeout) fs |= XFontStyleEx.Strikeout;
            var font = new XFont(style.FontName, style.FontSize, fs);
            XStringFormat format = style.TextAlignHorz == AlignHorzEnum.Right ? XStringFormats.TopRight
                                 : style.TextAlignHorz == AlignHorzEnum.Center ? XStringFormats.TopCenter
                                 : XStringFormats.TopLeft;
            _gfx.DrawString(line, font, new XSolidBrush(XColor.FromArgb(style.TextColor.ToArgb())),
                            new XRect(x, y, width, Layout.LineHeight(style)), format);
        }

        public void DrawImage(Image image, RectangleF rect)
        {
            var stream = new MemoryStream(Exporter.Png(image));
            XImage ximage = XImage.FromStream(stream);
            _gfx.DrawImage(ximage, rect.X, rect.Y, rect.Width, rect.Height);
        }

        public void DrawRectangle(RectangleF rect, float lineWidth, Color lineColor, Color fill)
        {
            XBrush brush = fill.A != 0 ? new XSolidBrush(XColor.FromArgb(fill.ToArgb())) : null;
            var pen = new XPen(XColor.FromArgb(lineColor.ToArgb()), lineWidth);
            if (brush != null) _gfx.DrawRectangle(pen, brush, rect.X, rect.Y, rect.Width, rect.Height);
            else _gfx.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height);
        }

        public void DrawLine(PointF from, PointF to, float lineWidth, Color color)
        {
            _gfx.DrawLine(new XPen(XColor.FromArgb(color.ToArgb()), lineWidth), from.X, from.Y, to.X, to.Y);
        }
    }

    /// <summary>Finds TrueType files for PDFsharp in the machine's font folders; a family that
    /// is not there is replaced by a like one (sans, serif or mono).</summary>
    internal sealed class FontFiles : IFontResolver
    {
        private static readonly object Lock = new object();
        private readonly Dictionary<string, string> _files = new Dictionary<string, string>();

        public static void Install()
        {
            lock (Lock)
            {
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new FontFiles();
            }
        }

        private FontFiles()
        {
            var folders = new List<string> { Environment.GetFolderPath(Environment.SpecialFolder.Fonts),
                                             "/usr/share/fonts", "/usr/local/share/fonts",
                                             Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".fonts") };
            foreach (string folder in folders.Where(f => !string.IsNullOrEmpty(f) && Directory.Exists(f)))
                foreach (string file in Directory.GetFiles(folder, "*.*", SearchOption.AllDirectories))
                {
                    string ext = Path.GetExtension(file).ToLowerInvariant();
                    if (ext != ".ttf" && ext != ".otf") continue;
                    string key = Key(Path.GetFileNameWithoutExtension(file));
                    if (!_files.ContainsKey(key)) _files.Add(key, file);
                }
        }

        private static string Key(string name)
        {
            return new string(name.ToLowerInvariant().Where(char.IsLetterOrDigit).ToArray());
        }

        public FontResolverInfo ResolveTypeface(string familyName, bool bold, bool italic)
        {
            string family = Key(familyName);
            var families = new List<string> { family };
            if (family.Contains("times") || family.Contains("serif") && !family.Contains("sans") || family.Contains("georgia") || family.Contains("garamond"))
                families.AddRange(new[] { "liberationserif", "dejavuserif", "freeserif" });
            else if (family.Contains("courier") || family.Contains("mono") || family.Contains("consol"))
                families.AddRange(new[] { "liberationmono", "dejavusansmono", "freemono" });
            families.AddRange(new[] { "arial", "liberationsans", "dejavusans", "freesans" });

            string[] styled = bold && italic ? new[] { "bolditalic", "boldoblique", "bi", "z" }
                            : bold ? new[] { "bold", "bd", "b" }
                            : italic ? new[] { "italic", "oblique", "i" }
                            : new[] { "", "regular", "book" };
            foreach (string f in families)
                foreach (string suffix in styled)
                    if (_files.ContainsKey(f + suffix)) return new FontResolverInfo(_files[f + suffix]);
            // the family without the style: PDFsharp imitates bold and italic
            foreach (string f in families)
                foreach (string suffix in new[] { "", "regular", "book" })
                    if (_files.ContainsKey(f + suffix)) return new FontResolverInfo(_files[f + suffix], bold, italic);
            if (_files.Count > 0) return new FontResolverInfo(_files.Values.First(), bold, italic);
            return null;
        }

        public byte[] GetFont(string faceName)
        {
            return File.ReadAllBytes(faceName);
        }
    }
}
