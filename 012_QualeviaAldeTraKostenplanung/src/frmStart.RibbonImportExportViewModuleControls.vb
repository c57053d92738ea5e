' Declares the ribbon controls that the frmStart form uses for import, export, view and
' module-launch commands. Every field is declared WithEvents, so procedures of this class can take
' its events through Handles clauses, and assigning a new control to a field moves those handlers
' to it. The declarations create no objects: each field is Nothing until an instance is assigned,
' and using it before then raises a NullReferenceException.
Imports BPCoreLib

Imports C1.Win.C1FlexGrid

Partial Public Class frmStart
	Inherits C1.Win.C1Ribbon.C1RibbonForm

	''' <summary>
	''' These import groups and buttons are declared without an import tab of their own in this
	''' file, so whichever tab holds them must be set where the controls are built.
	''' </summary>
	Private WithEvents RibbonGroupExtSchnittstellenImport As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonGroupDatenbankDaten As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonKostenschaetzungAltImportIntSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonProLVsImportIntSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonEigenemEXCELFormatImportIntSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonBKIXMLImportExtSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonAMADEUSDatexImportExtSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonSIRADOSMDIImportExtSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonSAPImportEXtSchnitt As C1.Win.C1Ribbon.RibbonButton

	''' <summary>
	''' The export tab splits its buttons into a data-backup group and an interface group.
	''' </summary>
	Private WithEvents RibbonTabExport As C1.Win.C1Ribbon.RibbonTab
	Private WithEvents RibbonGroupDatensicherungExport As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonSichKPLExportDatensich As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonSichKPLTeilExportDatensich As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonSichProExportDatensich As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonGroupScnittstellenExport As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonExpNachExportSchnitt As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonLVErstellenExportSchnitt As C1.Win.C1Ribbon.RibbonButton

	''' <summary>
	''' The view tab mixes check boxes, which hold a checked state between clicks, with plain
	''' refresh buttons.
	''' </summary>
	Private WithEvents RibbonTabAnsicht As C1.Win.C1Ribbon.RibbonTab
	Private WithEvents RibbonGroupFensterelemente As C1.Win.C1Ribbon.RibbonGroup
	''' <summary>
	''' Being RibbonCheckBox fields, their Checked value, not just a click, gives the current choice
	''' for each window element.
	''' </summary>
	Private WithEvents RibbonCheckBoxBudgetpufferAnsichtFensterelemente As C1.Win.C1Ribbon.RibbonCheckBox
	Private WithEvents RibbonCheckBoxProBaumAnsichtFensterelemente As C1.Win.C1Ribbon.RibbonCheckBox
	Private WithEvents RibbonGroupAktualisierenAnsicht As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonSchaetzungAktualisierenAnsicht As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonProjektBaumAktualisierenAnsicht As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonGroupNavigationSchaetzung As C1.Win.C1Ribbon.RibbonGroup

	''' <summary>
	''' The module tab holds one start button per module plus a separate extras group.
	''' </summary>
	Private WithEvents RibbonTabModule As C1.Win.C1Ribbon.RibbonTab
	Private WithEvents RibbonGroupModulstartModule As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonProjektorganisationModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonAVAModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonKostenmanagerModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonRaumbuchModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonKostenplanungModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonProkosauswertungModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonDokumanagerModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonDatanormModuleModulstart As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonGroupExtrasModule As C1.Win.C1Ribbon.RibbonGroup
	Private WithEvents RibbonButtonAdressenModuleExtras As C1.Win.C1Ribbon.RibbonButton
	Private WithEvents RibbonButtonListengeneratorModuleExtras As C1.Win.C1Ribbon.RibbonButton

End Class
