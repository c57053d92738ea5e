/*
 * Holds interface texts and names as public static fields that are not readonly, so any code can
 * replace one at run time and every later read sees the new text.
 */
namespace RevitTCPServerPlugin
{
    /// <summary>
    /// The texts of Revit's user interface that the plug-in looks for (window titles, button
    /// names) and the names it gives to transactions and created elements.
    /// </summary>
    public static class RevitTCPServerSettings
    {
        /// <summary>
        /// OK and buttonOKName hold the same text but are separate fields, so changing one leaves
        /// the other unchanged.
        /// </summary>
        public static string OK = "OK";
        public static string close = "Close";
        public static string buttonOKName = "OK";
        public static string lastUsedFiles = "Recent Files";
        public static string gInfoRibbonBarTitle = "GInfo";
        public static string gInfoButtonTitle = "Writes the room report of the selected rooms";
        public static string saveFileDlgTitle = "Autodesk Revit";
        /// <summary>
        /// The Yes and No texts are separate from saveFileDlgTitle, so a button text can be changed
        /// without touching the dialog title.
        /// </summary>
        public static string saveFileDlgYes = "Yes";
        public static string saveFileDlgNo = "No";
        public static string schedule = "Schedule";
        public static string mumView = "MuM";
        public static string mumStamp = "MuM Stamp";
        public static string mTextGroupName = "MText";
        public static string anyParameter = "Any parameter";
        public static string baseDesignOption = "Main Model";
        public static string calculateWallAreas = "Calculate wall areas";
        public static string dwfExport = "DWF export";
        public static string pictureShot = "Picture shot";
        public static string pleaseSelectItems = "Please select items";
        public static string rename = "Rename";
        public static string syncFromGInfoToRevit = "Sync from GInfo to Revit";
    }
}
