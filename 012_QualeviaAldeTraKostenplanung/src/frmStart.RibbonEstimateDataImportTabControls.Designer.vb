Imports C1.Win.C1Ribbon

Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private WithEvents RibbonButtonAllgemeineOptsApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonKostenkennwerteEingebSchaetzungBearb As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupKGLBEinfSchätzungStruktur As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonLosEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBTEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonKG_LBEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFreieEingabeEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupAktionenSchaetzung As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonCutSchaetzungAktionen As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonCopySchaetzungAktionen As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonPasteSchaetzungAktionen As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorSchaetzungAktionen1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonDelZeilenSchaetzungAktion As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSetZeileZurueckSchaetzungAktionen As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonTabDaten As C1.Win.C1Ribbon.RibbonTab
    Private WithEvents RibbonGroupWerteDaten As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonSchaetzpreisanpassungDatenWerte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBudgetwertNeuDatenWerte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonBudgetwertNULLDatenWerte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBudgetNachSchaetzwertDatenWerte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchaetzwertNachBudgetDatenWerte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonCheckBoxBudgetspalteSperrenDatenWerte As C1.Win.C1Ribbon.RibbonCheckBox
    Private WithEvents RibbonGroupVglProjekteDaten As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonVglProHinzuDatenVergleichsprojekte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonVglProEntfDatenVergleichsprojekte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonVglProNeuDatenVergleichsprojekte As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupDiensteDaten As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonDelNULLWertZeilenDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonDINBezReorgDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonDimBearbDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonTabImport As C1.Win.C1Ribbon.RibbonTab
    Private WithEvents RibbonGroupSicherungEinspielenImport As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonZurueckSichKPLImportSicherung As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonZurueckSichKPLTeilImportSicherung As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonZurueckSichProImportSicherung As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupIntSchnittstellenImport As C1.Win.C1Ribbon.RibbonGroup
End Class
