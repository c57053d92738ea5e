/*
 * Collects modified items in a list created on first access; ToString returns an empty string
 * whatever the list holds, and that is the text clsModifyStlbBauItems.Execute hands out.
 */
using System.Collections.Generic;

namespace GXMLMerger
{
    class clsModifyInfo
    {
        private List<clsMergeInfoItem> _Items;

        public clsModifyInfo()
        {
        }

        public List<clsMergeInfoItem> Items
        {
            get
            {
                if (_Items == null)
                {
                    _Items = new List<clsMergeInfoItem>();
                }

                return _Items;
            }
        }

        public override string ToString()
        {
            return "";
        }
    }
}
