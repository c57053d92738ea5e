// Stand-in for clsGetBaudaten of the outside component bp_GetBaudaten (a VB6 link to the SIRADOS
// building-data program and service, neither of which is to be had). Plain: the desktop program
// does not start, so the caller turns to the online version; data handed over from SIRADOS is not
// understood, so no positions come of it. The interface GUID is the stand-in's own.
namespace bp_GetBaudaten
{
    using System.Runtime.InteropServices;
    using VBA;

    [ComImport, Guid("5B8E2C47-0D6A-4F3B-8E21-6C9A4D7F1B32"), CoClass(typeof(clsGetBaudatenClass))]
    public interface clsGetBaudaten
    {
        /// <summary>
        /// The positions read by GetBaudatenFromString, each a clsGetBaudaten.
        /// </summary>
        Collection colSirBaudaten { get; }

        string PositionsNummer { get; }
        string Kurztext { get; }
        string Langtext { get; }
        string Dimension { get; }
        string LBNr { get; }
        string DIN276 { get; }
        string DIN276_18 { get; }
        double VonPreis { get; }
        double Mittelpreis { get; }
        double BisPreis { get; }
        double Kalkulationspreis { get; }

        bool GetBaudatenFromString(ref string sData, ref string sFehlertext);

        /// <summary>
        /// Starts the SIRADOS desktop program; False when it did not start.
        /// </summary>
        bool StartSiradosBaudaten(string sLastMethod);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsGetBaudatenClass : clsGetBaudaten
    {
        public Collection colSirBaudaten { get; } = new CollectionClass();

        public string PositionsNummer => "";
        public string Kurztext => "";
        public string Langtext => "";
        public string Dimension => "";
        public string LBNr => "";
        public string DIN276 => "";
        public string DIN276_18 => "";
        public double VonPreis => 0;
        public double Mittelpreis => 0;
        public double BisPreis => 0;
        public double Kalkulationspreis => 0;

        public bool GetBaudatenFromString(ref string sData, ref string sFehlertext)
        {
            sFehlertext = "SIRADOS-Baudaten werden hier nicht gelesen.";
            return false;
        }

        public bool StartSiradosBaudaten(string sLastMethod) => false;
    }
}
