// Stand-in for the master-text browser clsBpStamm32 of the outside component bpClsStammtext (a
// VB6 program over the master-text (LB) databases that is not to be had). bShowLb opens a plain
// browser over the texts (table TEXTE) of the database sLvDbName, or of one the user opens in it.
// The texts chosen there are handed over as the caller reads them: the clip entry "LBS" with the
// database as sFile and the IDs (separated by Chr(158)) as sIDList, in the clip table and TakeData
// for Übernehmen, in the drag area for a drag. Closing the browser reports Schliessen (nothing is
// edited here, so bChanged is False); bHide hides it.
namespace bpClsStammtext
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using bp_Runtime;
    using OleDbStandIn;

    [ProgId("bpClsStammtext.clsBpStamm32"), ClassInterface(ClassInterfaceType.None)]
    public class clsBpStamm32StandIn : clsBpStamm32
    {
        private Browser browser;

        public event __clsBpStamm32_SchliessenEventHandler Schliessen;
        public event __clsBpStamm32_TakeDataEventHandler TakeData;

        // The clip array of bUeber is raised by no part of the browser.
        event __clsBpStamm32_bUeberEventHandler __clsBpStamm32_Event.bUeber { add { } remove { } }

        public bool bIsMainWin { get; set; }
        public bool bMitUebernahme { get; set; }
        public int lPosId { get; set; }
        public string sUgUtkey { get; set; } = "";
        public string sLvDbName { get; set; } = "";
        public bool bIsEasy { get; set; }

        /// <summary>
        /// Shows the browser; a caller without a window of its own gets it as a dialog.
        /// </summary>
        public bool bShowLb([Optional, DefaultParameterValue(false)] ref bool bMitSplash)
        {
            if (browser == null || browser.IsDisposed) browser = new Browser(this);
            browser.Laden(sLvDbName);
            if (Application.OpenForms.Count > 0) browser.Show();
            else browser.ShowDialog();
            return true;
        }

        public bool bHide()
        {
            bool wasShown = browser != null && !browser.IsDisposed && browser.Visible;
            if (wasShown) browser.Hide();
            return wasShown;
        }

        /// <summary>
        /// The number after which new positions go in an LV of the caller: not asked here.
        /// </summary>
        public double dblGetSelNr(ref double dbZielNr, ref bool bInsAfter) => 0;

        public Array dblGetSelNrExt(ref string sDbLv, ref double dbZielNr, ref bool bInsAfter, [Optional, DefaultParameterValue((short)1)] ref short nAnzPos) => new double[0];

        /// <summary>
        /// Hands the chosen texts to the caller through the clip area.
        /// </summary>
        private void Uebergeben(IEnumerable<int> ids, enumCLIP_StorageArea area)
        {
            bp_Clip clip = new bp_Clip();
            clip.sModul = "LBS";
            clip.sFile = sLvDbName;
            clip.sIDList = string.Join(Microsoft.VisualBasic.Strings.Chr(158).ToString(), ids);
            clip.SetData(ref area);
        }

        private sealed class Browser : Form
        {
            private readonly clsBpStamm32StandIn owner;
            private readonly ListView texte = new ListView { Name = "lvTexte", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = true, HideSelection = false };
            private readonly Button uebernehmen = new Button { Name = "btnUebernehmen", Text = "Übernehmen", AutoSize = true };

            public Browser(clsBpStamm32StandIn owner)
            {
                this.owner = owner;
                Name = "Stammtexte";
                Text = "Stammtexte";
                Width = 640;
                Height = 480;
                texte.Columns.Add("OZ", 90);
                texte.Columns.Add("Kurztext", 380);
                texte.Columns.Add("Einheit", 70);
                var oeffnen = new Button { Name = "btnOeffnen", Text = "Öffnen ...", AutoSize = true };
                var schliessen = new Button { Name = "btnSchliessen", Text = "Schließen", AutoSize = true };
                var knoepfe = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
                knoepfe.Controls.AddRange(new Control[] { schliessen, uebernehmen, oeffnen });
                Controls.Add(texte);
                Controls.Add(knoepfe);

                oeffnen.Click += (s, e) => Oeffnen();
                schliessen.Click += (s, e) => Close();
                uebernehmen.Click += (s, e) =>
                {
                    if (Gewaehlt().Count == 0) return;
                    enumCLIP_StorageArea area = enumCLIP_StorageArea.CLIP_ClipTable;
                    owner.Uebergeben(Gewaehlt(), area);
                    owner.TakeData?.Invoke(ref area);
                };
                texte.ItemDrag += (s, e) =>
                {
                    owner.Uebergeben(Gewaehlt(), enumCLIP_StorageArea.CLIP_SYS);
                    texte.DoDragDrop(string.Join(Microsoft.VisualBasic.Strings.Chr(158).ToString(), Gewaehlt()), DragDropEffects.Copy);
                };
            }

            private List<int> Gewaehlt() => texte.SelectedItems.Cast<ListViewItem>().Select(item => (int)item.Tag).ToList();

            /// <summary>
            /// Lists the texts of the database (headings and positions) in the order of their
            /// SelNr; a database that is not there leaves the list empty.
            /// </summary>
            public void Laden(string datenbank)
            {
                uebernehmen.Visible = owner.bMitUebernahme;
                texte.Items.Clear();
                if (string.IsNullOrEmpty(datenbank) || !File.Exists(datenbank)) return;
                owner.sLvDbName = datenbank;
                Text = "Stammtexte - " + Path.GetFileName(datenbank);
                using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datenbank))
                using (var command = new OleDbCommand("SELECT ID, SelNr, [Key], Kurztext, Dimension FROM TEXTE ORDER BY SelNr", connection))
                {
                    connection.Open();
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string oz = reader.IsDBNull(2) || reader.GetValue(2).ToString() == "" ? Convert.ToString(reader.GetValue(1)) : reader.GetValue(2).ToString();
                            var item = new ListViewItem(new[] { oz, Convert.ToString(reader.GetValue(3)), Convert.ToString(reader.GetValue(4)) }) { Tag = Convert.ToInt32(reader.GetValue(0)) };
                            texte.Items.Add(item);
                        }
                    }
                }
            }

            private void Oeffnen()
            {
                using (var dialog = new OpenFileDialog { Title = "Stammtexte öffnen", Filter = "Stammtexte (*.BP3LB)|*.BP3LB|Alle Dateien (*.*)|*.*", CheckFileExists = true })
                {
                    if (dialog.ShowDialog(this) == DialogResult.OK) Laden(dialog.FileName);
                }
            }

            protected override void OnFormClosing(FormClosingEventArgs e)
            {
                base.OnFormClosing(e);
                if (e.CloseReason != CloseReason.UserClosing) return;
                // A shown browser stays for the next bShowLb: the caller hides it on Schliessen.
                if (!Modal) e.Cancel = true;
                bool changed = false;
                owner.Schliessen?.Invoke(ref changed);
            }
        }
    }
}
