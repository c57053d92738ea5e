Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private WithEvents RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator9 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonStandardansichtAnsichtSchaetzungstabelle As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorHelp2 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonSoftwareServiceHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuQualeviaImInternet As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonProduktInformationHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator10 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonKontakteHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchulungHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonOnlineBestellungHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonQualeviaHomepageHelp As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator12 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonMenuEinstellungenSchaetzungAktionen As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonToggleButtonAktivOrNotSchaetzungAktionen As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonSeparator13 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonMenuPhaseZuordnenSchaetzungAktionen As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonStammtexteModuleExtras As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonElementkatalogModuleExtras As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroupBearbeiten2Start As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonSuchenKPLStartBearbeiten2 As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuFilterKPLStartBearbeiten2 As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonFilterNachNummerKPLStartBearbeiten2 As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonStrukturfilterKPLStartBearbeiten2 As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonHierarchieKomplettAufSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonNachELEMENTEApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonPosEinfSTLBBauSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchnelldruckNachLBDINApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonElementeDBDEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSichernELEKAT As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonZuruecksichernELEKAT As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonSchnelldruckNachLBDINStartReports As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonNeuNachEigeneKGStartBearbeiten As C1.Win.C1Ribbon.RibbonButton

End Class
