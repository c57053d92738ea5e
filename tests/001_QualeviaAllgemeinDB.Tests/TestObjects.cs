using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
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

    /// <summary>A later version of Notiz whose key has a second field, which the older table lacks.</summary>
    public class NotizMitNummer : Notiz
    {
        [IsDBField(IsPrimeryKey = true, LenText = 20)]
        public string Nummer { get; set; }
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

    internal static class MessageBoxes
    {
        /// <summary>
        /// Runs the action and closes every message box it shows, giving back their texts (Mono's
        /// message box keeps its text in the field msgbox_text).
        /// </summary>
        public static List<string> Of(Action action)
        {
            List<string> texts = new List<string>();
            using (Timer closer = new Timer { Interval = 100 })
            {
                closer.Tick += (sender, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().ToList())
                    {
                        FieldInfo text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                        if (text == null) continue;
                        texts.Add((string)text.GetValue(box));
                        box.Close();
                    }
                };
                closer.Start();
                action();
            }
            return texts;
        }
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
