// Example host of 033_bpClsStammtext: the element editor opens the master-text browser and,
// when the browser closes, keeps the LV database the user worked in and hides the browser.
// Usage: bpClsStammtext.Example.exe
using System;
using bpClsStammtext;

namespace bpClsStammtext.Example
{
    static class Program
    {
        static int Main()
        {
            clsBpStamm32 stammtexte = new clsBpStamm32();
            stammtexte.sLvDbName = "/tmp/LB.BP3DB";
            stammtexte.TakeData += (ref bp_Runtime.enumCLIP_StorageArea area) => Console.WriteLine("TakeData from " + area);
            stammtexte.Schliessen += (ref bool bChanged) =>
            {
                Console.WriteLine("Schliessen: changed " + bChanged + ", last database " + stammtexte.sLvDbName);
                stammtexte.bHide();
            };
            bool mitSplash = false;
            Console.WriteLine("shown: " + stammtexte.bShowLb(ref mitSplash));
            return 0;
        }
    }
}
