// Example host of 026_bpdXML: as the DBD elements do, the catalogue chooser is created through
// its ProgId and asked to complete a position preselected by its STLB-Bau ident; the chosen
// positions come back in colDBDxmlDaten.
// Usage: bpdXML.Example.exe
using System;
using bp_dXML;
using Microsoft.VisualBasic;

namespace bpdXML.Example
{
    static class Program
    {
        static int Main()
        {
            clsDBDxml chooser = (clsDBDxml)Interaction.CreateObject("bp_dXML.clsDBDxml");
            chooser.Online = false;
            chooser.LVExpressKatalog = "";
            chooser.StLBBauIdent = "012-345-678";
            chooser.Kurztext = "Mauerwerk der Innenwand";
            chooser.Langtext = "Mauerwerk der Innenwand, Kalksandstein, d = 17,5 cm";
            chooser.Dimension = "m2";
            chooser.Menge = 120;
            chooser.bDoNotStartDBD = true;

            bool doComplete = false;
            if (!chooser.DBD_Wahl_mit_Vorauswahl_V2(ref doComplete))
            {
                Console.WriteLine("nothing chosen");
                return 1;
            }
            foreach (clsDBDxml position in chooser.colDBDxmlDaten)
            {
                Console.WriteLine(position.StLBBauIdent + ": " + position.Kurztext + ", " + position.Menge + " " + position.Dimension);
            }
            Console.WriteLine("catalogue chosen without a preselection: " + chooser.DBD_Wahl());
            return 0;
        }
    }
}
