// Stand-in for the backup program bp_Backup (BackupApp) of the suite, an outside program that is
// not to be had. It backs up for real, as files: what it is asked for is copied into a folder of
// its own below the ASCII folder of AldeTra.INI (Sicherung\<time> <kind>), with the project file
// PROJEKT.BP3DB (whose rows of the projects a restore takes back) and a list of what it holds,
// Sicherung.txt, which bp_Restore reads. It tells the user where the backup went.
// The kinds (Backup's mode): 8 the estimates of projects (IDs of projects), 19 estimates (IDs of
// estimates; the estimate file of their project holds them), 99 projects with their estimates,
// LVs and calculations, 20 the element catalogue.
namespace bp_Backup
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;
    using OleDbStandIn;

    [ProgId("bp_Backup.BackupApp"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class BackupApp
    {
        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);

        internal static string Folder(string key)
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", key, "", folder, folder.Capacity, "AldeTra.INI");
            return folder.ToString();
        }

        /// <summary>The project numbers of the projects (mode 19: of the estimates) whose IDs are given.</summary>
        private static List<string> ProjectNumbers(string projektDb, string sql, IEnumerable<int> ids)
        {
            var numbers = new List<string>();
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + projektDb))
            {
                connection.Open();
                foreach (int id in ids)
                {
                    using (var command = new OleDbCommand(sql, connection))
                    {
                        command.Parameters.AddWithValue("?", id);
                        object number = command.ExecuteScalar();
                        if (number != null && number != DBNull.Value && !numbers.Contains(number.ToString())) numbers.Add(number.ToString());
                    }
                }
            }
            return numbers;
        }

        public void Backup(short iMode, string sIDs)
        {
            var ids = (sIDs ?? "").Split(',').Select(s => { int.TryParse(s.Trim(), out int id); return id; }).Where(id => id > 0).ToList();
            string projektDb = Path.Combine(Folder("PROJEKT"), "PROJEKT.BP3DB");
            // Each file as "folder key|name".
            var files = new List<string>();
            var projects = new List<string>();
            string kind;
            switch (iMode)
            {
                case 8:
                case 19:
                case 99:
                    kind = iMode == 8 ? "KOS" : iMode == 19 ? "KOB" : "PRJ";
                    projects = ProjectNumbers(projektDb, iMode == 19 ? "SELECT Projekt.ProNr FROM Projekt INNER JOIN BKBNet ON BKBNet.ProjektID = Projekt.ID WHERE BKBNet.ID = ?"
                                                                     : "SELECT ProNr FROM Projekt WHERE ID = ?", ids);
                    foreach (string proNr in projects)
                    {
                        files.Add("BKB|" + proNr + ".BP3KS");
                        if (iMode == 99)
                        {
                            foreach (string lv in Directory.GetFiles(Folder("LV"), proNr + "__*.BP3LV")) files.Add("LV|" + Path.GetFileName(lv));
                            files.Add("KALKULATION|" + proNr + ".BP3EK");
                        }
                    }
                    files.Add("PROJEKT|PROJEKT.BP3DB");
                    break;
                case 20:
                    kind = "EKT";
                    foreach (string catalogue in Directory.GetFiles(Folder("ELEMENTE"), "ELKAT_Net*.BP3DB")) files.Add("ELEMENTE|" + Path.GetFileName(catalogue));
                    break;
                default:
                    return;
            }
            files = files.Where(f => File.Exists(Path.Combine(Folder(f.Split('|')[0]), f.Split('|')[1]))).ToList();
            if (files.Count == 0)
            {
                MessageBox.Show("Nichts zu sichern.", "Sichern");
                return;
            }

            string target = Path.Combine(Folder("ASCII"), "Sicherung", DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + " " + kind);
            Directory.CreateDirectory(target);
            foreach (string file in files)
            {
                string[] parts = file.Split('|');
                File.Copy(Path.Combine(Folder(parts[0]), parts[1]), Path.Combine(target, parts[1]), true);
            }
            var list = new List<string> { "Art=" + kind, "Modus=" + iMode, "IDs=" + string.Join(",", ids), "Projekte=" + string.Join("|", projects) };
            list.AddRange(files.Select(f => "Datei=" + f));
            File.WriteAllLines(Path.Combine(target, "Sicherung.txt"), list, Encoding.UTF8);
            MessageBox.Show("Gesichert nach: " + target, "Sichern");
        }
    }
}
