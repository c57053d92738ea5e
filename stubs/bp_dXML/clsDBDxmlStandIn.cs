// Stand-in for the DBD / STLB-Bau catalogue chooser clsDBDxml of the outside component bp_dXML
// (a VB6 program over catalogue databases and an online catalogue service, neither of which is
// to be had). It holds what the caller sets. No catalogue database is installed, so the choice
// among the installed catalogues finds none (ProductGUID stays empty) and an offline choice without
// a preselection answers False. The online catalogue's choice (DBD_Wahl_V2 with Online) is a plain
// chooser over the caller's window in which the user gives the STLB-Bau position; as the online
// catalogue does, it announces the chosen position in colDBDxmlDaten through the post
// (TAKE_DBD_ONLINE_DATA to the application that LVExpressKatalog names after "APP:"). A choice
// preselected by an STLB-Bau ident (DBD_Wahl_mit_Vorauswahl, DBD_Textergaenzung_einzeln and their
// V2 forms) is taken as it stands: colDBDxmlDaten then holds that one position. The catalogue
// licence is never granted (IsLicensed stays False).
namespace bp_dXML
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using bp_Runtime;
    using VBA;

    [ProgId("bp_dXML.clsDBDxml"), ClassInterface(ClassInterfaceType.None)]
    public class clsDBDxmlStandIn : clsDBDxml
    {
        public string DinAlt { get; set; }
        public string DinNeu { get; set; }
        public string LVExpressKatalog { get; set; }
        public Collection colTextergaenzung { get; set; } = new CollectionClass();
        public double Preis { get; set; }
        public int HwndParent_dbd { get; set; }
        public string Langtext { get; set; }
        public string LB { get; set; }
        public string LBNummer { get; set; }
        public bool Online { get; set; }
        public bool AllePositionenZeigen { get; set; }
        public string VersionYear { get; set; }
        public string VersionMonth { get; set; }
        public string KatalogName { get; set; }
        public string BauDataCode { get; set; }
        public string StLBBauIdent { get; set; }
        public double Menge { get; set; }
        public string Dimension { get; set; }
        public string Kurztext { get; set; }
        public string GroupID { get; set; }
        public Collection colDBDxmlDaten { get; set; } = new CollectionClass();
        public string KatalogSammlung { get; set; }
        public string DBDUI_INI_Name { get; set; }
        public bool SaveAndStart { get; set; }
        public bool bNotSavedYet { get; set; }
        public bool bDoNotStartDBD { get; set; }
        public object ProductGUID { get; set; }
        public bool bSTLBBauXMLV2 { get; set; }
        public string PositionsTyp { get; set; }
        public bool bDoNotExecuteTerminate { get; set; }
        public string StLBBauIdentsLeitUnter { get; set; }
        public string DinNeu06 { get; set; }
        public double PreisEFBLoehne { get; set; }
        public double PreisEFBStoffe { get; set; }
        public double PreisEFBGeraete { get; set; }
        public double PreisEFBSonstige { get; set; }
        public double ZeitEFBInStunden { get; set; }
        public double PreisEFBNachunternehmer { get; set; }
        public Collection colMaterial { get; set; } = new CollectionClass();
        public Collection colZeitwert { get; set; } = new CollectionClass();
        public Collection colMaschinelleLeistung { get; set; } = new CollectionClass();
        public Collection colBauhilfsstoff { get; set; } = new CollectionClass();
        public Collection colSonstigeKosten { get; set; } = new CollectionClass();
        public Collection colKatalog { get; set; } = new CollectionClass();
        public string Din18 { get; set; }
        public bool bStlbBauOffline { get; set; }
        public string DBDPreisRegion { get; set; }
        public bool IsComplete { get; set; }
        public bool IsValid { get; set; }

        public bool IsLicensed
        {
            get => false;
            set { }
        }

        public void let_ProductGUID(object p0)
        {
            ProductGUID = p0;
        }

        public bool DBD_Wahl() => false;

        public bool DBD_Wahl_V2()
        {
            colDBDxmlDaten = new CollectionClass();
            if (!Online) return false;
            // The chooser belongs to the caller's window, also when the caller waits on a thread of its own.
            Control owner = Control.FromHandle(new IntPtr(HwndParent_dbd));
            bool chosen = false;
            Action choose = () =>
            {
                chosen = ChooseOnline(owner);
                if (chosen) Announce();
            };
            if (owner != null && owner.InvokeRequired) owner.Invoke(choose);
            else choose();
            return chosen;
        }

        public bool Auswahl_Katalog() => false;

        public bool Auswahl_Alle_Kataloge() => false;

        public bool Auswahl_Alle_Kataloge_Combo() => false;

        public bool Auswahl_Alle_Kataloge_Combo_V2()
        {
            ProductGUID = "";
            return false;
        }

        public bool INI_Mapping() => false;

        public bool DBD_Wahl_mit_Vorauswahl() => TakePreselection(true);

        public bool DBD_Textergaenzung_einzeln() => TakePreselection(true);

        public bool DBD_Wahl_mit_Vorauswahl_V2([Optional, DefaultParameterValue(true)] ref bool bDoComplete) => TakePreselection(bDoComplete);

        public bool DBD_Textergaenzung_einzeln_V2([Optional, DefaultParameterValue(true)] ref bool bDoComplete) => TakePreselection(bDoComplete);

        public object DBD_LogOUT() => true;

        public bool myLogOUT(ref string sUser_ID, ref string welcherKatalog) => true;

        /// <summary>
        /// Takes the position preselected by its STLB-Bau ident as chosen: colDBDxmlDaten holds it
        /// alone, with the texts, quantity, unit and price the caller handed in.
        /// </summary>
        private bool TakePreselection(bool bDoComplete)
        {
            colDBDxmlDaten = new CollectionClass();
            if (string.IsNullOrEmpty(StLBBauIdent)) return false;
            var position = new clsDBDxmlStandIn
            {
                StLBBauIdent = StLBBauIdent,
                Kurztext = Kurztext,
                Langtext = Langtext,
                Menge = Menge,
                Dimension = Dimension,
                Preis = Preis,
                KatalogName = KatalogName,
                ProductGUID = ProductGUID,
                IsComplete = bDoComplete,
            };
            object item = position, none = System.Type.Missing;
            colDBDxmlDaten.Add(ref item, ref none, ref none, ref none);
            IsComplete = bDoComplete;
            bNotSavedYet = true;
            return true;
        }

        /// <summary>
        /// The online catalogue's chooser: the STLB-Bau position that the user gives there becomes
        /// colDBDxmlDaten's one position.
        /// </summary>
        private bool ChooseOnline(Control owner)
        {
            using (var chooser = new Form { Name = "STLBBau", Text = "STLB-Bau", Width = 560, Height = 520, StartPosition = FormStartPosition.CenterParent })
            {
                var felder = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
                felder.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
                felder.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
                TextBox Feld(string name, string text, string wert, bool mehrzeilig = false)
                {
                    var feld = new TextBox { Name = name, Text = wert ?? "", Dock = DockStyle.Fill, Multiline = mehrzeilig, Height = mehrzeilig ? 140 : 20 };
                    felder.Controls.Add(new Label { Text = text, AutoSize = true });
                    felder.Controls.Add(feld);
                    return feld;
                }
                TextBox katalog = Feld("txtKatalog", "Katalog", KatalogName);
                TextBox monat = Feld("txtMonat", "Monat", VersionMonth);
                TextBox jahr = Feld("txtJahr", "Jahr", VersionYear);
                TextBox ident = Feld("txtIdent", "STLB-Bau-Ident", "");
                TextBox kurztext = Feld("txtKurztext", "Kurztext", "");
                TextBox langtext = Feld("txtLangtext", "Langtext", "", true);
                TextBox einheit = Feld("txtEinheit", "Einheit", "");
                TextBox preis = Feld("txtPreis", "Preis", "0");
                TextBox lb = Feld("txtLB", "LB", "");
                TextBox din276 = Feld("txtDIN276", "DIN 276", "");
                var uebernehmen = new Button { Name = "btnUebernehmen", Text = "Übernehmen", DialogResult = DialogResult.OK, AutoSize = true };
                var abbrechen = new Button { Name = "btnAbbrechen", Text = "Abbrechen", DialogResult = DialogResult.Cancel, AutoSize = true };
                var knoepfe = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
                knoepfe.Controls.AddRange(new Control[] { abbrechen, uebernehmen });
                chooser.Controls.Add(felder);
                chooser.Controls.Add(knoepfe);
                chooser.AcceptButton = uebernehmen;
                chooser.CancelButton = abbrechen;
                if (chooser.ShowDialog(owner) != DialogResult.OK || ident.Text.Trim() == "") return false;

                var position = new clsDBDxmlStandIn
                {
                    KatalogName = katalog.Text.Trim(),
                    VersionMonth = monat.Text.Trim(),
                    VersionYear = jahr.Text.Trim(),
                    StLBBauIdent = ident.Text.Trim(),
                    Kurztext = kurztext.Text,
                    Langtext = langtext.Text,
                    Dimension = einheit.Text.Trim(),
                    Preis = double.TryParse(preis.Text, out double wert) ? wert : 0,
                    LBNummer = lb.Text.Trim(),
                    DinNeu06 = din276.Text.Trim(),
                    IsComplete = true,
                };
                object item = position, none = Type.Missing;
                colDBDxmlDaten.Add(ref item, ref none, ref none, ref none);
                bNotSavedYet = true;
                return true;
            }
        }

        /// <summary>
        /// Tells the calling application that the online catalogue's data are there.
        /// </summary>
        private void Announce()
        {
            var senderType = enumPOST_SenderType.Modul;
            string sender = "BP_DXML", receiver = (LVExpressKatalog ?? "").StartsWith("APP:") ? LVExpressKatalog.Substring(4) : "";
            var receiverType = enumPOST_ReceiverType.Modul;
            var messageType = enumPOST_MessageType.POST_MESSAGE;
            int id = 0;
            bool network = false, sendBack = false, receiveOff = false;
            string source = "", ids = "";
            object tag = "TAKE_DBD_ONLINE_DATA";
            var area = enumCLIP_StorageArea.BP_CLIP_STORAGE_ALL;
            bp_Post post = new bp_Post();
            post.PostSend(ref senderType, ref sender, ref id, ref receiverType, ref receiver, ref id, ref messageType, ref id, ref network, ref source, ref ids, ref tag, ref area, ref sendBack, ref receiveOff);
        }
    }
}
