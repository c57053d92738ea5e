// Stand-in for the STLB-Bau catalogue picker Stlb of the outside component bp_Stlb (a VB6 program
// over the STLB catalogue databases that is not to be had). get_stlb shows a plain picker, over the
// window whose handle it gets, holding what the caller presets: the catalogue database, the STLB
// number (the text parts T1 to T5), its edition, the texts, the unit ("----" for none) and the
// price. Übernehmen gives back what the user chose there (Ok), Abbrechen nothing.
namespace bp_Stlb
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    [ProgId("bp_Stlb.Stlb"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class Stlb
    {
        public string DB { get; set; } = "";
        public string Kurztext { get; set; } = "";
        public string Langtext { get; set; } = "";
        public string Dimension { get; set; } = "";
        public string T1 { get; set; } = "";
        public string T2 { get; set; } = "";
        public string T3 { get; set; } = "";
        public string T4 { get; set; } = "";
        public string T5 { get; set; } = "";
        public string Stlbjahr { get; set; } = "";
        public double Preis { get; set; }

        /// <summary>
        /// Whether the last get_stlb picked a position.
        /// </summary>
        public bool Ok { get; private set; }

        public void get_stlb(int hWnd)
        {
            Ok = false;
            using (var picker = new Form { Name = "STLB", Text = "STLB", Width = 560, Height = 460, StartPosition = FormStartPosition.CenterParent })
            {
                var felder = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
                felder.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
                felder.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
                TextBox Feld(string name, string text, string wert, bool mehrzeilig = false)
                {
                    var feld = new TextBox { Name = name, Text = wert, Dock = DockStyle.Fill, Multiline = mehrzeilig, Height = mehrzeilig ? 160 : 20 };
                    felder.Controls.Add(new Label { Text = text, AutoSize = true });
                    felder.Controls.Add(feld);
                    return feld;
                }
                TextBox katalog = Feld("txtKatalog", "Katalog", DB);
                TextBox nummer = Feld("txtStlbNr", "STLB-Nr.", T1 + T2 + T3 + T4 + T5);
                TextBox ausgabe = Feld("txtStlbjahr", "Ausgabe", Stlbjahr);
                TextBox kurztext = Feld("txtKurztext", "Kurztext", Kurztext);
                TextBox langtext = Feld("txtLangtext", "Langtext", Langtext, true);
                TextBox einheit = Feld("txtEinheit", "Einheit", Dimension);
                TextBox preis = Feld("txtPreis", "Preis", Preis.ToString());
                var uebernehmen = new Button { Name = "btnUebernehmen", Text = "Übernehmen", DialogResult = DialogResult.OK, AutoSize = true };
                var abbrechen = new Button { Name = "btnAbbrechen", Text = "Abbrechen", DialogResult = DialogResult.Cancel, AutoSize = true };
                var knoepfe = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
                knoepfe.Controls.AddRange(new Control[] { abbrechen, uebernehmen });
                picker.Controls.Add(felder);
                picker.Controls.Add(knoepfe);
                picker.AcceptButton = uebernehmen;
                picker.CancelButton = abbrechen;

                if (picker.ShowDialog(Control.FromHandle(new IntPtr(hWnd))) != DialogResult.OK) return;
                // The STLB number is the text parts of widths 3, 2, 2, 2 and 2 in a row.
                string nr = nummer.Text.Trim().PadRight(11);
                DB = katalog.Text.Trim();
                T1 = nr.Substring(0, 3).Trim();
                T2 = nr.Substring(3, 2).Trim();
                T3 = nr.Substring(5, 2).Trim();
                T4 = nr.Substring(7, 2).Trim();
                T5 = nr.Substring(9).Trim();
                Stlbjahr = ausgabe.Text.Trim();
                Kurztext = kurztext.Text;
                Langtext = langtext.Text;
                Dimension = einheit.Text.Trim() == "" ? "----" : einheit.Text.Trim();
                Preis = double.TryParse(preis.Text, out double wert) ? wert : 0;
                Ok = true;
            }
        }
    }
}
