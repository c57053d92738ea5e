// Example host of 001_QualeviaAllgemeinDB: keeps one note in the Access file <folder>/Beispiel.BP3DB
// through BPDBEngine, as a program of the suite would. Each run reads the note that the run before
// wrote, counts it up and saves it again; the table is created on the first save.
// Usage: QualeviaAllgemeinDB.Example.exe <folder> [text]
using System;
using System.IO;
using Qualevia.Allgemein.DB;

namespace QualeviaAllgemeinDB.Example
{
    public class Notiz : SingleDBObj
    {
        public override string FullDatabaseName { get; set; }

        public override string TabellenName => "Notizen";

        [IsDBField(IsPrimeryKey = true, LenText = 50)]
        public string Kennung { get; set; }

        [IsDBField(LenText = 255)]
        public string Text { get; set; }

        [IsDBField]
        public int Anzahl { get; set; }

        [IsDBField]
        public DateTime Aktualisierung { get; set; }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            string database = Path.Combine(Path.GetFullPath(args[0]), "Beispiel.BP3DB");
            if (!File.Exists(database))
            {
                // An empty file is an empty database for the Jet stand-in (stubs/OleDb).
                File.WriteAllBytes(database, new byte[0]);
            }
            Notiz notiz = new Notiz { FullDatabaseName = database, Kennung = "Beispiel" };
            if (notiz.Exist() > 0)
            {
                notiz.Laden();
                Console.WriteLine("read:    " + notiz.Text + " (" + notiz.Anzahl + ", " + notiz.Aktualisierung.ToString("yyyy-MM-dd HH:mm:ss") + ")");
            }
            notiz.Text = args.Length > 1 ? args[1] : "Hallo";
            notiz.Anzahl++;
            notiz.Speichern();
            Console.WriteLine("written: " + notiz.Text + " (" + notiz.Anzahl + ") to " + database);
            return 0;
        }
    }
}
