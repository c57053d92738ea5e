// Stand-in for the ComponentOne Excel library (C1.C1Excel): reading and writing the workbook
// files. .xls and .xlsx go through NPOI; CSV is plain text of the first sheet.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace C1.C1Excel
{
    internal static class NpoiFile
    {
        private const double PixelsPerChar = 7.0; // width of one character of the default font

        // ---------------------------------------------------------------- save

        public static void Save(C1XLBook book, string fileName, FileFormat format)
        {
            if (format == FileFormat.Csv)
            {
                SaveCsv(book, fileName);
                return;
            }
            IWorkbook wb = format == FileFormat.Biff8 ? (IWorkbook)new HSSFWorkbook() : new XSSFWorkbook();
            var writer = new Writer(wb, book);
            writer.Write();
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                wb.Write(fs);
        }

        private sealed class Writer
        {
            private readonly IWorkbook _wb;
            private readonly C1XLBook _book;
            private readonly Dictionary<string, ICellStyle> _styles = new Dictionary<string, ICellStyle>();
            private readonly Dictionary<string, IFont> _fonts = new Dictionary<string, IFont>();
            private ICellStyle _dateStyle;
            private readonly List<ICell> _formulaCells = new List<ICell>();

            public Writer(IWorkbook wb, C1XLBook book) { _wb = wb; _book = book; }

            public void Write()
            {
                IFont defaultFont = _wb.GetFontAt(0);
                defaultFont.FontName = _book.DefaultFont.Name;
                defaultFont.FontHeightInPoints = _book.DefaultFont.SizeInPoints;

                // the sheets first and then the names, so that a formula can use both
                foreach (XLSheet sheet in _book.Sheets)
                    _wb.CreateSheet(sheet.Name);
                foreach (XLNamedRange range in _book.NamedRanges)
                {
                    IName name = _wb.CreateName();
                    name.NameName = range.Name;
                    var parts = new List<string>();
                    foreach (XLCellRange r in range.CellRanges)
                    {
                        XLSheet sheet = r.Sheet ?? _book.Sheets[0];
                        var area = new AreaReference(new CellReference(r.RowFrom, r.ColumnFrom, true, true),
                                                     new CellReference(r.RowTo, r.ColumnTo, true, true),
                                                     _wb is HSSFWorkbook ? SpreadsheetVersion.EXCEL97 : SpreadsheetVersion.EXCEL2007);
                        parts.Add("'" + sheet.Name.Replace("'", "''") + "'!" + area.FormatAsString());
                    }
                    name.RefersToFormula = string.Join(",", parts);
                }
                for (int i = 0; i < _book.Sheets.Count; i++)
                    WriteSheet(_book.Sheets[i], _wb.GetSheetAt(i));
                // formulas get their values now, so a reader that does not calculate sees them too
                IFormulaEvaluator evaluator = _wb.GetCreationHelper().CreateFormulaEvaluator();
                foreach (ICell cell in _formulaCells)
                {
                    try
                    {
                        evaluator.EvaluateFormulaCell(cell);
                    }
                    catch (Exception)
                    {
                        // a function NPOI can't calculate: Excel calculates it on opening
                    }
                }
            }

            private void WriteSheet(XLSheet sheet, ISheet s)
            {
                s.DefaultRowHeight = (short)Math.Max(1, sheet.DefaultRowHeight);
                s.DefaultColumnWidth = Math.Max(1, (int)Math.Round(C1XLBook.TwipsToPixels(sheet.DefaultColumnWidth) / PixelsPerChar));

                for (int r = 0; r < sheet.Rows.Count; r++)
                {
                    XLRow row = sheet.Rows[r];
                    if (row.Height < 0 && row.Visible && row.Style == null) continue;
                    IRow irow = s.GetRow(r) ?? s.CreateRow(r);
                    if (row.Height >= 0) irow.Height = (short)Math.Min(row.Height, short.MaxValue);
                    if (!row.Visible) irow.ZeroHeight = true;
                    if (row.Style != null) irow.RowStyle = StyleOf(row.Style);
                }
                for (int c = 0; c < sheet.Columns.Count; c++)
                {
                    XLColumn col = sheet.Columns[c];
                    if (col.Width >= 0)
                        s.SetColumnWidth(c, Math.Min(255 * 256, (int)Math.Round(C1XLBook.TwipsToPixels(col.Width) / PixelsPerChar * 256)));
                    if (!col.Visible) s.SetColumnHidden(c, true);
                    if (col.Style != null) s.SetDefaultColumnStyle(c, StyleOf(col.Style));
                }
                foreach (KeyValuePair<long, XLCell> entry in sheet.Cells)
                {
                    int r = (int)(entry.Key >> 32), c = (int)(entry.Key & 0xffffffff);
                    IRow irow = s.GetRow(r) ?? s.CreateRow(r);
                    ICell cell = irow.CreateCell(c);
                    WriteCell(cell, entry.Value);
                }
                s.ForceFormulaRecalculation = true;
                if (sheet.Locked) s.ProtectSheet(string.Empty);
            }

            private void WriteCell(ICell cell, XLCell xl)
            {
                if (xl.Style != null) cell.CellStyle = StyleOf(xl.Style);
                object value = xl.Value;
                if (value is DateTime)
                {
                    cell.SetCellValue((DateTime)value);
                    if (xl.Style == null || string.IsNullOrEmpty(xl.Style.Format)) cell.CellStyle = DateStyle();
                }
                else if (value is bool) cell.SetCellValue((bool)value);
                else if (value is string)
                {
                    // an empty text is an empty cell, as in Excel
                    if (((string)value).Length > 0) cell.SetCellValue((string)value);
                }
                else if (value is IConvertible && value != null && !(value is char) && !(value is DBNull))
                    cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                else if (value != null && !(value is DBNull)) cell.SetCellValue(value.ToString());

                if (!string.IsNullOrEmpty(xl.Formula))
                {
                    string formula = xl.Formula.Trim().TrimStart('=');
                    try
                    {
                        cell.SetCellFormula(formula);
                        _formulaCells.Add(cell);
                    }
                    catch (Exception)
                    {
                        // a formula that Excel can't read is kept as its text
                        cell.SetCellValue("=" + formula);
                    }
                }
            }

            private ICellStyle DateStyle()
            {
                if (_dateStyle == null)
                {
                    _dateStyle = _wb.CreateCellStyle();
                    _dateStyle.DataFormat = _wb.CreateDataFormat().GetFormat(
                        XLStyle.FormatDotNetToXL(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
                return _dateStyle;
            }

            private ICellStyle StyleOf(XLStyle style)
            {
                string key = style.Signature();
                ICellStyle cs;
                if (_styles.TryGetValue(key, out cs)) return cs;
                cs = _wb.CreateCellStyle();
                if (style.Font != null || style.ForeColor != Color.Transparent) cs.SetFont(FontOf(style));
                if (style.BackColor != Color.Transparent)
                {
                    cs.FillPattern = FillPattern.SolidForeground;
                    SetFillColor(cs, style.BackColor);
                }
                if (style.Rotation != 0) cs.Rotation = (short)(style.Rotation <= 90 ? style.Rotation : 90 - style.Rotation);
                if (!string.IsNullOrEmpty(style.Format)) cs.DataFormat = _wb.CreateDataFormat().GetFormat(style.Format);
                cs.Alignment = style.AlignHorz == XLAlignHorzEnum.Left ? HorizontalAlignment.Left
                             : style.AlignHorz == XLAlignHorzEnum.Center ? HorizontalAlignment.Center
                             : style.AlignHorz == XLAlignHorzEnum.Right ? HorizontalAlignment.Right
                             : HorizontalAlignment.General;
                cs.VerticalAlignment = style.AlignVert == XLAlignVertEnum.Top ? VerticalAlignment.Top
                                     : style.AlignVert == XLAlignVertEnum.Center ? VerticalAlignment.Center
                                     : VerticalAlignment.Bottom;
                cs.WrapText = style.WordWrap;
                cs.IsLocked = style.Locked;
                cs.BorderLeft = Border(style.BorderLeft);
                cs.BorderRight = Border(style.BorderRight);
                cs.BorderTop = Border(style.BorderTop);
                cs.BorderBottom = Border(style.BorderBottom);
                _styles.Add(key, cs);
                return cs;
            }

            private IFont FontOf(XLStyle style)
            {
                Font f = style.Font ?? _book.DefaultFont;
                string key = f.Name + "/" + f.SizeInPoints + "/" + (int)f.Style + "/" + style.ForeColor.ToArgb();
                IFont font;
                if (_fonts.TryGetValue(key, out font)) return font;
                font = _wb.CreateFont();
                font.FontName = f.Name;
                font.FontHeightInPoints = f.SizeInPoints;
                font.IsBold = f.Bold;
                font.IsItalic = f.Italic;
                font.IsStrikeout = f.Strikeout;
                if (f.Underline) font.Underline = FontUnderlineType.Single;
                if (style.ForeColor != Color.Transparent)
                {
                    var xf = font as XSSFFont;
                    if (xf != null) xf.SetColor(new XSSFColor(new byte[] { style.ForeColor.R, style.ForeColor.G, style.ForeColor.B }));
                    else font.Color = PaletteIndex(style.ForeColor);
                }
                _fonts.Add(key, font);
                return font;
            }

            private void SetFillColor(ICellStyle cs, Color color)
            {
                var xcs = cs as XSSFCellStyle;
                if (xcs != null) xcs.SetFillForegroundColor(new XSSFColor(new byte[] { color.R, color.G, color.B }));
                else cs.FillForegroundColor = PaletteIndex(color);
            }

            private short PaletteIndex(Color color)
            {
                HSSFColor similar = ((HSSFWorkbook)_wb).GetCustomPalette().FindSimilarColor(color.R, color.G, color.B);
                return similar != null ? similar.Indexed : HSSFColor.Automatic.Index;
            }
        }

        private static BorderStyle Border(XLLineStyleEnum line)
        {
            switch (line)
            {
                case XLLineStyleEnum.Thin: return BorderStyle.Thin;
                case XLLineStyleEnum.Dashed: return BorderStyle.Dashed;
                case XLLineStyleEnum.Dotted: return BorderStyle.Dotted;
                case XLLineStyleEnum.Thick: return BorderStyle.Thick;
                case XLLineStyleEnum.Double: return BorderStyle.Double;
                case XLLineStyleEnum.Hair: return BorderStyle.Hair;
                default: return BorderStyle.None;
            }
        }

        private static XLLineStyleEnum Line(BorderStyle border)
        {
            switch (border)
            {
                case BorderStyle.None: return XLLineStyleEnum.None;
                case BorderStyle.Dashed:
                case BorderStyle.MediumDashed: return XLLineStyleEnum.Dashed;
                case BorderStyle.Dotted: return XLLineStyleEnum.Dotted;
                case BorderStyle.Thick:
                case BorderStyle.Medium: return XLLineStyleEnum.Thick;
                case BorderStyle.Double: return XLLineStyleEnum.Double;
                case BorderStyle.Hair: return XLLineStyleEnum.Hair;
                default: return XLLineStyleEnum.Thin;
            }
        }

        private static void SaveCsv(C1XLBook book, string fileName)
        {
            XLSheet sheet = book.Sheets[0];
            string sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            var sb = new StringBuilder();
            for (int r = 0; r < sheet.Rows.Count; r++)
            {
                for (int c = 0; c < sheet.Columns.Count; c++)
                {
                    if (c > 0) sb.Append(sep);
                    XLCell cell = sheet.GetCell(r, c);
                    if (cell == null) continue;
                    string text = !string.IsNullOrEmpty(cell.Formula) ? "=" + cell.Formula
                                : Convert.ToString(cell.Value, CultureInfo.CurrentCulture) ?? "";
                    if (text.Contains(sep) || text.Contains("\"") || text.Contains("\n"))
                        text = "\"" + text.Replace("\"", "\"\"") + "\"";
                    sb.Append(text);
                }
                sb.Append("\r\n");
            }
            File.WriteAllText(fileName, sb.ToString(), Encoding.UTF8);
        }

        // ---------------------------------------------------------------- load

        public static void Load(C1XLBook book, string fileName, FileFormat format)
        {
            if (format == FileFormat.Csv)
            {
                LoadCsv(book, fileName);
                return;
            }
            IWorkbook wb;
            using (var fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                wb = WorkbookFactory.Create(fs);
            new Reader(wb, book).Read();
        }

        private sealed class Reader
        {
            private readonly IWorkbook _wb;
            private readonly C1XLBook _book;
            private readonly Dictionary<short, XLStyle> _styles = new Dictionary<short, XLStyle>();

            public Reader(IWorkbook wb, C1XLBook book) { _wb = wb; _book = book; }

            public void Read()
            {
                IFont defaultFont = _wb.GetFontAt(0);
                _book.DefaultFont = new Font(defaultFont.FontName, (float)defaultFont.FontHeightInPoints);
                for (int i = 0; i < _wb.NumberOfSheets; i++)
                    ReadSheet(_wb.GetSheetAt(i));
                for (int i = 0; i < _wb.NumberOfNames; i++)
                {
                    IName name = _wb.GetNameAt(i);
                    if (name.IsFunctionName || string.IsNullOrEmpty(name.RefersToFormula)) continue;
                    var ranges = new List<XLCellRange>();
                    try
                    {
                        foreach (string part in name.RefersToFormula.Split(','))
                        {
                            var area = new AreaReference(part, _wb is HSSFWorkbook ? SpreadsheetVersion.EXCEL97 : SpreadsheetVersion.EXCEL2007);
                            CellReference first = area.FirstCell, last = area.LastCell;
                            var range = new XLCellRange(_book.Sheets.Find(first.SheetName ?? name.SheetName),
                                                        first.Row, last.Row, first.Col, last.Col);
                            range.RangeType = ranges.Count == 0 ? XLRangeType.Normal : XLRangeType.Union;
                            ranges.Add(range);
                        }
                    }
                    catch (Exception)
                    {
                        continue; // a name for a constant or a formula is not a cell range
                    }
                    if (_book.NamedRanges[name.NameName] == null)
                        _book.NamedRanges.Add(name.NameName, ranges.ToArray());
                }
            }

            private void ReadSheet(ISheet s)
            {
                XLSheet sheet = _book.Sheets.Add(s.SheetName);
                sheet.DefaultRowHeight = s.DefaultRowHeight;
                sheet.DefaultColumnWidth = C1XLBook.PixelsToTwips(s.DefaultColumnWidth * PixelsPerChar);
                sheet.Locked = s.Protect;
                int lastCol = -1;
                for (int r = s.FirstRowNum; r <= s.LastRowNum; r++)
                {
                    IRow irow = s.GetRow(r);
                    if (irow == null) continue;
                    XLRow row = sheet.Rows[r];
                    if (irow.IsFormatted && irow.RowStyle != null) row.Style = StyleOf(irow.RowStyle);
                    if (irow.Height != s.DefaultRowHeight) row.Height = irow.Height;
                    row.Visible = !irow.ZeroHeight;
                    for (int c = Math.Max(0, (int)irow.FirstCellNum); c < irow.LastCellNum; c++)
                    {
                        ICell cell = irow.GetCell(c);
                        if (cell == null) continue;
                        ReadCell(sheet[r, c], cell);
                        lastCol = Math.Max(lastCol, c);
                    }
                }
                // columns past the last cell count when they are hidden, sized or styled
                for (int c = 0; c <= Math.Max(lastCol, 255); c++)
                {
                    double width = s.GetColumnWidth(c);
                    bool sized = width != s.DefaultColumnWidth * 256;
                    ICellStyle colStyle = s.GetColumnStyle(c);
                    bool styled = colStyle != null && colStyle.Index != 0;
                    if (c > lastCol && !sized && !styled && !s.IsColumnHidden(c)) continue;
                    XLColumn col = sheet.Columns[c];
                    if (sized) col.Width = C1XLBook.PixelsToTwips(width / 256.0 * PixelsPerChar);
                    col.Visible = !s.IsColumnHidden(c);
                    if (styled) col.Style = StyleOf(colStyle);
                }
            }

            private void ReadCell(XLCell xl, ICell cell)
            {
                if (cell.CellStyle != null && cell.CellStyle.Index != 0) xl.Style = StyleOf(cell.CellStyle);
                CellType type = cell.CellType;
                if (type == CellType.Formula)
                {
                    xl.Formula = cell.CellFormula;
                    type = cell.CachedFormulaResultType;
                }
                switch (type)
                {
                    case CellType.Numeric:
                        xl.Value = DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue : cell.NumericCellValue;
                        break;
                    case CellType.String:
                        xl.Value = cell.StringCellValue;
                        break;
                    case CellType.Boolean:
                        xl.Value = cell.BooleanCellValue;
                        break;
                }
            }

            private XLStyle StyleOf(ICellStyle cs)
            {
                XLStyle style;
                if (_styles.TryGetValue(cs.Index, out style)) return style;
                style = new XLStyle(_book);
                IFont font = cs.GetFont(_wb);
                var fs = FontStyle.Regular;
                if (font.IsBold) fs |= FontStyle.Bold;
                if (font.IsItalic) fs |= FontStyle.Italic;
                if (font.IsStrikeout) fs |= FontStyle.Strikeout;
                if (font.Underline != FontUnderlineType.None) fs |= FontStyle.Underline;
                style.Font = new Font(font.FontName, (float)font.FontHeightInPoints, fs);
                var xf = font as XSSFFont;
                byte[] rgb = xf != null && xf.GetXSSFColor() != null ? xf.GetXSSFColor().RGB : null;
                if (rgb != null) style.ForeColor = Color.FromArgb(rgb[0], rgb[1], rgb[2]);
                else if (xf == null && font.Color != HSSFColor.Automatic.Index) style.ForeColor = PaletteColor(font.Color);
                if (cs.FillPattern == FillPattern.SolidForeground)
                {
                    var xcs = cs as XSSFCellStyle;
                    rgb = xcs != null && xcs.FillForegroundXSSFColor != null ? xcs.FillForegroundXSSFColor.RGB : null;
                    if (rgb != null) style.BackColor = Color.FromArgb(rgb[0], rgb[1], rgb[2]);
                    else if (xcs == null) style.BackColor = PaletteColor(cs.FillForegroundColor);
                }
                int rotation = cs.Rotation;
                style.Rotation = rotation < 0 ? 90 - rotation : rotation;
                string format = cs.GetDataFormatString();
                style.Format = string.Equals(format, "General", StringComparison.OrdinalIgnoreCase) ? string.Empty : format ?? string.Empty;
                style.AlignHorz = cs.Alignment == HorizontalAlignment.Left ? XLAlignHorzEnum.Left
                                : cs.Alignment == HorizontalAlignment.Center ? XLAlignHorzEnum.Center
                                : cs.Alignment == HorizontalAlignment.Right ? XLAlignHorzEnum.Right
                                : XLAlignHorzEnum.General;
                style.AlignVert = cs.VerticalAlignment == VerticalAlignment.Top ? XLAlignVertEnum.Top
                                : cs.VerticalAlignment == VerticalAlignment.Center ? XLAlignVertEnum.Center
                                : XLAlignVertEnum.Bottom;
                style.WordWrap = cs.WrapText;
                style.Locked = cs.IsLocked;
                style.BorderLeft = Line(cs.BorderLeft);
                style.BorderRight = Line(cs.BorderRight);
                style.BorderTop = Line(cs.BorderTop);
                style.BorderBottom = Line(cs.BorderBottom);
                _styles.Add(cs.Index, style);
                return style;
            }

            private Color PaletteColor(short index)
            {
                var hwb = _wb as HSSFWorkbook;
                HSSFColor color = hwb != null ? hwb.GetCustomPalette().GetColor(index) : null;
                if (color == null) return Color.Transparent;
                byte[] rgb = color.RGB;
                return Color.FromArgb(rgb[0], rgb[1], rgb[2]);
            }
        }

        private static void LoadCsv(C1XLBook book, string fileName)
        {
            XLSheet sheet = book.Sheets.Add(Path.GetFileNameWithoutExtension(fileName));
            string sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            string[] lines = File.ReadAllLines(fileName, Encoding.UTF8);
            for (int r = 0; r < lines.Length; r++)
            {
                List<string> fields = SplitCsv(lines[r], sep);
                for (int c = 0; c < fields.Count; c++)
                {
                    string text = fields[c];
                    if (text.Length == 0) continue;
                    XLCell cell = sheet[r, c];
                    double number;
                    if (text.StartsWith("=")) cell.Formula = text.Substring(1);
                    else if (double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out number)) cell.Value = number;
                    else cell.Value = text;
                }
            }
        }

        private static List<string> SplitCsv(string line, string sep)
        {
            var fields = new List<string>();
            var sb = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char ch = line[i];
                if (quoted)
                {
                    if (ch == '"' && i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i++; }
                    else if (ch == '"') quoted = false;
                    else sb.Append(ch);
                }
                else if (ch == '"') quoted = true;
                else if (string.CompareOrdinal(line, i, sep, 0, sep.Length) == 0)
                {
                    fields.Add(sb.ToString());
                    sb.Clear();
                    i += sep.Length - 1;
                }
                else sb.Append(ch);
            }
            fields.Add(sb.ToString());
            return fields;
        }
    }
}
