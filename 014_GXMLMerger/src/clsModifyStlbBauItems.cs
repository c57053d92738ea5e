/*
 * Reads an XML file without changing it and, for each parsed info item, rebuilds a copy holding
 * the complements found in the file. Execute parses the info text through StlbBauItemsInfo, lets
 * DoModifyItem look up each item, and collects the items found in a clsModifyInfo. It returns true
 * with that object's text only when at least one item was found; a missing file gives false and
 * leaves the ref argument unchanged.
 */
using System.Xml.XPath;
using Microsoft.VisualBasic;
using System;
using System.IO;

namespace GXMLMerger
{
    partial class clsModifyStlbBauItems
    {
        private string _FileName;
        private clsMergeInfo _StlbBauItemsInfo;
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

        private clsMergeInfo StlbBauItemsInfo
        {
            get
            {
                return _StlbBauItemsInfo;
            }
            set
            {
                _StlbBauItemsInfo = value;
            }
        }

        public clsModifyStlbBauItems(string AStlbBauItemsInfo, string AFileName)
        {
            FileName = AFileName;
            StlbBauItemsInfo = new clsMergeInfo(AStlbBauItemsInfo);
        }
        public bool Execute(ref string AModifiedStlbBauItemsInfo)
        {
            bool result;
            bool bResult = false;

            XPathNavigator iNavigator;


            if (!File.Exists(FileName))
            {
                result = bResult;
            }
            else
            {
                XPathDocument iDoc = new XPathDocument(FileName);
                iNavigator = iDoc.CreateNavigator();
                clsModifyInfo iModItems = new clsModifyInfo();
                clsMergeInfoItem iModItem = null;
                foreach (clsMergeInfoItem iItem in StlbBauItemsInfo.Items)
                {
                    // iModItem is not reset between items, but a stale value is never added
                    // because bResult must also be true.
                    bResult = this.DoModifyItem(iItem, iNavigator, ref iModItem);
                    if (bResult && !Information.IsNothing(iModItem))
                    {
                        iModItems.Items.Add(iModItem);
                    }
                }
                if (iModItems.Items.Count > 0)
                {
                    AModifiedStlbBauItemsInfo = iModItems.ToString();
                    result = true;
                }
                else
                {
                    result = false;
                }
            }
            return result;
        }

        /// <summary>
        /// Looks the item up in the tender XML and hands back a copy of it with the complements
        /// that the file holds (ArtChrIdent and ComplBodyDec of each TextComplement).
        /// </summary>
        private bool DoModifyItem(clsMergeInfoItem AItem, XPathNavigator ANavigator, ref clsMergeInfoItem AModItem)
        {
            System.Xml.XmlNamespaceManager nsMgr = new System.Xml.XmlNamespaceManager(ANavigator.NameTable);
            nsMgr.AddNamespace("BP", "BP");
            // Only the first matching Entity is read, unlike the merge, which visits every match.
            XPathNavigator iEntity = ANavigator.SelectSingleNode(string.Format("//BP:Entity[@ID=\"{0}\"]", AItem.ID), nsMgr);
            if (iEntity == null || !iEntity.MoveToParent())
            {
                return false;
            }
            AModItem = new clsMergeInfoItem();
            AModItem.ID = AItem.ID;
            // Matching by local-name finds TextComplement elements in any namespace, in document
            // order.
            foreach (XPathNavigator iNode in iEntity.Select("descendant::*[local-name()='TextComplement']"))
            {
                clsMergeItemComplement iComplement = new clsMergeItemComplement();
                // Prefixing "0" turns a missing attribute, which reads as an empty string, into 0;
                // "5" becomes "05" and then 5, and non-digit text throws.
                iComplement.PropertyID = Convert.ToInt32("0" + iNode.GetAttribute("ArtChrIdent", ""));
                XPathNavigator iDec = iNode.SelectSingleNode("*[local-name()='ComplBodyDec']/@Value");
                iComplement.IsNumeric = iDec != null;
                // Without a ComplBodyDec Value, the complement takes all the text under
                // TextComplement; numeric values stay as written in the file, such as "1234.5".
                iComplement.ComplBodyDec = iDec == null ? iNode.Value : iDec.Value;
                AModItem.Complements.Add(iComplement);
            }
            return true;
        }
    }
}
