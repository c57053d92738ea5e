// Stand-in for the price-index dialog clsPreisIndex of the outside component bp_PreisIndex (a VB6
// program over the price index tables that is not to be had). It holds the preset quarter, year
// and index. There is no index table to choose from, so the dialog closes as cancelled.
namespace bp_PreisIndex
{
    using System.Runtime.InteropServices;

    [ProgId("bp_PreisIndex.clsPreisIndex"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsPreisIndex
    {
        /// <summary>
        /// The button the dialog was closed with: 1 OK, 2 cancel.
        /// </summary>
        public int nAction { get; private set; }

        public int HwndParent { get; set; }
        public bool bModal { get; set; }
        public double Index_dWert { get; set; }
        public string Index_sJahr { get; set; } = "";
        public string Index_sQuartal { get; set; } = "";

        public void StartPreisIndexFenster()
        {
            nAction = 2;
        }
    }
}
