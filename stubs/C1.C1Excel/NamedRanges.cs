// Stand-in for the ComponentOne Excel library (C1.C1Excel): named ranges of a workbook, with
// only the members the suite calls.
using System;
using System.Collections;
using System.Collections.Generic;

namespace C1.C1Excel
{
    /// <summary>How a range joins the ranges before it in a named range.</summary>
    public enum XLRangeType
    {
        Normal = 0,
        Union = 1
    }

    /// <summary>A block of cells, zero-based and inclusive; Sheet Nothing means the first sheet.</summary>
    public class XLCellRange
    {
        public XLCellRange(int rowFrom, int rowTo, int colFrom, int colTo)
        {
            RowFrom = rowFrom;
            RowTo = rowTo;
            ColumnFrom = colFrom;
            ColumnTo = colTo;
        }

        internal XLCellRange(XLSheet sheet, int rowFrom, int rowTo, int colFrom, int colTo)
            : this(rowFrom, rowTo, colFrom, colTo)
        {
            Sheet = sheet;
        }

        internal XLSheet Sheet { get; set; }
        public int RowFrom { get; set; }
        public int RowTo { get; set; }
        public int ColumnFrom { get; set; }
        public int ColumnTo { get; set; }
        public XLRangeType RangeType { get; set; }
    }

    /// <summary>A workbook name for one or more cell ranges.</summary>
    public class XLNamedRange
    {
        internal XLNamedRange(string name, IEnumerable<XLCellRange> ranges)
        {
            Name = name;
            CellRanges = new List<XLCellRange>(ranges);
        }

        public string Name { get; private set; }
        public List<XLCellRange> CellRanges { get; private set; }

        /// <summary>The first range of the name.</summary>
        public XLCellRange CellRange { get { return CellRanges.Count > 0 ? CellRanges[0] : null; } }

        public override string ToString() { return Name; }
    }

    public class XLNamedRangeCollection : IEnumerable<XLNamedRange>
    {
        private readonly List<XLNamedRange> _items = new List<XLNamedRange>();

        internal XLNamedRangeCollection() { }

        /// <summary>The named range of that name (any case), or Nothing.</summary>
        public XLNamedRange this[string name]
        {
            get { return _items.Find(n => string.Equals(n.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public XLNamedRange Add(string name, XLCellRange range)
        {
            return Add(name, new[] { range });
        }

        public XLNamedRange Add(string name, XLCellRange[] ranges)
        {
            if (this[name] != null) throw new ArgumentException("The name '" + name + "' already exists.");
            var item = new XLNamedRange(name, ranges);
            _items.Add(item);
            return item;
        }

        /// <summary>Names the single cell at row, col of the sheet.</summary>
        public XLNamedRange Add(string name, XLSheet sheet, int row, int col)
        {
            return Add(name, new XLCellRange(sheet, row, row, col, col));
        }

        public void Remove(string name)
        {
            XLNamedRange item = this[name];
            if (item != null) _items.Remove(item);
        }

        internal void Clear() { _items.Clear(); }

        public IEnumerator<XLNamedRange> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
