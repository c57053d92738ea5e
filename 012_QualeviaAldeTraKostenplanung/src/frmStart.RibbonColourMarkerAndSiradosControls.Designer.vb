Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private WithEvents RibbonButtonBearbeiteAktZeileSchaetzungAktionen As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonFarbeLoeschenAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorFarbeSetzen1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonKostenDIN276StartReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonKalkulationAltImportIntSchnitt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonGrafischeDarstellungKostenplanungReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonUeberschriftEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonCADEinlesenExtSchnitt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonCADDefDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchnelldruckSchaetzungsVergleich As C1.Win.C1Ribbon.RibbonButton

    Private WithEvents RibbonGroupHomeModule As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonStartmenueModuleHome As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonStartmenuApplicationMenuLeft As C1.Win.C1Ribbon.RibbonButton

    Friend WithEvents RibbonButtonPosEinfSirados As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents popmnuPositionSirAdosBaudaten As ToolStripMenuItem
    Friend WithEvents popmnuElementeEinfuegenSirados As ToolStripMenuItem
    Friend WithEvents RibbonButtonNachDIN27618ApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonNeuDIN27618OfSplitButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonNeuDIN27608OfSplitButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonNeuDIN27693OfSplitButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonNeuDIN27681OfSplitButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents popmnuErstelleKorrespondingSchaetzungNachDIN27618 As ToolStripMenuItem
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents lblUeberschriftGridVgl As Label
    Friend WithEvents lblUeberschriftGridNachDINNR As Label
    Friend WithEvents lblUeberschriftGridDetail As Label
    Friend WithEvents lblUeberschriftGridBudgetBuffer As Label
End Class
