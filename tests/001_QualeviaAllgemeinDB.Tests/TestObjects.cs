using System;
using System.IO;
using Qualevia.Allgemein.DB;
using Xunit;

// BPDBEngine keeps its mode and its SQL rewrite in static fields, and one test changes the process's
// ini folder: the tests run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace QualeviaAllgemeinDB.Tests
{
    public class Notiz : SingleDBObj
    {
        public override string FullDatabaseName { get; set; }

        public override string TabellenName => "Notizen";

        [IsDBField(IsPrimeryKey = true, LenText = 20)]
        public string Kennung { get; set; }

        [IsDBField(LenText = 100)]
        public string Text { get; set; }

        [IsDBField]
        public int Anzahl { get; set; }

        [IsDBField]
        public bool Erledigt { get; set; }

        [IsDBField]
        public decimal Betrag { get; set; }

        [IsDBField]
        public DateTime Aktualisierung { get; set; }
    }

    /// <summary>A later version of Notiz, with one field more.</summary>
    public class NotizMitBemerkung : Notiz
    {
        [IsDBField]
        public string Bemerkung { get; set; }
    }

    public class Position : SingleDBObj
    {
        public override string FullDatabaseName { get; set; }

        public override string TabellenName => "Positionen";

        [IsDBField(IsPrimeryKey = true, IsAutoIncrement = true)]
        public int ID { get; set; }

        [IsDBField(IsSecondaryKey = true, LenText = 20)]
        public string Nummer { get; set; }

        [IsDBField]
        public double Menge { get; set; }
    }

    internal static class Database
    {
        /// <summary>An empty Access file (for the Jet stand-in: an empty file) in a new folder.</summary>
        public static string NewFile()
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            string file = Path.Combine(folder, "Test.BP3DB");
            File.WriteAllBytes(file, new byte[0]);
            return file;
        }
    }
}
