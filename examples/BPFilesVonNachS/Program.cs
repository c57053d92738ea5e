// Example host of 027_QualeviaAllgemeinBPFilesVonNachS: stores a file in the server table BPFiles and
// copies it back out into another folder, as the outside caller would.
// Usage: BPFilesVonNachS.Example.exe <database file> <file> <output folder>
// The database file (the stand-in's SQLite file for the server database) gets an empty BPFiles table
// if it does not exist yet.
using System;
using System.IO;
using OleDbStandIn;
using Qualevia.Allgemein.BPFilesVonNachSQLDLL;

static class Program
{
    static int Main(string[] args)
    {
        string connectionString = "Provider=SQLOLEDB;Data Source=" + args[0];
        if (!File.Exists(args[0]))
        {
            File.WriteAllBytes(args[0], new byte[0]);
            using (OleDbConnection connection = new OleDbConnection(connectionString))
            {
                connection.Open();
                new OleDbCommand("CREATE TABLE BPFiles (ID INTEGER PRIMARY KEY, Dateiname TEXT(255), Dateityp TEXT(50), DateiBLOB OLEOBJECT)", connection).ExecuteNonQuery();
            }
        }

        clsBPFilesVonNachSQLDLL copy = new clsBPFilesVonNachSQLDLL();
        copy.ConnectionString = connectionString;
        copy.DateiName = Path.GetFullPath(args[1]);
        copy.DateiTyp = "BEISPIEL";
        copy.Direction = "TOSQL";
        copy.DoIt();

        copy.DateiName = Path.Combine(args[2], Path.GetFileName(args[1]));
        copy.Direction = "FROMSQL";
        copy.Overwrite = true;
        copy.DoIt();
        Console.WriteLine("copied back to " + copy.DateiName);
        return 0;
    }
}
