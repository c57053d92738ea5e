// Example host of 003_bradaVel: the cost planning opens the quantity form for one detail row of its
// estimate file (made here with the position's two quantity lines), saves the quantities and closes
// the form, and hears of both through the form's events.
// Usage: bradaVel.Example.exe [folder of the estimate file]
using System;
using System.IO;
using bradaVel;
using OleDbStandIn;

namespace bradaVel.Example
{
    static class Program
    {
        static int Main(string[] args)
        {
            string pfad = args.Length > 0 ? args[0] : Path.GetTempPath(), datei = "Beispiel.BP3KS", kennVon = "KSDETAIL";
            int idVon = 4711, lvIdInPro = 0, proId = 12;
            File.WriteAllBytes(Path.Combine(pfad, datei), new byte[0]);
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(pfad, datei)))
            {
                connection.Open();
                foreach (string statement in File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Massen.sql")))
                    if (!statement.StartsWith("--")) new OleDbCommand(statement, connection).ExecuteNonQuery();
                foreach (string formel in new[] { "2,5 * 3", "(4 - 1,5) * 2" })
                {
                    var insert = new OleDbCommand("INSERT INTO TabMassen (KennVon, IdVon, RechenText) VALUES (?, ?, ?)", connection);
                    insert.Parameters.AddWithValue("?", kennVon);
                    insert.Parameters.AddWithValue("?", idVon);
                    insert.Parameters.AddWithValue("?", formel);
                    insert.ExecuteNonQuery();
                    Console.WriteLine("quantity line: " + formel);
                }
            }

            bp_Massen massen = new bp_Massen();
            massen.MassenSaved += (ref double dMassenSumme, ref bool bMitMassen) => Console.WriteLine("MassenSaved: " + dMassenSumme + " (with quantities: " + bMitMassen + ")");
            massen.MassenClosed += () => Console.WriteLine("MassenClosed");

            massen.NewFill(ref pfad, ref datei, ref kennVon, ref idVon, ref lvIdInPro, ref proId);
            Console.WriteLine("form open: " + massen.bFrmOpen + ", position " + massen.lIdVon);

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
