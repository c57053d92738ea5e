// Stand-in for the spreadsheet program's automation server (ProgId Excel.Application), with the
// members the suite calls late-bound: open, add and save workbooks; pick, select, rename and delete
// worksheets; select cells, find values, move to the end of a region, insert rows, read and write
// values (one cell or a 2-D array), constants and R1C1 formulas (computed when read), bold and number
// formats, fit column widths; and read a row's outline level and hidden state. The workbooks are real
// .xls/.xlsx files, read and written through NPOI.
namespace Excel
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using NPOI.SS.UserModel;
    using NPOI.SS.Util;
    using NPOI.XSSF.UserModel;

    [ProgId("Excel.Application"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class ApplicationStandIn
    {
        public ApplicationStandIn()
        {
            Workbooks = new Workbooks(this);
        }

        public Workbooks Workbooks { get; }

        public bool DisplayAlerts { get; set; } = true;

        public Workbook ActiveWorkbook { get; internal set; }

        /// <summary>
        /// The cell that Range.Select chose last.
        /// </summary>
        public Range ActiveCell { get; internal set; }

        /// <summary>
        /// Closes every open workbook.
        /// </summary>
        public void Quit()
        {
            foreach (Workbook workbook in Workbooks.Open_.ToArray()) workbook.Close();
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly ApplicationStandIn application;
        internal readonly List<Workbook> Open_ = new List<Workbook>();
        private int added;

        internal Workbooks(ApplicationStandIn application)
        {
            this.application = application;
        }

        public int Count => Open_.Count;

        public Workbook Open(string Filename)
        {
            IWorkbook book;
            using (var stream = new FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                book = WorkbookFactory.Create(stream);
            }
            return Opened(new Workbook(application, book, Filename));
        }

        /// <summary>
        /// A new workbook (.xlsx) with three empty worksheets, not yet saved.
        /// </summary>
        public Workbook Add(object Template = null)
        {
            var book = new XSSFWorkbook();
            for (int i = 1; i <= 3; i++) book.CreateSheet("Tabelle" + i);
            return Opened(new Workbook(application, book, "Mappe" + ++added));
        }

        private Workbook Opened(Workbook workbook)
        {
            Open_.Add(workbook);
            application.ActiveWorkbook = workbook;
            return workbook;
        }

        public IEnumerator GetEnumerator() => Open_.GetEnumerator();
    }

    public class Workbook
    {
        private readonly ApplicationStandIn application;
        internal readonly IWorkbook Book;

        internal Workbook(ApplicationStandIn application, IWorkbook book, string fullName)
        {
            this.application = application;
            Book = book;
            FullName = fullName;
        }

        public string FullName { get; private set; }

        public string Name => Path.GetFileName(FullName);

        /// <summary>
        /// Without an index, all worksheets; with a name or a 1-based number, that worksheet.
        /// </summary>
        public object Worksheets(object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing)
            {
                var sheets = new List<Worksheet>();
                for (int i = 0; i < Book.NumberOfSheets; i++) sheets.Add(new Worksheet(application, this, Book.GetSheetAt(i)));
                return sheets;
            }
            ISheet sheet = Index is string name ? Book.GetSheet(name) : Book.GetSheetAt(Convert.ToInt32(Index) - 1);
            if (sheet == null) throw new COMException("Worksheet not found: " + Index);
            return new Worksheet(application, this, sheet);
        }

        /// <summary>
        /// Writes the workbook to its file; a new workbook needs SaveAs first.
        /// </summary>
        public void Save()
        {
            if (!Path.IsPathRooted(FullName)) throw new COMException("The workbook has no file yet: " + FullName);
            SaveAs(FullName);
        }

        public void SaveAs(string Filename)
        {
            using (var stream = new FileStream(Filename, FileMode.Create, FileAccess.Write))
            {
                Book.Write(stream, false);
            }
            FullName = Path.GetFullPath(Filename);
        }

        public void Close(object SaveChanges = null)
        {
            application.Workbooks.Open_.Remove(this);
            if (application.ActiveWorkbook == this)
            {
                int count = application.Workbooks.Open_.Count;
                application.ActiveWorkbook = count > 0 ? application.Workbooks.Open_[count - 1] : null;
            }
            Book.Close();
        }
    }

    public class Worksheet
    {
        private readonly ApplicationStandIn application;
        private readonly Workbook workbook;
        internal readonly ISheet Sheet;

        internal Worksheet(ApplicationStandIn application, Workbook workbook, ISheet sheet)
        {
            this.application = application;
            this.workbook = workbook;
            Sheet = sheet;
        }

        internal IWorkbook Book => workbook.Book;

        internal int LastRow => Book.SpreadsheetVersion.LastRowIndex;

        internal int LastColumn => Book.SpreadsheetVersion.LastColumnIndex;

        public string Name
        {
            get => Sheet.SheetName;
            set => Book.SetSheetName(Book.GetSheetIndex(Sheet), value);
        }

        /// <summary>
        /// The 1-based position of the worksheet in its workbook.
        /// </summary>
        public int Index => Book.GetSheetIndex(Sheet) + 1;

        /// <summary>
        /// Makes this the workbook's active worksheet.
        /// </summary>
        public void Select(object Replace = null)
        {
            Book.SetActiveSheet(Book.GetSheetIndex(Sheet));
        }

        /// <summary>
        /// Removes the worksheet; the last one of a workbook stays.
        /// </summary>
        public void Delete()
        {
            if (Book.NumberOfSheets == 1) throw new COMException("A workbook must contain at least one worksheet.");
            Book.RemoveSheetAt(Book.GetSheetIndex(Sheet));
        }

        /// <summary>
        /// All rows of a worksheet: Count is the number the file format allows.
        /// </summary>
        public Counted Rows => new Counted(LastRow + 1);

        /// <summary>
        /// The range from the first to the last row and column that hold cells.
        /// </summary>
        public Range UsedRange
        {
            get
            {
                int firstColumn = int.MaxValue, lastColumn = -1;
                for (int r = Sheet.FirstRowNum; r <= Sheet.LastRowNum; r++)
                {
                    IRow row = Sheet.GetRow(r);
                    if (row == null || row.LastCellNum <= 0) continue;
                    firstColumn = Math.Min(firstColumn, row.FirstCellNum);
                    lastColumn = Math.Max(lastColumn, row.LastCellNum - 1);
                }
                if (lastColumn < 0) return new Range(application, this, 0, 0, 0, 0);
                return new Range(application, this, Sheet.FirstRowNum, firstColumn, Sheet.LastRowNum, lastColumn);
            }
        }

        /// <summary>
        /// The cell at a 1-based row and column; without them, all cells of the worksheet.
        /// </summary>
        public Range Cells(object RowIndex = null, object ColumnIndex = null)
        {
            if (RowIndex == null || RowIndex is System.Reflection.Missing) return new Range(application, this, 0, 0, LastRow, LastColumn);
            int row = Convert.ToInt32(RowIndex) - 1, column = Convert.ToInt32(ColumnIndex) - 1;
            return new Range(application, this, row, column, row, column);
        }

        /// <summary>
        /// Whole columns: by letters such as "B" or "B:D", or by a 1-based number; without them, all.
        /// </summary>
        public Range Columns(object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing) return new Range(application, this, 0, 0, LastRow, LastColumn);
            string[] letters = Index is string text ? text.Replace("$", "").Split(':') : new[] { CellReference.ConvertNumToColString(Convert.ToInt32(Index) - 1) };
            int first = CellReference.ConvertColStringToIndex(letters[0]);
            int last = CellReference.ConvertColStringToIndex(letters[letters.Length - 1]);
            return new Range(application, this, 0, first, LastRow, last);
        }

        /// <summary>
        /// The cells of an A1 address such as "B5" or "B5:C7".
        /// </summary>
        public Range Range(string Cell1)
        {
            string[] corners = Cell1.Replace("$", "").Split(':');
            int[] first = Range_.Parse(corners[0]);
            int[] last = corners.Length > 1 ? Range_.Parse(corners[1]) : first;
            return new Range(application, this, first[0], first[1], last[0], last[1]);
        }
    }

    public class Range
    {
        private readonly ApplicationStandIn application;
        private readonly Worksheet worksheet;
        private readonly int firstRow, firstColumn, lastRow, lastColumn;

        internal Range(ApplicationStandIn application, Worksheet worksheet, int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            this.application = application;
            this.worksheet = worksheet;
            this.firstRow = firstRow;
            this.firstColumn = firstColumn;
            this.lastRow = lastRow;
            this.lastColumn = lastColumn;
        }

        private ISheet Sheet => worksheet.Sheet;

        /// <summary>
        /// The 1-based row and column of the first cell.
        /// </summary>
        public int Row => firstRow + 1;

        public int Column => firstColumn + 1;

        public Counted Rows => new Counted(lastRow - firstRow + 1);

        public Counted Columns => new Counted(lastColumn - firstColumn + 1);

        public Range EntireRow => new Range(application, worksheet, firstRow, 0, lastRow, worksheet.LastColumn);

        /// <summary>The row's outline level as the spreadsheet program counts it: 1 for a row in no group.</summary>
        public int OutlineLevel => (Sheet.GetRow(firstRow)?.OutlineLevel ?? 0) + 1;

        public bool Hidden => Sheet.GetRow(firstRow)?.ZeroHeight ?? false;

        private bool WholeColumns => firstRow == 0 && lastRow == worksheet.LastRow;

        public void Select()
        {
            application.ActiveCell = new Range(application, worksheet, firstRow, firstColumn, firstRow, firstColumn);
            Sheet.ActiveCell = new CellAddress(firstRow, firstColumn);
        }

        private ICell Cell(int row, int column, bool create)
        {
            IRow line = Sheet.GetRow(row) ?? (create ? Sheet.CreateRow(row) : null);
            return line?.GetCell(column) ?? (create ? line.CreateCell(column) : null);
        }

        /// <summary>
        /// The cells of the range that exist, row by row; for whole columns, those of the used rows.
        /// </summary>
        private IEnumerable<ICell> ExistingCells()
        {
            for (int r = Math.Max(firstRow, Sheet.FirstRowNum); r <= Math.Min(lastRow, Sheet.LastRowNum); r++)
            {
                IRow row = Sheet.GetRow(r);
                if (row == null) continue;
                for (int c = Math.Max(firstColumn, (int)row.FirstCellNum); c <= Math.Min(lastColumn, row.LastCellNum - 1); c++)
                {
                    ICell cell = row.GetCell(c);
                    if (cell != null) yield return cell;
                }
            }
        }

        /// <summary>
        /// One cell's value, a 2-D array (1-based) of the values of several; a formula's computed result.
        /// </summary>
        public object Value
        {
            get
            {
                if (firstRow == lastRow && firstColumn == lastColumn) return Read(Cell(firstRow, firstColumn, false));
                Array values = Array.CreateInstance(typeof(object), new[] { lastRow - firstRow + 1, lastColumn - firstColumn + 1 }, new[] { 1, 1 });
                for (int r = firstRow; r <= lastRow; r++)
                {
                    for (int c = firstColumn; c <= lastColumn; c++) values.SetValue(Read(Cell(r, c, false)), r - firstRow + 1, c - firstColumn + 1);
                }
                return values;
            }
            set
            {
                Array values = value as Array;
                for (int r = firstRow; r <= lastRow; r++)
                {
                    for (int c = firstColumn; c <= lastColumn; c++)
                    {
                        if (values == null || values.Rank != 2) Write(Cell(r, c, true), value);
                        else if (r - firstRow < values.GetLength(0) && c - firstColumn < values.GetLength(1))
                            Write(Cell(r, c, true), values.GetValue(values.GetLowerBound(0) + r - firstRow, values.GetLowerBound(1) + c - firstColumn));
                    }
                }
            }
        }

        private object Read(ICell cell)
        {
            if (cell == null) return null;
            CellType type = cell.CellType;
            if (type == CellType.Formula)
            {
                CellValue result = worksheet.Book.GetCreationHelper().CreateFormulaEvaluator().Evaluate(cell);
                switch (result.CellType)
                {
                    case CellType.Numeric: return result.NumberValue;
                    case CellType.String: return result.StringValue;
                    case CellType.Boolean: return result.BooleanValue;
                    default: return null;
                }
            }
            switch (type)
            {
                case CellType.Numeric: return DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue : cell.NumericCellValue;
                case CellType.String: return cell.StringCellValue == "" ? null : cell.StringCellValue;
                case CellType.Boolean: return cell.BooleanCellValue;
                default: return null;
            }
        }

        private static void Write(ICell cell, object value)
        {
            switch (value)
            {
                case null:
                case string text when text == "":
                    cell.SetBlank();
                    break;
                case string text:
                    cell.SetCellValue(text);
                    break;
                case bool flag:
                    cell.SetCellValue(flag);
                    break;
                case DateTime date:
                    cell.SetCellValue(date);
                    break;
                default:
                    cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                    break;
            }
        }

        /// <summary>
        /// The first cell's formula in R1C1 notation, or its constant value as text. Set: a text
        /// beginning with "=" is a formula in R1C1 notation for every cell of the range, any other a
        /// constant (a number where it reads as one).
        /// </summary>
        public string FormulaR1C1
        {
            get
            {
                ICell cell = Cell(firstRow, firstColumn, false);
                if (cell == null) return "";
                switch (cell.CellType)
                {
                    case CellType.Formula:
                        return "=" + Range_.ToR1C1(cell.CellFormula, firstRow, firstColumn);
                    case CellType.Numeric:
                        return cell.NumericCellValue.ToString("R", CultureInfo.InvariantCulture);
                    case CellType.String:
                        return cell.StringCellValue;
                    case CellType.Boolean:
                        return cell.BooleanCellValue ? "TRUE" : "FALSE";
                    default:
                        return "";
                }
            }
            set
            {
                for (int r = firstRow; r <= lastRow; r++)
                {
                    for (int c = firstColumn; c <= lastColumn; c++)
                    {
                        ICell cell = Cell(r, c, true);
                        if (value.StartsWith("=")) cell.SetCellFormula(Range_.FromR1C1(value.Substring(1), r, c));
                        else if (double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out double number)) cell.SetCellValue(number);
                        else Write(cell, value);
                    }
                }
                Sheet.ForceFormulaRecalculation = true;
            }
        }

        /// <summary>
        /// The first cell that holds the value given (as text, in part, any case), searched row by
        /// row after the range's first cell, which comes last; Nothing when none does.
        /// </summary>
        public Range Find(object What)
        {
            string text = Convert.ToString(What, CultureInfo.CurrentCulture);
            ICell firstMatch = null;
            foreach (ICell cell in ExistingCells())
            {
                string value = Convert.ToString(Read(cell), CultureInfo.CurrentCulture);
                if (value == null || value.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) < 0) continue;
                if (cell.RowIndex != firstRow || cell.ColumnIndex != firstColumn) return new Range(application, worksheet, cell.RowIndex, cell.ColumnIndex, cell.RowIndex, cell.ColumnIndex);
                firstMatch = cell;
            }
            return firstMatch == null ? null : new Range(application, worksheet, firstRow, firstColumn, firstRow, firstColumn);
        }

        /// <summary>
        /// The cell at the end of the region from the first cell in a direction (xlUp -4162, xlDown
        /// -4121, xlToLeft -4159, xlToRight -4161): the last filled cell before a blank one, or
        /// across blanks the next filled cell, or the sheet's edge.
        /// </summary>
        public Range End(int Direction)
        {
            int dr = Direction == -4162 ? -1 : Direction == -4121 ? 1 : 0;
            int dc = Direction == -4159 ? -1 : Direction == -4161 ? 1 : 0;
            if (dr == 0 && dc == 0) throw new COMException("Not a direction: " + Direction);
            int r = firstRow, c = firstColumn;
            bool Inside(int row, int column) => row >= 0 && column >= 0 && row <= worksheet.LastRow && column <= worksheet.LastColumn;
            bool Filled(int row, int column) => Read(Cell(row, column, false)) != null;
            if (Inside(r + dr, c + dc))
            {
                if (Filled(r, c) && Filled(r + dr, c + dc))
                {
                    while (Inside(r + dr, c + dc) && Filled(r + dr, c + dc)) { r += dr; c += dc; }
                }
                else
                {
                    do { r += dr; c += dc; } while (Inside(r + dr, c + dc) && !Filled(r, c));
                }
            }
            return new Range(application, worksheet, r, c, r, c);
        }

        /// <summary>
        /// Inserts as many rows as the range has above its first row (whole rows only).
        /// </summary>
        public void Insert()
        {
            if (firstColumn != 0 || lastColumn != worksheet.LastColumn) throw new COMException("Only whole rows are inserted.");
            if (firstRow <= Sheet.LastRowNum) Sheet.ShiftRows(firstRow, Sheet.LastRowNum, lastRow - firstRow + 1);
        }

        public Font Font => new Font(this);

        public string NumberFormat
        {
            get => Cell(firstRow, firstColumn, false)?.CellStyle.GetDataFormatString() ?? "General";
            set
            {
                short format = worksheet.Book.CreateDataFormat().GetFormat(value);
                Restyle(style => style.DataFormat = format);
            }
        }

        /// <summary>
        /// Gives each cell a copy of its style with the change; whole columns also get it as their
        /// default style.
        /// </summary>
        internal void Restyle(Action<ICellStyle> change)
        {
            IWorkbook book = worksheet.Book;
            var made = new Dictionary<short, ICellStyle>();
            ICellStyle Changed(ICellStyle old)
            {
                if (!made.TryGetValue(old.Index, out ICellStyle style))
                {
                    style = book.CreateCellStyle();
                    style.CloneStyleFrom(old);
                    change(style);
                    made[old.Index] = style;
                }
                return style;
            }
            if (WholeColumns)
            {
                // The column's default style is given to its cells as well: their own styles are taken first.
                var cells = ExistingCells().Select(cell => new KeyValuePair<ICell, ICellStyle>(cell, cell.CellStyle)).ToList();
                for (int c = firstColumn; c <= lastColumn && c <= UsedLastColumn(); c++) Sheet.SetDefaultColumnStyle(c, Changed(Sheet.GetColumnStyle(c) ?? book.GetCellStyleAt(0)));
                foreach (var cell in cells) cell.Key.CellStyle = Changed(cell.Value);
                return;
            }
            for (int r = firstRow; r <= lastRow; r++)
            {
                for (int c = firstColumn; c <= lastColumn; c++)
                {
                    ICell cell = Cell(r, c, true);
                    cell.CellStyle = Changed(cell.CellStyle);
                }
            }
        }

        /// <summary>
        /// A copy of the style's font, bold or not.
        /// </summary>
        internal IFont BoldFont(ICellStyle style, bool bold)
        {
            IFont old = style.GetFont(worksheet.Book);
            IFont font = worksheet.Book.CreateFont();
            font.FontName = old.FontName;
            font.FontHeight = old.FontHeight;
            font.IsItalic = old.IsItalic;
            font.IsStrikeout = old.IsStrikeout;
            font.Color = old.Color;
            font.TypeOffset = old.TypeOffset;
            font.Underline = old.Underline;
            font.Charset = old.Charset;
            font.IsBold = bold;
            return font;
        }

        private int UsedLastColumn()
        {
            int last = lastColumn == worksheet.LastColumn ? -1 : lastColumn;
            for (int r = Sheet.FirstRowNum; r <= Sheet.LastRowNum; r++) last = Math.Max(last, (Sheet.GetRow(r)?.LastCellNum ?? 0) - 1);
            return last;
        }

        /// <summary>
        /// Fits the width of the columns that hold cells to their contents.
        /// </summary>
        public void AutoFit()
        {
            for (int c = firstColumn; c <= Math.Min(lastColumn, UsedLastColumn()); c++) Sheet.AutoSizeColumn(c);
        }
    }

    public class Font
    {
        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        public bool Bold
        {
            set
            {
                range.Restyle(style => style.SetFont(range.BoldFont(style, value)));
            }
        }
    }

    public class Counted
    {
        internal Counted(int count)
        {
            Count = count;
        }

        public int Count { get; }
    }

    internal static class Range_
    {
        private static readonly Regex CellReference = new Regex(@"(?<![A-Za-z0-9_.])(\$?)([A-Z]{1,3})(\$?)(\d+)(?![\w(])");
        private static readonly Regex R1C1Reference = new Regex(@"(?<![A-Za-z0-9_.$])R(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?(?![A-Za-z0-9_(])");

        /// <summary>
        /// The 0-based row and column of an A1 cell address.
        /// </summary>
        internal static int[] Parse(string address)
        {
            Match match = Regex.Match(address.Trim().ToUpperInvariant(), @"^([A-Z]+)(\d+)$");
            if (!match.Success) throw new COMException("Not a cell address: " + address);
            return new[] { int.Parse(match.Groups[2].Value) - 1, ColumnNumber(match.Groups[1].Value) - 1 };
        }

        private static int ColumnNumber(string letters)
        {
            int number = 0;
            foreach (char letter in letters) number = number * 26 + letter - 'A' + 1;
            return number;
        }

        /// <summary>
        /// Rewrites the A1 references of a formula in R1C1 notation, as seen from the cell at the
        /// 0-based row and column: $-fixed parts absolute (R3C2), the others relative (R[1]C[-1]).
        /// </summary>
        internal static string ToR1C1(string formula, int row, int column)
        {
            return CellReference.Replace(formula, m =>
            {
                int r = int.Parse(m.Groups[4].Value), c = ColumnNumber(m.Groups[2].Value);
                string rows = m.Groups[3].Value == "$" ? "R" + r : (r - 1 == row ? "R" : "R[" + (r - 1 - row) + "]");
                string columns = m.Groups[1].Value == "$" ? "C" + c : (c - 1 == column ? "C" : "C[" + (c - 1 - column) + "]");
                return rows + columns;
            });
        }

        /// <summary>
        /// Rewrites the R1C1 references of a formula in A1 notation, as seen from the cell at the
        /// 0-based row and column: R3C2 gives $B$3, R[1]C[-1] the cell one row down and one column left.
        /// </summary>
        internal static string FromR1C1(string formula, int row, int column)
        {
            return R1C1Reference.Replace(formula, m =>
            {
                string Part(string text, int here, Func<int, string> name, string fixedMark)
                {
                    if (text == "") return name(here);
                    if (text.StartsWith("[")) return name(here + int.Parse(text.Trim('[', ']')));
                    return fixedMark + name(int.Parse(text) - 1);
                }
                string columns = Part(m.Groups[2].Value, column, NPOI.SS.Util.CellReference.ConvertNumToColString, "$");
                string rows = Part(m.Groups[1].Value, row, r => (r + 1).ToString(CultureInfo.InvariantCulture), "$");
                return columns + rows;
            });
        }
    }
}
