// Example host of 031_bpPro: the project control on the start form creates a project, saves it,
// renames it and reads it back, as the cost planning does; the control reports the saves through
// its events. The project table lives in PROJEKT.BP3DB in the project folder of AldeTra.INI; the
// example makes it when it is missing.
// Usage: bpPro.Example.exe
using System;
using System.IO;
using bp_Pro;
using OleDbStandIn;

namespace bpPro.Example
{
    static class Program
    {
        static int Main()
        {
            string database = bp_ProjektStandIn.ProjektDatabase();
            if (!File.Exists(database))
            {
                File.WriteAllBytes(database, new byte[0]);
                using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + database))
                {
                    connection.Open();
                    foreach (string sql in new[] { "CREATE TABLE Projekt", "ALTER TABLE Projekt ADD ID COUNTER", "ALTER TABLE Projekt ADD ProNr TEXT(50)", "ALTER TABLE Projekt ADD ProBez TEXT(255)" })
                    {
                        new OleDbCommand(sql, connection).ExecuteNonQuery();
                    }
                }
            }

            bp_Projekt projekt = new bp_Projekt();
            projekt.ProjektSaved += (ref int lId, ref string sProNr, ref string sProBez, ref bool bNeu, ref bool bNrChanged, ref bool bBezChanged, ref bool bGroesseChanged, ref string sD) =>
                Console.WriteLine("ProjektSaved: " + lId + " " + sProNr + " \"" + sProBez + "\" new " + bNeu + ", number changed " + bNrChanged);
            projekt.ElementRenamed += (ref string sTyp, ref string sKuerzelAlt, ref string sKuerzelNeu) => Console.WriteLine("ElementRenamed: " + sTyp + " " + sKuerzelAlt + " -> " + sKuerzelNeu);

            projekt.lNeu();
            string proNr = "P-" + DateTime.Now.Ticks;
            projekt.set_sProjNum(ref proNr);
            projekt.sProjBez = "Neubau Kindergarten";
            if (!projekt.bSave()) return 1;
            int id = projekt.lProjID;

            string renamed = proNr + "-A";
            projekt.set_sProjNum(ref renamed);
            projekt.bSave();

            projekt.lNeu();
            string none = "";
            projekt.bRead(ref id, ref none);
            Console.WriteLine("read back: " + projekt.lProjID + " " + projekt.get_sProjNum() + " \"" + projekt.sProjBez + "\" dirty " + projekt.bDirty);
            Console.WriteLine("deleted: " + projekt.bProjekt_delete(ref id));
            return 0;
        }
    }
}
