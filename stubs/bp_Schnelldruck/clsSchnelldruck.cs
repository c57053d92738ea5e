// Stand-in for clsSchnelldruck of the outside component bp_Schnelldruck (a VB6 quick print of a
// grid with header, footer and a text before it, not to be had). Plain: it takes the grid and the
// texts, and StarteSchnelldruck prints nothing. The interface GUID is the stand-in's own.
namespace bp_Schnelldruck
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("9C4F1A36-2B7E-4D85-A0C3-5E8B2F7D1A64"), CoClass(typeof(clsSchnelldruckClass))]
    public interface clsSchnelldruck
    {
        object FlexGrid { get; set; }
        string sKopfZeile { get; set; }
        string sFusszeile { get; set; }
        string sTextVorFlex { get; set; }
        bool bMitDialog { get; set; }
        string sAcrobatFileName { get; set; }
        void StarteSchnelldruck(bool bMitVorschau);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsSchnelldruckClass : clsSchnelldruck
    {
        public object FlexGrid { get; set; }
        public string sKopfZeile { get; set; } = "";
        public string sFusszeile { get; set; } = "";
        public string sTextVorFlex { get; set; } = "";
        public bool bMitDialog { get; set; }
        public string sAcrobatFileName { get; set; } = "";

        public void StarteSchnelldruck(bool bMitVorschau)
        {
        }
    }
}
