/*
 * Holds one merge entry: the ID that is looked up as an Entity ID attribute, and its complements,
 * whose list starts empty so parsing can add to it at once.
 */
using System;
using System.Collections.Generic;

namespace GXMLMerger
{
    class clsMergeInfoItem
    {
        private String _ID;
        private List<clsMergeItemComplement> _Complements;

        public clsMergeInfoItem()
        {
            Complements = new List<clsMergeItemComplement>();
        }

        public String ID
        {
            get
            {
                return _ID;
            }
            set
            {
                _ID = value;
            }
        }

        /// <summary>
        /// List order fixes each complement's MarkLbl index when merging.
        /// </summary>
        public List<clsMergeItemComplement> Complements
        {
            get
            {
                return _Complements;
            }
            set
            {
                _Complements = value;
            }
        }
    }
}
