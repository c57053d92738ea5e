// Stand-in for the price window clsPreise of the outside component bp_PreisFenster (a VB6 program
// over the price columns of a master-text position that is not to be had). It holds the settings.
// There are no price columns to show, so the window closes without a choice.
namespace bp_PreisFenster
{
    using System;
    using System.Runtime.InteropServices;

    [ProgId("bp_PreisFenster.clsPreise"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsPreise
    {
        public string sWaehrung { get; set; } = "";
        public bool bNurPreisnamen { get; set; }
        public bool bMitIndex { get; set; }
        public short nSpalte { get; set; }
        public bool bEditable { get; set; }
        public DateTime daBezugsdatum { get; set; }
        public double dMwstSatz { get; set; }

        /// <summary>
        /// The price of the chosen column.
        /// </summary>
        public decimal cPreis { get; private set; }

        public bool bPreise_Show(string sLbDb, int lStmPosId) => false;
    }
}
