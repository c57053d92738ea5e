// Stand-in for the spreadsheet program's automation server (ProgId Excel.Application), with the
// members the suite calls late-bound to read workbooks: open a workbook, pick a worksheet by name
// or number, select a cell and read its FormulaR1C1, read cells, the used range and a row's outline
// level and hidden state. The workbooks are real .xls/.xlsx files, read through NPOI.
namespace Excel
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using NPOI.SS.UserModel;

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
            var workbook = new Workbook(application, book, Filename);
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

        public string FullName { get; }

        public string Name => Path.GetFileName(FullName);

        /// <summary>
        /// Without an index, all worksheets; with a name or a 1-based number, that worksheet.
        /// </summary>
        public object Worksheets(object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing)
            {
                var sheets = new List<Worksheet>();
                for (int i = 0; i < Book.NumberOfSheets; i++) sheets.Add(new Worksheet(application, Book.GetSheetAt(i)));
                return sheets;
            }
            ISheet sheet = Index is string name ? Book.GetSheet(name) : Book.GetSheetAt(Convert.ToInt32(Index) - 1);
            if (sheet == null) throw new COMException("Worksheet not found: " + Index);
            return new Worksheet(application, sheet);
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
        internal readonly ISheet Sheet;

        internal Worksheet(ApplicationStandIn application, ISheet sheet)
        {
            this.application = application;
            Sheet = sheet;
        }

        public string Name => Sheet.SheetName;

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
        /// The cell at a 1-based row and column.
        /// </summary>
        public Range Cells(object RowIndex, object ColumnIndex)
        {
            int row = Convert.ToInt32(RowIndex) - 1, column = Convert.ToInt32(ColumnIndex) - 1;
            return new Range(application, this, row, column, row, column);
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

        public Counted Rows => new Counted(lastRow - firstRow + 1);

        public Counted Columns => new Counted(lastColumn - firstColumn + 1);

        public Range EntireRow => new Range(application, worksheet, firstRow, 0, lastRow, 16383);

        public int OutlineLevel => worksheet.Sheet.GetRow(firstRow)?.OutlineLevel ?? 0;

        public bool Hidden => worksheet.Sheet.GetRow(firstRow)?.ZeroHeight ?? false;

        public void Select()
        {
            application.ActiveCell = new Range(application, worksheet, firstRow, firstColumn, firstRow, firstColumn);
        }

        /// <summary>
        /// The first cell's formula in R1C1 notation, or its constant value as text.
        /// </summary>
        public string FormulaR1C1
        {
            get
            {
                ICell cell = worksheet.Sheet.GetRow(firstRow)?.GetCell(firstColumn);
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
    }
}
