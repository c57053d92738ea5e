// Stand-in for the master-text browser clsBpStamm32 of the outside component bpClsStammtext (a
// VB6 program over the master-text (LB) databases that is not to be had). It holds what the caller
// sets. There is no catalogue to browse, so bShowLb opens the browser and the user closes it at
// once without a choice: the browser reports Schliessen(bChanged = False). bHide hides it.
namespace bpClsStammtext
{
    using System;
    using System.Runtime.InteropServices;

    [ProgId("bpClsStammtext.clsBpStamm32"), ClassInterface(ClassInterfaceType.None)]
    public class clsBpStamm32StandIn : clsBpStamm32
    {
        private bool shown;

        public event __clsBpStamm32_SchliessenEventHandler Schliessen;

        // Handing over a selection: with no catalogue nothing is chosen, so neither is raised.
        event __clsBpStamm32_bUeberEventHandler __clsBpStamm32_Event.bUeber { add { } remove { } }
        event __clsBpStamm32_TakeDataEventHandler __clsBpStamm32_Event.TakeData { add { } remove { } }

        public bool bIsMainWin { get; set; }
        public bool bMitUebernahme { get; set; }
        public int lPosId { get; set; }
        public string sUgUtkey { get; set; } = "";
        public string sLvDbName { get; set; } = "";
        public bool bIsEasy { get; set; }

        public bool bShowLb([Optional, DefaultParameterValue(false)] ref bool bMitSplash)
        {
            shown = true;
            bool changed = false;
            Schliessen?.Invoke(ref changed);
            return true;
        }

        public bool bHide()
        {
            bool wasShown = shown;
            shown = false;
            return wasShown;
        }

        /// <summary>
        /// Asks for the number after which new positions go; with no catalogue, none is chosen.
        /// </summary>
        public double dblGetSelNr(ref double dbZielNr, ref bool bInsAfter) => 0;

        public Array dblGetSelNrExt(ref string sDbLv, ref double dbZielNr, ref bool bInsAfter, [Optional, DefaultParameterValue((short)1)] ref short nAnzPos) => new double[0];
    }
}
