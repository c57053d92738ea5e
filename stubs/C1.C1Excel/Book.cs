// Stand-in for the ComponentOne Excel library (C1.C1Excel): the workbook, its sheets and named
// ranges, with only the members the suite calls. The book lives in memory; Save and Load hand the
// file work to NPOI (.xls and .xlsx) or write plain CSV text (see NpoiFile.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace C1.C1Excel
{
    /// <summary>File formats of a workbook; the numbers are the ones the callers pass.</summary>
    public enum FileFormat
    {
        Biff8 = 0,
        OpenXml = 2,
        Csv = 5
    }

    /// <summary>An Excel workbook: its sheets, named ranges and default font.</summary>
    public class C1XLBook
    {
        private const double TwipsPerPixel = 15.0; // 1440 twips per inch at 96 pixels per inch

        public C1XLBook()
        {
            Sheets = new XLSheetCollection(this);
            NamedRanges = new XLNamedRangeCollection();
            DefaultFont = new Font("Arial", 10f);
            Sheets.Add();
        }

        public XLSheetCollection Sheets { get; private set; }
        public XLNamedRangeCollection NamedRanges { get; private set; }
        public Font DefaultFont { get; set; }

        public static int TwipsToPixels(double twips)
        {
            return (int)Math.Round(twips / TwipsPerPixel);
        }

        public static int PixelsToTwips(double pixels)
        {
            return (int)Math.Round(pixels * TwipsPerPixel);
        }

        public void Save(string fileName, FileFormat format)
        {
            NpoiFile.Save(this, fileName, format);
        }

        /// <summary>Replaces the book's content with the file's; the extension names the format
        /// (.xls, .csv, else .xlsx).</summary>
        public void Load(string fileName)
        {
            FileFormat format = FormatOf(fileName);
            Sheets.Clear();
            NamedRanges.Clear();
            NpoiFile.Load(this, fileName, format);
            if (Sheets.Count == 0) Sheets.Add();
        }

        private static FileFormat FormatOf(string fileName)
        {
            switch (Path.GetExtension(fileName).ToLowerInvariant())
            {
                case ".xls": return FileFormat.Biff8;
                case ".csv": return FileFormat.Csv;
                default: return FileFormat.OpenXml;
            }
        }
    }

    public class XLSheetCollection : IEnumerable<XLSheet>
    {
        private readonly List<XLSheet> _sheets = new List<XLSheet>();
        private readonly C1XLBook _book;

        internal XLSheetCollection(C1XLBook book) { _book = book; }

        public int Count { get { return _sheets.Count; } }

        public XLSheet this[int index] { get { return _sheets[index]; } }

        /// <summary>The sheet of that name (any case), or Nothing.</summary>
        internal XLSheet Find(string name)
        {
            return _sheets.Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Appends a sheet named SheetN with the first free N.</summary>
        public XLSheet Add()
        {
            int n = _sheets.Count + 1;
            while (Find("Sheet" + n) != null) n++;
            return Add("Sheet" + n);
        }

        public XLSheet Add(string name)
        {
            var sheet = new XLSheet(_book, name);
            _sheets.Add(sheet);
            return sheet;
        }

        internal void Clear() { _sheets.Clear(); }

        public IEnumerator<XLSheet> GetEnumerator() { return _sheets.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>One worksheet: rows, columns and the cells that were written.</summary>
    public class XLSheet
    {
        private readonly Dictionary<long, XLCell> _cells = new Dictionary<long, XLCell>();

        internal XLSheet(C1XLBook book, string name)
        {
            Book = book;
            Name = name;
            Rows = new XLRowCollection();
            Columns = new XLColumnCollection();
            DefaultRowHeight = 300;      // 15 pt
            DefaultColumnWidth = 960;    // 64 pixels
        }

        public C1XLBook Book { get; private set; }
        public string Name { get; set; }
        public XLRowCollection Rows { get; private set; }
        public XLColumnCollection Columns { get; private set; }
        /// <summary>Row height in twips.</summary>
        public int DefaultRowHeight { get; set; }
        /// <summary>Column width in twips.</summary>
        public int DefaultColumnWidth { get; set; }
        /// <summary>Protects the sheet: cells whose style is locked can't be edited.</summary>
        public bool Locked { get; set; }

        /// <summary>The cell at row, col, made on first use; the sheet grows to hold it.</summary>
        public XLCell this[int row, int col]
        {
            get
            {
                XLCell cell = GetCell(row, col);
                if (cell == null)
                {
                    cell = new XLCell();
                    _cells[Key(row, col)] = cell;
                    Rows.EnsureCount(row + 1);
                    Columns.EnsureCount(col + 1);
                }
                return cell;
            }
        }

        /// <summary>The cell at row, col, or Nothing when none was written there.</summary>
        public XLCell GetCell(int row, int col)
        {
            XLCell cell;
            return _cells.TryGetValue(Key(row, col), out cell) ? cell : null;
        }

        internal IEnumerable<KeyValuePair<long, XLCell>> Cells { get { return _cells; } }

        internal static long Key(int row, int col) { return ((long)row << 32) | (uint)col; }
    }

    public class XLRow
    {
        public XLRow() { Height = -1; Visible = true; }

        /// <summary>Height in twips; -1 keeps the sheet's default.</summary>
        public int Height { get; set; }
        public bool Visible { get; set; }
        public XLStyle Style { get; set; }
    }

    public class XLColumn
    {
        public XLColumn() { Width = -1; Visible = true; }

        /// <summary>Width in twips; -1 keeps the sheet's default.</summary>
        public int Width { get; set; }
        public bool Visible { get; set; }
        public XLStyle Style { get; set; }
    }

    /// <summary>The rows of a sheet; reading past the end adds rows up to that index.</summary>
    public class XLRowCollection
    {
        private readonly List<XLRow> _rows = new List<XLRow>();

        public int Count { get { return _rows.Count; } }

        public XLRow this[int index]
        {
            get { EnsureCount(index + 1); return _rows[index]; }
        }

        public XLRow Add()
        {
            var row = new XLRow();
            _rows.Add(row);
            return row;
        }

        internal void EnsureCount(int count)
        {
            while (_rows.Count < count) _rows.Add(new XLRow());
        }
    }

    /// <summary>The columns of a sheet; reading past the end adds columns up to that index.</summary>
    public class XLColumnCollection
    {
        private readonly List<XLColumn> _cols = new List<XLColumn>();

        public int Count { get { return _cols.Count; } }

        public XLColumn this[int index]
        {
            get { EnsureCount(index + 1); return _cols[index]; }
        }

        public XLColumn Add()
        {
            var col = new XLColumn();
            _cols.Add(col);
            return col;
        }

        internal void EnsureCount(int count)
        {
            while (_cols.Count < count) _cols.Add(new XLColumn());
        }
    }

    public class XLCell
    {
        public XLCell() { Formula = string.Empty; }

        public object Value { get; set; }
        /// <summary>The formula without its leading "=", or empty.</summary>
        public string Formula { get; set; }
        public XLStyle Style { get; set; }

        public void SetValue(object value, XLStyle style)
        {
            Value = value;
            Style = style;
        }
    }
}
