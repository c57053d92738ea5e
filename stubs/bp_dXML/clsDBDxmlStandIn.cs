// Stand-in for the DBD / STLB-Bau catalogue chooser clsDBDxml of the outside component bp_dXML
// (a VB6 program over catalogue databases and an online catalogue service, neither of which is
// to be had). It holds what the caller sets. No catalogue can be browsed, so a choice without a
// preselection answers False; a choice preselected by an STLB-Bau ident (DBD_Wahl_mit_Vorauswahl,
// DBD_Textergaenzung_einzeln and their V2 forms) is taken as it stands: colDBDxmlDaten then holds
// that one position. The catalogue licence is never granted (IsLicensed stays False).
namespace bp_dXML
{
    using System.Runtime.InteropServices;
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

        public bool DBD_Wahl_V2() => false;

        public bool Auswahl_Katalog() => false;

        public bool Auswahl_Alle_Kataloge() => false;

        public bool Auswahl_Alle_Kataloge_Combo() => false;

        public bool Auswahl_Alle_Kataloge_Combo_V2() => false;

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
    }
}
