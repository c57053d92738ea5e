// Stand-in for the cost-state class cls_AVA_ProKos of the outside tendering component
// bp_AVA_ProKos (a VB6 program that is not to be had). Plain: it takes the settings and writes
// no cost state, so the version the caller passes stays as it is; it notes each call it gets.
namespace bp_AVA_ProKos
{
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    [ProgId("bp_AVA_ProKos.cls_AVA_ProKos"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class cls_AVA_ProKos
    {
        /// <summary>
        /// Which quantities the cost state is reckoned with (the kind of actual costs).
        /// </summary>
        public int nMitMenge { get; set; }

        /// <summary>
        /// The LVs taken into the cost state, as ids separated by commas.
        /// </summary>
        public string sLVIds_withKommas { get; set; } = "";

        /// <summary>Every cost state made (its name and project number), for the host to look at.</summary>
        public static List<string> Calls { get; } = new List<string>();

        public bool Make_ProKos_Kostenstand(string sProNr, object vNachLBOderDin, object vBrutto, ref int lVersionId, string sMitLosBTNrs = "", bool bMitLosBTNr = false, bool bMitSchaetzGP = false, int nAnzeige = 0)
        {
            Calls.Add("Make_ProKos_Kostenstand " + sProNr);
            return false;
        }

        /// <summary>
        /// The project picker of the cost state: gives the version picked, here none ("").
        /// </summary>
        public string Show_Auswahl(ref string sProNr, ref string sProName, ref bool bFromAuswahl, string sDatum, bool bMitLVs = true, bool bMitSchaetzungen = true)
        {
            return "";
        }

        /// <summary>
        /// Shows the cost state of a version; there is none to show here.
        /// </summary>
        public bool Show_ProKos_Kostenstand(string sProNr, string sProName, int lVersionId, string sDatum, int nAnzeige = 0, bool bMitLosBTNr = false, bool bMitSchaetzGP = false)
        {
            return false;
        }
    }
}
