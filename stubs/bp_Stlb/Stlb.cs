// Stand-in for the STLB-Bau catalogue picker Stlb of the outside component bp_Stlb (a VB6 program
// over the STLB-Bau catalogue that is not to be had). It holds what the caller presets. There is
// no catalogue to pick from, so get_stlb answers that nothing was picked (Ok = False).
namespace bp_Stlb
{
    using System.Runtime.InteropServices;

    [ProgId("bp_Stlb.Stlb"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class Stlb
    {
        public string DB { get; set; } = "";
        public string Kurztext { get; set; } = "";
        public string Langtext { get; set; } = "";
        public string Dimension { get; set; } = "";
        public string T1 { get; set; } = "";
        public string T2 { get; set; } = "";
        public string T3 { get; set; } = "";
        public string T4 { get; set; } = "";
        public string T5 { get; set; } = "";
        public string Stlbjahr { get; set; } = "";
        public double Preis { get; set; }

        /// <summary>
        /// Whether the last get_stlb picked a position.
        /// </summary>
        public bool Ok { get; private set; }

        public void get_stlb(int hWnd)
        {
            Ok = false;
        }
    }
}
