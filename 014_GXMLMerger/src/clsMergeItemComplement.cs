/*
 * Plain data for one text complement: PropertyID is written as ArtChrIdent, and IsNumeric decides
 * whether ComplBodyDec is also written as a decimal Value attribute.
 */
namespace GXMLMerger
{
    class clsMergeItemComplement
    {
        private int _PropertyID;
        private bool _IsNumeric;
        private string _ComplBodyDec;

        public clsMergeItemComplement()
        {
        }

        public int PropertyID
        {
            get
            {
                return _PropertyID;
            }
            set
            {
                _PropertyID = value;
            }
        }

        public bool IsNumeric
        {
            get
            {
                return _IsNumeric;
            }
            set
            {
                _IsNumeric = value;
            }
        }

        /// <summary>
        /// In merge info this holds text like "1.234,5", which FormatAsGaebDecimal turns into
        /// "1234.5".
        /// </summary>
        public string ComplBodyDec
        {
            get
            {
                return _ComplBodyDec;
            }
            set
            {
                _ComplBodyDec = value;
            }
        }
    }
}
