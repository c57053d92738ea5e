Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private WithEvents RibbonSeparatorAppliocationMenu1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonProjektLoeschenKPLApplicdationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchaetzungSpeichernUnterApplicdationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorAppliocationMenu2 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonMenuNeuSchaetzungApplicdationMenu As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonNachDIN27608ApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonListItemLetzteArbeitenHeaderApplicationMenu As C1.Win.C1Ribbon.RibbonListItem
    Private WithEvents RibbonButtonNachDIN27693ApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonLabelLetzteArbeitenApplicationMenu As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonButtonNachDIN27681ApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonNachLBApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuNachEigenerDefApplicationMenu As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonNachAKSApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorAppliocationMenu3 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonMenuDruckenAppliocationMenu As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonSchnelldruckApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchnelldruckInvestApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonDruckenListenApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonListItemLetzteArbeitenDeatailApplicationMenu As C1.Win.C1Ribbon.RibbonListItem
    Private WithEvents RibbonButtonLetzteArbeitDummyApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuProjektdatenStartProjekt As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonProjektNrAendernStartProjekt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonProjektKPLsKopierenStartProjekt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupBearbeitenStart As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonNeuLBSchaetzungStartBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten As C1.Win.C1Ribbon.RibbonSplitButton
    Private WithEvents RibbonMenuSchaetzungCopySchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchaetzungDeleteSchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonTabSchaetzung As C1.Win.C1Ribbon.RibbonTab
    Private WithEvents RibbonGroupBearbeitenSchaetzung As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonSchaetzungRenameSchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupReportsStart As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonDruckenKPLStartReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuSchnelldruckStartReports As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonSchnelldruckGridStartReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchnelldruckInvestStartReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonKostenfortStartReports As C1.Win.C1Ribbon.RibbonButton
End Class
