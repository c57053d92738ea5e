/*
 * Public entry point: MergeStlbBauItems runs a clsMergeStlbBauItems over the file and returns its
 * result, and ModifyStlbBauItems runs a clsModifyStlbBauItems over it.
 */
using Microsoft.VisualBasic;

namespace GXMLMerger
{   
    public class clsMerger
    {
        
        public clsMerger()
        {
        }
        
        public bool MergeStlbBauItems(string AFileName, string AMergeInfo)
        {
            clsMergeStlbBauItems iFactory = new clsMergeStlbBauItems(AFileName, AMergeInfo);
            return iFactory.Execute();
        }
        
        private bool ModifyStlbBauItems(string AStlbBauItemsInfo, string AFileName, ref string AModifiedStlbBauItemsInfo)
        {
            clsModifyStlbBauItems iFactory = new clsModifyStlbBauItems(AStlbBauItemsInfo, AFileName);
            bool bResult;
            string sModifiedItemsInfo = string.Empty;

            // The ref argument is written only on success, so on false it keeps the caller's
            // value.
            if (iFactory.Execute(ref sModifiedItemsInfo))
            {
                AModifiedStlbBauItemsInfo = sModifiedItemsInfo;
                bResult = true;
            }
            else
            {
                bResult = false;
            }

            return bResult;
        }
    }
}
