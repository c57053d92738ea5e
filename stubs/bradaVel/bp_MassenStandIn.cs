// Stand-in for the quantity take-off form bp_Massen of the outside component bradaVel (a VB6
// program that is not to be had). It holds what the caller hands it and answers through the
// events the callers handle: NewFill opens the form for one position, Save reports the sum of the
// position's quantity lines in its database through MassenSaved, bHide closes the form and reports
// MassenClosed. It shows no window.
namespace bradaVel
{
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using OleDbStandIn;

    [ProgId("bradaVel.bp_Massen"), ClassInterface(ClassInterfaceType.None)]
    public class bp_MassenStandIn : bp_Massen
    {
        private bool frmOpen;

        public event __bp_Massen_MassenClosedEventHandler MassenClosed;
        public event __bp_Massen_MassenSavedEventHandler MassenSaved;

        // Moving to another position and handing the focus back are done in the form, which the
        // stand-in does not show, so it raises neither.
        event __bp_Massen_MassenChangePosEventHandler __bp_Massen_Event.MassenChangePos { add { } remove { } }
        event __bp_Massen_MassenFocusBackEventHandler __bp_Massen_Event.MassenFocusBack { add { } remove { } }

        public bool bZurBearbeitungAktiv { get; set; }
        public bool bOhneKons { get; set; }
        public bool bOhneSplit { get; set; }
        public int lProId { get; set; }
        public string sWaehrung { get; set; } = "";
        public int lLVIdInPro { get; set; }
        public decimal cyEP { get; set; }
        public string sCaption { get; set; } = "";
        public bool bStartDigiKZ { get; set; }
        public string sKT { get; set; } = "";
        public string sPosNr { get; set; } = "";
        public string sRundung { get; set; } = "";
        public bool bKonstChanged { get; set; }
        public double dMasSum { get; set; }
        public bool bMitMas { get; set; }
        public string sMasDim { get; set; } = "";
        public string sDBPfad { get; set; } = "";
        public string sDBDatei { get; set; } = "";
        public bool bMasChanged { get; set; }
        public object sKennVon { get; set; } = "";
        public int lIdVon { get; set; }
        public int HWND_ParentForm { get; set; }
        public bool bFrmOpen => frmOpen;
        public int lBieterId { set { } }
        public bool bIsEasy { set { } }
        public string sOZ { get; set; } = "";

        /// <summary>
        /// Opens the form on the position lIdVon2Set of the kind sKennVon in the database sPfad\sDatei.
        /// </summary>
        public bool NewFill(ref string sPfad, ref string sDatei, ref string sKennVon, ref int lIdVon2Set, ref int lLVIdInPro2Set, ref int lProId)
        {
            sDBPfad = sPfad;
            sDBDatei = sDatei;
            this.sKennVon = sKennVon;
            lIdVon = lIdVon2Set;
            lLVIdInPro = lLVIdInPro2Set;
            this.lProId = lProId;
            bMasChanged = false;
            bKonstChanged = false;
            frmOpen = true;
            return true;
        }

        /// <summary>
        /// Saves the quantities: reports their sum and whether the position is reckoned with them
        /// (it has quantity lines). The sum is that of the position's lines (TabMassen of sKennVon
        /// and lIdVon in sDBPfad\sDBDatei) without a mark KZ, as the quantity library sums them, each
        /// line's formula worked out by the library's evaluator.
        /// </summary>
        public bool Save(ref bool bMitMessage)
        {
            double sum = 0;
            bool withQuantities = false;
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(sDBPfad, sDBDatei)))
            using (var command = new OleDbCommand("SELECT RechenText, KZ FROM TabMassen WHERE KennVon = ? AND IdVon = ?", connection))
            {
                command.Parameters.AddWithValue("?", Convert.ToString(sKennVon));
                command.Parameters.AddWithValue("?", lIdVon);
                connection.Open();
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        withQuantities = true;
                        if (Convert.ToString(reader["KZ"]) != "") continue;
                        string formula = Convert.ToString(reader["RechenText"]);
                        sum += Qualevia.AldeTra.BPMassen.modEvaluate.EVALUATE(ref formula);
                    }
                }
            }
            dMasSum = sum;
            bMitMas = withQuantities;
            MassenSaved?.Invoke(ref sum, ref withQuantities);
            bMasChanged = false;
            return true;
        }

        public bool bHide()
        {
            if (!frmOpen) return false;
            frmOpen = false;
            MassenClosed?.Invoke();
            return true;
        }
    }
}
