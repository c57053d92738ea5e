// Example host of 003_bradaVel: the cost planning opens the quantity form for one detail row,
// saves the quantities and closes the form, and hears of both through the form's events.
// Usage: bradaVel.Example.exe
using System;
using bradaVel;

namespace bradaVel.Example
{
    static class Program
    {
        static int Main()
        {
            bp_Massen massen = new bp_Massen();
            massen.MassenSaved += (ref double dMassenSumme, ref bool bMitMassen) => Console.WriteLine("MassenSaved: " + dMassenSumme + " (with quantities: " + bMitMassen + ")");
            massen.MassenClosed += () => Console.WriteLine("MassenClosed");

            string pfad = "/tmp", datei = "PROJEKT.BP3DB", kennVon = "KSDETAIL";
            int idVon = 4711, lvIdInPro = 0, proId = 12;
            massen.NewFill(ref pfad, ref datei, ref kennVon, ref idVon, ref lvIdInPro, ref proId);
            Console.WriteLine("form open: " + massen.bFrmOpen + ", position " + massen.lIdVon);

            massen.dMasSum = 12.5;
            massen.bMitMas = true;
            massen.bMasChanged = true;
            if (massen.bMasChanged)
            {
                bool mitMessage = true;
                massen.Save(ref mitMessage);
            }
            massen.bHide();
            Console.WriteLine("form open: " + massen.bFrmOpen);
            return 0;
        }
    }
}
