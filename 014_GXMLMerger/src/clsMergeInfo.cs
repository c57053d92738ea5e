/*
 * Turns merge-info text into items that each carry an ID and an ordered list of complements. The
 * text is stored at construction and parsed only on the first read of Items, which returns the
 * same list on every later read. Each CR LF separated line with exactly four "|" columns reads as
 * ID|PropertyID|numeric flag|ComplBodyDec, and lines sharing an ID add their complements to a
 * single item through _Dict.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GXMLMerger
{
    class clsMergeInfo
    {
        private List<clsMergeInfoItem> _Items;
        private System.String _Text;
        /// <summary>
        /// Maps an ID to its item so that repeated IDs across lines collect into one item.
        /// </summary>
        private Dictionary<System.String, clsMergeInfoItem> _Dict;

        public clsMergeInfo(object AText)
        {
            _Dict = new Dictionary<string, clsMergeInfoItem>();
            _Text = Conversions.ToString(AText);
        }
        
        public List<clsMergeInfoItem> Items
        {
            get
            {
                if (_Items == null)
                {
                    _Items = new List<clsMergeInfoItem>();
                    // _Items is assigned before FillItems runs because ParseText adds to the
                    // _Items field, not to its AItems parameter.
                    this.FillItems(_Items, _Text);
                }

                return _Items;
            }
        }
        
        private void FillItems(List<clsMergeInfoItem> AItems, string AText)
        {
            this.ParseText(AText, AItems);
        }
        
        private void ParseText(System.String AText, List<clsMergeInfoItem> AItems)
        {
            System.String[] sLines = Strings.Split(AText, "\r\n");
            System.String[] sCols;
            clsMergeInfoItem iItem;
            clsMergeItemComplement iComplement;
            for (int i = 0, loopTo = sLines.Length - 1; i <= loopTo; i++)
            {
                sCols = Strings.Split(sLines[i], "|");
                // Lines with any other column count, including empty lines, are skipped without
                // error.
                if (sCols.Length == 4)
                {
                    iItem = null;
                    if (!_Dict.TryGetValue(sCols[0], out iItem))
                    {
                        iItem = new clsMergeInfoItem();
                        iItem.ID = sCols[0];
                        _Dict.Add(sCols[0], iItem);
                    }
                    iComplement = new clsMergeItemComplement();
                    iComplement.ComplBodyDec = sCols[3];
                    // Example: "12|5|-1|1.234,5" gives item "12" a complement with PropertyID 5,
                    // IsNumeric true and ComplBodyDec "1.234,5"; a non-numeric second column makes
                    // ToInteger throw.
                    iComplement.PropertyID = Conversions.ToInteger(sCols[1]);
                    // The flag is numeric only when the third column is exactly "-1"; any other
                    // text, such as "0" or "1", gives false.
                    iComplement.IsNumeric = Operators.CompareString(sCols[2], "-1", false) == 0;
                    iItem.Complements.Add(iComplement);
                }
            }

            foreach(KeyValuePair<System.String, clsMergeInfoItem> i in _Dict)
                _Items.Add(i.Value);
        }
        
        private void DoFillItemsWithConstants(List<clsMergeInfoItem> AItems)
        {
            clsMergeInfoItem iItem = null;
            int i = 1;
            do
            {
                iItem = new clsMergeInfoItem();
                iItem.ID = Convert.ToString(i);
                this.FillComplementsWithConstants(iItem);
                AItems.Add(iItem);
                i += 1;
            }
            while (i <= 3);
        }
        
        private void FillComplementsWithConstants(clsMergeInfoItem AItem)
        {
            clsMergeItemComplement iComplement = null;
            int i = 1;
            do
            {
                iComplement = new clsMergeItemComplement();
                iComplement.ComplBodyDec = i.ToString();
                iComplement.IsNumeric = false;
                iComplement.PropertyID = i;
                AItem.Complements.Add(iComplement);
                i += 1;
            }
            while (i <= 3);
        }
    }
}
