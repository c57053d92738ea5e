// Stand-in for the restore program bp_Restore (RestoreApp) of the suite, an outside program that
// is not to be had. It restores for real what the stand-in of bp_Backup backed up: the user picks
// a backup's Sicherung.txt; the files listed there are copied back into their folders, and of the
// project file's rows the projects, their estimates and LVs that the live project file lacks are
// taken back. RestoreDateiname then names the first estimate file restored ("<ProNr>.BP3KS");
// Nothing when nothing was restored. RestoreKOS takes the estimates of projects, RestoreKOB single
// estimates (also those of a backup of projects' estimates), RestoreProjekt projects (also their
// estimates alone), RestoreEKT_NET the element catalogue.
namespace bp_Restore
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;
    using OleDbStandIn;

    [ProgId("bp_Restore.RestoreApp"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class RestoreApp
    {
        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);

        private static string Folder(string key)
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", key, "", folder, folder.Capacity, "AldeTra.INI");
            return folder.ToString();
        }

        /// <summary>KOMBI, ELEONLY or KPLONLY: the program that restores (the stand-in restores the same in each).</summary>
        public string KoplaMode { get; set; } = "KOMBI";

        public string RestoreDateiname { get; private set; }

        public void RestoreKOS() => Restore("KOS");

        public void RestoreKOB() => Restore("KOB", "KOS");

        public void RestoreProjekt() => Restore("PRJ", "KOS");

        public string RestoreEKT_NET()
        {
            Restore("EKT");
            return RestoreDateiname;
        }

        private void Restore(params string[] kinds)
        {
            RestoreDateiname = null;
            string list;
            using (var dialog = new OpenFileDialog { Title = "Sicherung wählen", Filter = "Sicherung (Sicherung.txt)|Sicherung.txt", CheckFileExists = true })
            {
                string folder = Path.Combine(Folder("ASCII"), "Sicherung");
                if (Directory.Exists(folder)) dialog.InitialDirectory = folder;
                if (dialog.ShowDialog() != DialogResult.OK) return;
                list = dialog.FileName;
            }
            string source = Path.GetDirectoryName(list);
            var entries = File.ReadAllLines(list, Encoding.UTF8).Where(l => l.Contains("=")).Select(l => new KeyValuePair<string, string>(l.Substring(0, l.IndexOf('=')), l.Substring(l.IndexOf('=') + 1))).ToList();
            string kind = entries.FirstOrDefault(e => e.Key == "Art").Value;
            if (!kinds.Contains(kind))
            {
                MessageBox.Show("Die Sicherung passt nicht: " + kind, "Rücksichern");
                return;
            }
            string[] projects = entries.First(e => e.Key == "Projekte").Value.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
            string first = null;
            foreach (string file in entries.Where(e => e.Key == "Datei").Select(e => e.Value))
            {
                string[] parts = file.Split('|');
                if (parts[1] == "PROJEKT.BP3DB") continue;
                string target = Path.Combine(Folder(parts[0]), parts[1]);
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(Path.Combine(source, parts[1]), target, true);
                if (first == null) first = parts[1];
            }
            if (File.Exists(Path.Combine(source, "PROJEKT.BP3DB")) && projects.Length > 0)
            {
                TakeProjectRows(Path.Combine(Folder("PROJEKT"), "PROJEKT.BP3DB"), Path.Combine(source, "PROJEKT.BP3DB"), projects);
            }
            RestoreDateiname = first ?? "";
        }

        /// <summary>The rows of the projects, their estimates and LVs that the live project file lacks.</summary>
        private static void TakeProjectRows(string live, string backup, string[] projects)
        {
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + live))
            {
                connection.Open();
                string quoted = backup.Replace("'", "''");
                foreach (string proNr in projects)
                {
                    foreach (string sql in new[] {
                        "INSERT INTO Projekt SELECT * FROM Projekt IN '" + quoted + "' WHERE ProNr = ? AND ID NOT IN (SELECT ID FROM Projekt)",
                        "INSERT INTO BKBNet SELECT b.* FROM BKBNet IN '" + quoted + "' AS b INNER JOIN Projekt IN '" + quoted + "' AS p ON b.ProjektID = p.ID WHERE p.ProNr = ? AND b.ID NOT IN (SELECT ID FROM BKBNet)",
                        "INSERT INTO LVHeader SELECT l.* FROM LVHeader IN '" + quoted + "' AS l INNER JOIN Projekt IN '" + quoted + "' AS p ON l.ProjektID = p.ID WHERE p.ProNr = ? AND l.ID NOT IN (SELECT ID FROM LVHeader)" })
                    {
                        using (var command = new OleDbCommand(sql, connection))
                        {
                            command.Parameters.AddWithValue("?", proNr);
                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
    }
}
