// Stand-in for the price-index dialog clsPreisIndex of the outside component bp_PreisIndex (a VB6
// program over the price index tables that is not to be had). It holds the preset quarter, year
// and index, and StartPreisIndexFenster shows a plain list of the quarters of the price index table
// BKB_IDX in SYSTEM\BKB_IDX.BP3DB (the folder that AldeTra.INI names, read through the Jet
// stand-in) with their index. OK hands back the chosen quarter, year and index with nAction 1;
// Abbrechen, or an empty index table, closes it with nAction 2.
namespace bp_PreisIndex
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;
    using OleDbStandIn;

    [ProgId("bp_PreisIndex.clsPreisIndex"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class clsPreisIndex
    {
        /// <summary>
        /// The button the dialog was closed with: 1 OK, 2 cancel.
        /// </summary>
        public int nAction { get; private set; }

        public int HwndParent { get; set; }
        public bool bModal { get; set; }
        public double Index_dWert { get; set; }
        public string Index_sJahr { get; set; } = "";
        public string Index_sQuartal { get; set; } = "";

        public void StartPreisIndexFenster()
        {
            nAction = 2;
            var quarters = new List<Tuple<string, string, double>>();
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + IndexDatabase()))
            {
                connection.Open();
                using (var reader = new OleDbCommand("SELECT * FROM BKB_IDX ORDER BY JAHR", connection).ExecuteReader())
                {
                    while (reader.Read())
                    {
                        for (int q = 1; q <= 4; q++)
                        {
                            if (!(reader["Q" + q] is DBNull)) quarters.Add(Tuple.Create(q.ToString(), Convert.ToString(reader["JAHR"]), Convert.ToDouble(reader["Q" + q])));
                        }
                    }
                }
            }
            if (quarters.Count == 0) return;

            using (var form = new Form { Text = "Preisindex", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new System.Drawing.Size(260, 300), StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false })
            {
                var list = new ListBox { Left = 8, Top = 8, Width = 244, Height = 246, Name = "lstQuartale" };
                var ok = new Button { Text = "OK", Left = 92, Top = 264, Width = 75, DialogResult = DialogResult.OK, Name = "btnOK" };
                var cancel = new Button { Text = "Abbrechen", Left = 177, Top = 264, Width = 75, DialogResult = DialogResult.Cancel, Name = "btnAbbrechen" };
                foreach (var quarter in quarters)
                {
                    list.Items.Add(quarter.Item1 + "/" + quarter.Item2 + "    " + quarter.Item3.ToString("#,##0.00"));
                    if (quarter.Item1 == Index_sQuartal.Trim() && quarter.Item2 == Index_sJahr.Trim()) list.SelectedIndex = list.Items.Count - 1;
                }
                if (list.SelectedIndex < 0) list.SelectedIndex = list.Items.Count - 1;
                list.DoubleClick += (sender, e) => form.DialogResult = DialogResult.OK;
                form.Controls.AddRange(new Control[] { list, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                if (form.ShowDialog(Control.FromHandle(new IntPtr(HwndParent))) == DialogResult.OK)
                {
                    var chosen = quarters[list.SelectedIndex];
                    Index_sQuartal = chosen.Item1;
                    Index_sJahr = chosen.Item2;
                    Index_dWert = chosen.Item3;
                    nAction = 1;
                }
            }
        }

        /// <summary>
        /// The price index database: BKB_IDX.BP3DB in the SYSTEM folder that AldeTra.INI names.
        /// </summary>
        private static string IndexDatabase()
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", "SYSTEM", "", folder, folder.Capacity, "AldeTra.INI");
            return Path.Combine(folder.ToString(), "BKB_IDX.BP3DB");
        }

        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);
    }
}
