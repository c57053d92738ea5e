// Stand-in for clsGetBaudaten of the outside component bp_GetBaudaten (a VB6 link to the SIRADOS
// building-data program and service, neither of which is to be had). The desktop program does not
// start, so the caller turns to the online version. The building data that SIRADOS hands over (its
// MDI text: #BEGIN[OBJECT]n, then tags such as [EINTRAG]number;POSITION[END] or
// [KURZTEXT]a;text[END], up to #END[OBJECT]n) are read for real: each object of type POSITION
// becomes one position of colSirBaudaten. The interface GUID is the stand-in's own.
namespace bp_GetBaudaten
{
    using System;
    using System.Collections.Generic;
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
        public Collection colSirBaudaten { get; private set; } = new CollectionClass();

        public string PositionsNummer { get; private set; } = "";
        public string Kurztext { get; private set; } = "";
        public string Langtext { get; private set; } = "";
        public string Dimension { get; private set; } = "";
        public string LBNr => "";
        public string DIN276 { get; private set; } = "";
        public string DIN276_18 { get; private set; } = "";
        public double VonPreis { get; private set; }
        public double Mittelpreis { get; private set; }
        public double BisPreis { get; private set; }
        public double Kalkulationspreis { get; private set; }

        /// <summary>
        /// Reads the positions of the MDI text into colSirBaudaten; False, with the reason, when
        /// the text holds none.
        /// </summary>
        public bool GetBaudatenFromString(ref string sData, ref string sFehlertext)
        {
            colSirBaudaten = new CollectionClass();
            clsGetBaudatenClass position = null;
            var zeilen = new Queue<string>((sData ?? "").Replace("\r\n", "\n").Split('\n'));
            while (zeilen.Count > 0)
            {
                string zeile = zeilen.Dequeue().Trim();
                if (zeile.StartsWith("#BEGIN[OBJECT]")) position = null;
                if (zeile == "" || zeile.StartsWith("#") || !zeile.StartsWith("[")) continue;
                // A tag may run over several lines, up to the one that ends with [END].
                while (!zeile.EndsWith("[END]") && zeilen.Count > 0) zeile += " " + zeilen.Dequeue().Trim();
                string tag = zeile.Substring(0, zeile.IndexOf(']') + 1);
                string text = zeile.Substring(tag.Length).Replace("[END]", "");
                string wert = text.Contains(";") ? text.Substring(text.IndexOf(';') + 1) : text;
                if (tag == "[EINTRAG]")
                {
                    string[] eintrag = text.Split(';');
                    if (eintrag.Length > 1 && eintrag[1] == "POSITION")
                    {
                        position = new clsGetBaudatenClass { PositionsNummer = eintrag[0] };
                        object item = position, none = Type.Missing;
                        colSirBaudaten.Add(ref item, ref none, ref none, ref none);
                    }
                    continue;
                }
                if (position == null) continue;
                switch (tag)
                {
                    case "[KURZTEXT]": position.Kurztext = wert; break;
                    case "[LANGTEXT]": position.Langtext = wert; break;
                    case "[EINHEIT]": position.Dimension = wert; break;
                    case "[KG276]": position.DIN276 = wert; break;
                    case "[KG276_2018]": position.DIN276_18 = wert; break;
                    case "[VONPREIS]": position.VonPreis = Preis(wert); break;
                    case "[MITTELPREIS]": position.Mittelpreis = Preis(wert); break;
                    case "[BISPREIS]": position.BisPreis = Preis(wert); break;
                    case "[KALKULATIONSPREIS]": position.Kalkulationspreis = Preis(wert); break;
                }
            }
            if (colSirBaudaten.Count() > 0) return true;
            sFehlertext = "Die SIRADOS-Baudaten enthalten keine Positionen.";
            return false;
        }

        private static double Preis(string wert) => double.TryParse(wert, out double preis) ? preis : 0;

        public bool StartSiradosBaudaten(string sLastMethod) => false;
    }
}
