/*
 * Merges parsed complement data into an XML file in place. Execute loads the file into Doc; for
 * each merge item, DoMergeItem visits every BP:Entity whose ID matches and steps to its parent.
 * From there, each complement goes with its 1-based position to DoMergeItemComplement, which sets
 * ArtChrIdent on the matching TextComplement and, for numeric complements, a Value on
 * ComplBodyDec. The edited document is written back over the same stream.
 */
using System;
using System.Linq;
using System.Xml;
using Microsoft.VisualBasic;
using System.IO;
using System.Xml.XPath;

namespace GXMLMerger
{
    class clsMergeStlbBauItems
    {
        private string _FileName;
        private clsMergeInfo _MergeInfo;
        private XmlDocument _Doc;
        private XmlNamespaceManager _NsMgr;

        private string FileName
        {
            get
            {
                return _FileName;
            }
            set
            {
                _FileName = value;
            }
        }

        private clsMergeInfo MergeInfo
        {
            get
            {
                return _MergeInfo;
            }
            set
            {
                _MergeInfo = value;
            }
        }

        protected XmlDocument Doc
        {
            get
            {
                if (Information.IsNothing(_Doc))
                {
                    _Doc = new XmlDocument();
                }
                return _Doc;
            }
        }

        private XmlNamespaceManager NsMgr
        {
            get
            {
                if (Information.IsNothing(_NsMgr))
                {
                    _NsMgr = new  XmlNamespaceManager(Doc.NameTable);
                }
                return _NsMgr;
            }
        }

        /// <summary>
        /// Only stores the inputs; the file is opened and the info text parsed when Execute runs.
        /// </summary>
        public clsMergeStlbBauItems(string AFileName, string AMergeInfo)
        {
            _Doc = null;
            _NsMgr = null;
            this.FileName = AFileName;
            this.MergeInfo = new clsMergeInfo(AMergeInfo);
        }
        
        public bool Execute()
        {
            bool bResult = true;    
            // FileMode.Open needs an existing file; the stream is opened before the try, so an
            // open failure throws without reaching the finally.
            FileStream iStream = new FileStream(FileName, FileMode.Open, FileAccess.ReadWrite);            
            XPathNavigator iNavigator;            
            
            try
            {
                Doc.Load(iStream);                
                iNavigator = Doc.CreateNavigator();
                foreach (clsMergeInfoItem iItem in MergeInfo.Items)
                {
                    // & evaluates DoMergeItem for every item even once bResult is false; since the
                    // merge methods here return only true, Execute returns true unless an
                    // exception escapes.
                    bResult = this.DoMergeItem(iItem, iNavigator) & bResult;
                }
                // Truncating before Save keeps bytes of older, longer content from remaining past
                // the new end of the file.
                iStream.SetLength(0);
                Doc.Save(iStream);
            }
            finally
            {
                iStream.Close();
                iStream = null;
            }    

            return bResult;
        }

        /// <summary>
        /// Adds the prefix only if it is unbound, so a later call with the same prefix and another
        /// URL keeps the first binding.
        /// </summary>
        private XmlNamespaceManager NSManager(string APrefix, string AUrl)
        {
            XmlNamespaceManager iResult = this.NsMgr;

            if (!iResult.HasNamespace(APrefix))
            {
                iResult.AddNamespace(APrefix, AUrl);
            }
            return iResult;
        }

        private bool DoMergeItem(clsMergeInfoItem AItem, XPathNavigator ANavigator)
        {
            bool bResult = true;
            XmlNamespaceManager nsMgr = this.NSManager("BP", "BP");

            XPathNodeIterator iIterator = ANavigator.Select(this.GetItemQuery(AItem), nsMgr);
            XPathNavigator iNavigator;
            int iIndex;
            while (iIterator.MoveNext())
            {
                if (!Information.IsNothing(iIterator.Current))
                {
                    iNavigator = iIterator.Current;
                    // The complement queries are relative to the Entity's parent, so
                    // TextComplement elements must sit under that parent's
                    // Description/CompleteText/DetailTxt path.
                    if (iNavigator.MoveToParent())
                    {
                        iIndex = 0;
                        foreach (clsMergeItemComplement iComplement in AItem.Complements)
                        {
                            iIndex += 1;
                            bResult = this.DoMergeItemComplement(iIndex, iComplement, iNavigator) & bResult;
                        }
                    }
                }
            }

            return bResult;
        }

        private string GetItemQuery(clsMergeInfoItem AItem)
        {
            return string.Format("//BP:Entity[@ID=\"{0}\"]", AItem.ID.ToString());
        }

        private bool DoMergeItemComplement(int AIndex, clsMergeItemComplement AComplement, XPathNavigator ANavigator)
        {
            bool bResult = true;
            // x is bound to the root element's namespace so the relative path matches elements in
            // the document's own namespace.
            XmlNamespaceManager nsMgr = this.NSManager("x", Doc.DocumentElement.NamespaceURI);

            // MarkLbl is "0" plus the index: index 1 looks for "01", index 12 for "012".
            string  sQuery = string.Format("x:Description/x:CompleteText/x:DetailTxt/x:TextComplement[@MarkLbl=\"0{0}\"]", AIndex.ToString());
            XPathNavigator iNode = ANavigator.SelectSingleNode(sQuery, nsMgr);
            if (!Information.IsNothing(iNode))
            {
                // A file merged a second time already holds the attribute and ComplBodyDec:
                // their values are replaced.
                SetAttribute(iNode, "ArtChrIdent", Convert.ToString(AComplement.PropertyID));

                // SetAttribute leaves iNode back on TextComplement, where the MoveToChild calls
                // below start; non-numeric complements get only ArtChrIdent.
                if (AComplement.IsNumeric)
                {                  
                    if (iNode.MoveToChild("ComplBodyDec", Doc.DocumentElement.NamespaceURI))
                    {
                        SetAttribute(iNode, "Value", this.FormatAsGaebDecimal(AComplement.ComplBodyDec));
                    }
                    else if(iNode.MoveToChild("ComplBody", Doc.DocumentElement.NamespaceURI))
                    {
                        // When ComplBodyDec is absent, a new one is inserted as a sibling before
                        // ComplBody and then reached again from TextComplement to add Value; with
                        // neither child present, no Value is written.
                        iNode.InsertBefore("<ComplBodyDec/>");
                        iNode.MoveToParent();
                        if (iNode.MoveToChild("ComplBodyDec", Doc.DocumentElement.NamespaceURI))
                        {
                            iNode.CreateAttribute("", "Value", "", this.FormatAsGaebDecimal(AComplement.ComplBodyDec));
                        }
                    }
                 }
            }
            return bResult;
        }

        /// <summary>
        /// Expects ANode on an element and leaves it there in both branches: MoveToParent returns
        /// from the attribute to its owner element.
        /// </summary>
        private static void SetAttribute(XPathNavigator ANode, string AName, string AValue)
        {
            if (ANode.MoveToAttribute(AName, ""))
            {
                ANode.SetValue(AValue);
                ANode.MoveToParent();
            }
            else
            {
                ANode.CreateAttribute("", AName, "", AValue);
            }
        }

        /// <summary>
        /// Drops every "." and then turns every "," into ".": "1.234,5" becomes "1234.5", while
        /// input already using a decimal point, such as "3.5", becomes "35".
        /// </summary>
        private string FormatAsGaebDecimal(string AValue)
        {
            return Strings.Replace(Strings.Replace(AValue, ".", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), ",", ".", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
        }
    }
}
