// Stand-in for bp_ExportCls of the outside component bp_Export7 (a VB6 export dialog that writes a
// saved grid to other formats, not to be had). Plain: it takes the settings and the saved grid,
// and ShowExport exports nothing. The interface GUID is the stand-in's own.
namespace bp_Export7
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("2E7A9B14-6C3D-4A58-B1F2-8D4E0C6A9F23"), CoClass(typeof(bp_ExportClsClass))]
    public interface bp_ExportCls
    {
        string sExportFormat { get; set; }
        string sDefaultSavePath { get; set; }
        string sSaveAsFilename { get; set; }
        string sSelectedRows { get; set; }
        string sFlexTempName { get; set; }
        bool bExcelExport { get; set; }
        void ShowExport(object oParent);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class bp_ExportClsClass : bp_ExportCls
    {
        public string sExportFormat { get; set; } = "";
        public string sDefaultSavePath { get; set; } = "";
        public string sSaveAsFilename { get; set; } = "";
        public string sSelectedRows { get; set; } = "";
        public string sFlexTempName { get; set; } = "";
        public bool bExcelExport { get; set; }

        public void ShowExport(object oParent)
        {
        }
    }
}
