Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.RibbonButtonDimBearbDatenDienste.Name = "RibbonButtonDimBearbDatenDienste"
        Me.RibbonButtonDimBearbDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonDimBearbDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDimBearbDatenDienste.Text = "Dimensionen bearbeiten"
        Me.RibbonButtonDimBearbDatenDienste.ToolTip = "Bearbeiten des Dimensions-POOLs."
        Me.RibbonButtonKGAnlegenSchaetzungBearbeiten.LargeImage = CType(resources.GetObject("RibbonButtonKGAnlegenSchaetzungBearbeiten.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKGAnlegenSchaetzungBearbeiten.Name = "RibbonButtonKGAnlegenSchaetzungBearbeiten"
        Me.RibbonButtonKGAnlegenSchaetzungBearbeiten.Text = "KG/LB anlegen bzw. bearbeiten"
        Me.RibbonButtonKGAnlegenSchaetzungBearbeiten.ToolTip = "Kostengruppen bzw. Leistungsbereiche<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "anlegen oder bearbeiten.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Auch freie Kostengruppen können<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "angelegt werden."
        Me.RibbonButtonCADDefDienste.LargeImage = CType(resources.GetObject("RibbonButtonCADDefDienste.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADDefDienste.Name = "RibbonButtonCADDefDienste"
        Me.RibbonButtonCADDefDienste.SmallImage = CType(resources.GetObject("RibbonButtonCADDefDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADDefDienste.Text = "CAD definieren"
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupSicherungEinspielenImport)
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupIntSchnittstellenImport)
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupExtSchnittstellenImport)
        Me.RibbonTabImport.Name = "RibbonTabImport"
        Me.RibbonTabImport.Text = "Import"
        Me.RibbonGroupSicherungEinspielenImport.Items.Add(Me.RibbonButtonZurueckSichKPLTeilImportSicherung)
        Me.RibbonGroupSicherungEinspielenImport.Items.Add(Me.RibbonButtonZurueckSichKPLImportSicherung)
        Me.RibbonGroupSicherungEinspielenImport.Items.Add(Me.RibbonButtonZurueckSichProImportSicherung)
        Me.RibbonGroupSicherungEinspielenImport.Items.Add(Me.RibbonButtonZuruecksichernELEKAT)
        Me.RibbonGroupSicherungEinspielenImport.Name = "RibbonGroupSicherungEinspielenImport"
        Me.RibbonGroupSicherungEinspielenImport.Text = "Sicherungen einspielen"
        Me.RibbonButtonZurueckSichKPLTeilImportSicherung.LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichKPLTeilImportSicherung.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZurueckSichKPLTeilImportSicherung.Name = "RibbonButtonZurueckSichKPLTeilImportSicherung"
        Me.RibbonButtonZurueckSichKPLTeilImportSicherung.Text = "Zurücksichern Kostenplanung (Teil)"
        Me.RibbonButtonZurueckSichKPLTeilImportSicherung.ToolTip = "Teilrücksicherung einzelner Schätzungen zu einem Projekt."
        Me.RibbonButtonZurueckSichKPLImportSicherung.LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichKPLImportSicherung.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZurueckSichKPLImportSicherung.Name = "RibbonButtonZurueckSichKPLImportSicherung"
        Me.RibbonButtonZurueckSichKPLImportSicherung.Text = "Zurücksichern Kostenplanung (Projekt)"
        Me.RibbonButtonZurueckSichKPLImportSicherung.ToolTip = resources.GetString("RibbonButtonZurueckSichKPLImportSicherung.ToolTip")
        Me.RibbonButtonZurueckSichProImportSicherung.LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichProImportSicherung.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZurueckSichProImportSicherung.Name = "RibbonButtonZurueckSichProImportSicherung"
        Me.RibbonButtonZurueckSichProImportSicherung.Text = "Zurücksichern Projekt(e)"
        Me.RibbonButtonZurueckSichProImportSicherung.ToolTip = "Zurücksichern von Projekten modulüberegreifend."
        Me.RibbonButtonZuruecksichernELEKAT.LargeImage = CType(resources.GetObject("RibbonButtonZuruecksichernELEKAT.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZuruecksichernELEKAT.Name = "RibbonButtonZuruecksichernELEKAT"
        Me.RibbonButtonZuruecksichernELEKAT.Text = "Zurücksichern Elementkatalog"
        Me.RibbonGroupIntSchnittstellenImport.Items.Add(Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt)
        Me.RibbonGroupIntSchnittstellenImport.Items.Add(Me.RibbonButtonProLVsImportIntSchnitt)
        Me.RibbonGroupIntSchnittstellenImport.Items.Add(Me.RibbonButtonKostenschaetzungAltImportIntSchnitt)
        Me.RibbonGroupIntSchnittstellenImport.Items.Add(Me.RibbonButtonKalkulationAltImportIntSchnitt)
        Me.RibbonGroupIntSchnittstellenImport.Name = "RibbonGroupIntSchnittstellenImport"
        Me.RibbonGroupIntSchnittstellenImport.Text = "Interne Schnittstellen"
        Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt.Name = "RibbonButtonEigenemEXCELFormatImportIntSchnitt"
        Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonEigenemEXCELFormatImportIntSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt.Text = "Eigenes EXCEL-Format importieren"
        Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt.ToolTip = "Import von aus Kostenplanung exportierten EXCEL-Dateien."
        Me.RibbonButtonProLVsImportIntSchnitt.Name = "RibbonButtonProLVsImportIntSchnitt"
        Me.RibbonButtonProLVsImportIntSchnitt.Text = "Projekt / LVs importieren"
        Me.RibbonButtonProLVsImportIntSchnitt.ToolTip = "Erstellen einer Schätzung aus den LVs eines Projektes."
        Me.RibbonButtonKostenschaetzungAltImportIntSchnitt.Name = "RibbonButtonKostenschaetzungAltImportIntSchnitt"
        Me.RibbonButtonKostenschaetzungAltImportIntSchnitt.Text = "AldeTra Kostenschätzung importieren"
        Me.RibbonButtonKostenschaetzungAltImportIntSchnitt.ToolTip = "Import von Schätzungen aus früherer AldeTra-Kostenschätzung."
        Me.RibbonButtonKalkulationAltImportIntSchnitt.Name = "RibbonButtonKalkulationAltImportIntSchnitt"
        Me.RibbonButtonKalkulationAltImportIntSchnitt.Text = "Kalkulation v4.x importieren"
        Me.RibbonButtonKalkulationAltImportIntSchnitt.ToolTip = "Import von Kalkulationen aus früherer AldeTra-Elementkalkulation v4.x"
        Me.RibbonGroupExtSchnittstellenImport.Items.Add(Me.RibbonButtonBKIXMLImportExtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Items.Add(Me.RibbonButtonAMADEUSDatexImportExtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Items.Add(Me.RibbonButtonSIRADOSMDIImportExtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Items.Add(Me.RibbonButtonSAPImportEXtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Items.Add(Me.RibbonButtonCADEinlesenExtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Name = "RibbonGroupExtSchnittstellenImport"
        Me.RibbonGroupExtSchnittstellenImport.Text = "Externe Schnittstellen"
        Me.RibbonButtonBKIXMLImportExtSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonBKIXMLImportExtSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBKIXMLImportExtSchnitt.Name = "RibbonButtonBKIXMLImportExtSchnitt"
        Me.RibbonButtonBKIXMLImportExtSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonBKIXMLImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBKIXMLImportExtSchnitt.Text = "BKI (XML) importieren"
        Me.RibbonButtonBKIXMLImportExtSchnitt.ToolTip = "Importieren von Schätzungen die aus dem BKI-Kostenplaner exportiert wurden."
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonAMADEUSDatexImportExtSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.Name = "RibbonButtonAMADEUSDatexImportExtSchnitt"
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonAMADEUSDatexImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.Text = "AMADEUS (Datex) importieren"
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.ToolTip = "Aus AMADEUS (Datex) exportierte Daten als Schätzung importieren."
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonSIRADOSMDIImportExtSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.Name = "RibbonButtonSIRADOSMDIImportExtSchnitt"
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonSIRADOSMDIImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.Text = "sirAdos (MDI)  importieren"
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.ToolTip = "Aus sirAdos exportierte Daten als Schätzung importieren."
        Me.RibbonButtonSAPImportEXtSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonSAPImportEXtSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSAPImportEXtSchnitt.Name = "RibbonButtonSAPImportEXtSchnitt"
        Me.RibbonButtonSAPImportEXtSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonSAPImportEXtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSAPImportEXtSchnitt.Text = "SAP importieren"
        Me.RibbonButtonSAPImportEXtSchnitt.ToolTip = resources.GetString("RibbonButtonSAPImportEXtSchnitt.ToolTip")
        Me.RibbonButtonCADEinlesenExtSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonCADEinlesenExtSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADEinlesenExtSchnitt.Name = "RibbonButtonCADEinlesenExtSchnitt"
        Me.RibbonButtonCADEinlesenExtSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonCADEinlesenExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEinlesenExtSchnitt.Text = "CAD importieren"
        Me.RibbonTabExport.Groups.Add(Me.RibbonGroupDatensicherungExport)
        Me.RibbonTabExport.Groups.Add(Me.RibbonGroupScnittstellenExport)
        Me.RibbonTabExport.Name = "RibbonTabExport"
        Me.RibbonTabExport.Text = "Export"
        Me.RibbonGroupDatensicherungExport.Items.Add(Me.RibbonButtonSichKPLTeilExportDatensich)
        Me.RibbonGroupDatensicherungExport.Items.Add(Me.RibbonButtonSichKPLExportDatensich)
        Me.RibbonGroupDatensicherungExport.Items.Add(Me.RibbonButtonSichProExportDatensich)
        Me.RibbonGroupDatensicherungExport.Items.Add(Me.RibbonButtonSichernELEKAT)
        Me.RibbonGroupDatensicherungExport.Name = "RibbonGroupDatensicherungExport"
        Me.RibbonGroupDatensicherungExport.Text = "Datensicherung"
        Me.RibbonButtonSichKPLTeilExportDatensich.Name = "RibbonButtonSichKPLTeilExportDatensich"
        Me.RibbonButtonSichKPLTeilExportDatensich.SmallImage = CType(resources.GetObject("RibbonButtonSichKPLTeilExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichKPLTeilExportDatensich.Text = "Sichern Kostenplanung (Teil)"
        Me.RibbonButtonSichKPLTeilExportDatensich.ToolTip = "Teilsicherung einzelner Schätzungen"
        Me.RibbonButtonSichKPLExportDatensich.Name = "RibbonButtonSichKPLExportDatensich"
        Me.RibbonButtonSichKPLExportDatensich.SmallImage = CType(resources.GetObject("RibbonButtonSichKPLExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichKPLExportDatensich.Text = "Sichern Kostenplanung (Projekt)"
        Me.RibbonButtonSichKPLExportDatensich.ToolTip = "Komplettsicherung des Kostenplanungprojektes"
        Me.RibbonButtonSichProExportDatensich.Name = "RibbonButtonSichProExportDatensich"
        Me.RibbonButtonSichProExportDatensich.SmallImage = CType(resources.GetObject("RibbonButtonSichProExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichProExportDatensich.Text = "Sichern Projekt(e)"
        Me.RibbonButtonSichProExportDatensich.ToolTip = "Sichern von Projekten modulübergreifend"
        Me.RibbonButtonSichernELEKAT.LargeImage = CType(resources.GetObject("RibbonButtonSichernELEKAT.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSichernELEKAT.Name = "RibbonButtonSichernELEKAT"
        Me.RibbonButtonSichernELEKAT.Text = "Sichern Elementkatalog"
        Me.RibbonGroupScnittstellenExport.Items.Add(Me.RibbonButtonExpNachExportSchnitt)
        Me.RibbonGroupScnittstellenExport.Items.Add(Me.RibbonButtonLVErstellenExportSchnitt)
        Me.RibbonGroupScnittstellenExport.Name = "RibbonGroupScnittstellenExport"
        Me.RibbonGroupScnittstellenExport.Text = "Schnittstellen"
        Me.RibbonButtonExpNachExportSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonExpNachExportSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpNachExportSchnitt.Name = "RibbonButtonExpNachExportSchnitt"
        Me.RibbonButtonExpNachExportSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonExpNachExportSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpNachExportSchnitt.Text = "Exportieren nach"
        Me.RibbonButtonExpNachExportSchnitt.ToolTip = "Exportieren einer Tabelle in verschiedene Formate"
        Me.RibbonButtonLVErstellenExportSchnitt.LargeImage = CType(resources.GetObject("RibbonButtonLVErstellenExportSchnitt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLVErstellenExportSchnitt.Name = "RibbonButtonLVErstellenExportSchnitt"
        Me.RibbonButtonLVErstellenExportSchnitt.SmallImage = CType(resources.GetObject("RibbonButtonLVErstellenExportSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLVErstellenExportSchnitt.Text = "LV für AVA erstellen"
        Me.RibbonButtonLVErstellenExportSchnitt.ToolTip = "Erstellen eines Leistungsverzeichnisses aus einer Schätzung."
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupFensterelemente)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupSchaetzungstabelleAnsicht)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupAktualisierenAnsicht)
        Me.RibbonTabAnsicht.Name = "RibbonTabAnsicht"
        Me.RibbonTabAnsicht.Text = "Ansicht"
        Me.RibbonGroupFensterelemente.Items.Add(Me.RibbonCheckBoxZusfassAnsichtFensterelemente)
        Me.RibbonGroupFensterelemente.Items.Add(Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente)
        Me.RibbonGroupFensterelemente.Items.Add(Me.RibbonCheckBoxProBaumAnsichtFensterelemente)
        Me.RibbonGroupFensterelemente.Name = "RibbonGroupFensterelemente"
        Me.RibbonGroupFensterelemente.Text = "Fensterelemente"
        Me.RibbonCheckBoxZusfassAnsichtFensterelemente.Name = "RibbonCheckBoxZusfassAnsichtFensterelemente"
        Me.RibbonCheckBoxZusfassAnsichtFensterelemente.Text = "Zusammenfassung anzeigen"
        Me.RibbonCheckBoxZusfassAnsichtFensterelemente.ToolTip = resources.GetString("RibbonCheckBoxZusfassAnsichtFensterelemente.ToolTip")
        Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente.Name = "RibbonCheckBoxBudgetpufferAnsichtFensterelemente"
        Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente.Text = "Budgetpuffer anzeigen"
        Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente.ToolTip = resources.GetString("RibbonCheckBoxBudgetpufferAnsichtFensterelemente.ToolTip")
        Me.RibbonCheckBoxProBaumAnsichtFensterelemente.Name = "RibbonCheckBoxProBaumAnsichtFensterelemente"
        Me.RibbonCheckBoxProBaumAnsichtFensterelemente.Text = "Projektbaum anzeigen"
        Me.RibbonCheckBoxProBaumAnsichtFensterelemente.ToolTip = "Projektbaum ein-/ausblenden.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ausblenden schafft Platz für mehr Spalten,<br" & _
                                                                            ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wenn man an einer speziellen Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "arbeitet."
        Me.RibbonGroupSchaetzungstabelleAnsicht.Items.Add(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab)
        Me.RibbonGroupSchaetzungstabelleAnsicht.Items.Add(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab)
        Me.RibbonGroupSchaetzungstabelleAnsicht.Name = "RibbonGroupSchaetzungstabelleAnsicht"
        Me.RibbonGroupSchaetzungstabelleAnsicht.Text = "Schätzungstabelle"
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonSeparator9)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.LargeImage = CType(resources.GetObject("RibbonMenuAnsichtenAnsichtSchaetzungstab.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Name = "RibbonMenuAnsichtenAnsichtSchaetzungstab"
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Text = "Ansichten"
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.ToolTip = "Verschiedene Schätzungsansichten einstellen."
        Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Name = "RibbonToggleButtonAnsicht1AnsichtSchaetzungstab"
        Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Text = "Tabellenansicht 1"
        Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Name = "RibbonToggleButtonAnsicht2AnsichtSchaetzungstab"
        Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Text = "Tabellenansicht 2"
        Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Name = "RibbonToggleButtonAnsicht3AnsichtSchaetzungstab"
        Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Text = "Tabellenansicht 3"
        Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Name = "RibbonToggleButtonAnsicht4AnsichtSchaetzungstab"
        Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Text = "Tabellenansicht 4"
        Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Name = "RibbonToggleButtonAnsicht5AnsichtSchaetzungstab"
        Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Text = "Tabellenansicht 5"
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle.Name = "RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle"
        Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle.Text = "Ansichten Verwalten"
        Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle.Name = "RibbonButtonStandardansichtAnsichtSchaetzungstabelle"
        Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle.Text = "Auf Standardansicht zurücksetzen"
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonSeparatorFarbeSetzen1)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items.Add(Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.LargeImage = CType(resources.GetObject("RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Name = "RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab"
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Text = "Farbmerker setzen"
        Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.Name = "RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.Tag = "255;0;0"
        Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.Text = "Rot"
        Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.Name = "RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.Tag = "255;255;0"
        Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.Text = "Gelb"
        Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.Name = "RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.Tag = "30;227;51"
        Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.Text = "Grün"
        Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.Name = "RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.Tag = "118;183;255"
        Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.Text = "Blau"
        Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.Name = "RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.Tag = "255;171;0"
        Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.Text = "Orange"
        Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.Name = "RibbonButtonFarbeLoeschenAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.Text = "Farbmerker löschen"
        Me.RibbonSeparatorFarbeSetzen1.Name = "RibbonSeparatorFarbeSetzen1"
        Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.Name = "RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab"
        Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.SmallImage = CType(resources.GetObject("RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.Text = "alle Farbmerker löschen"
        Me.RibbonGroupAktualisierenAnsicht.Items.Add(Me.RibbonButtonSchaetzungAktualisierenAnsicht)
        Me.RibbonGroupAktualisierenAnsicht.Items.Add(Me.RibbonButtonProjektBaumAktualisierenAnsicht)
        Me.RibbonGroupAktualisierenAnsicht.Name = "RibbonGroupAktualisierenAnsicht"
        Me.RibbonGroupAktualisierenAnsicht.Text = "Aktualisieren"
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.LargeImage = CType(resources.GetObject("RibbonButtonSchaetzungAktualisierenAnsicht.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.Name = "RibbonButtonSchaetzungAktualisierenAnsicht"
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungAktualisierenAnsicht.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.Text = "Schätzung aktualisieren"
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.ToolTip = "Neueinlesen der Schätzungsdaten mit Neuberechnung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "der Schätzwerte."
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.LargeImage = CType(resources.GetObject("RibbonButtonProjektBaumAktualisierenAnsicht.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.Name = "RibbonButtonProjektBaumAktualisierenAnsicht"
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.SmallImage = CType(resources.GetObject("RibbonButtonProjektBaumAktualisierenAnsicht.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.Text = "Projektbaum aktualisieren"
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.ToolTip = "Neueinlesen der Projektdaten."
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupModulstartModule)
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupExtrasModule)
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupHomeModule)
        Me.RibbonTabModule.Name = "RibbonTabModule"
        Me.RibbonTabModule.Text = "Module"
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonProjektorganisationModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonAVAModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonKostenmanagerModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonRaumbuchModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonKostenplanungModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonProkosauswertungModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonDokumanagerModuleModulstart)
        Me.RibbonGroupModulstartModule.Items.Add(Me.RibbonButtonDatanormModuleModulstart)
        Me.RibbonGroupModulstartModule.Name = "RibbonGroupModulstartModule"
        Me.RibbonGroupModulstartModule.Text = "Modulstart"
        Me.RibbonButtonProjektorganisationModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonProjektorganisationModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektorganisationModuleModulstart.Name = "RibbonButtonProjektorganisationModuleModulstart"
        Me.RibbonButtonProjektorganisationModuleModulstart.Tag = "PROORG"
        Me.RibbonButtonProjektorganisationModuleModulstart.Text = "Projekt- organisation"
        Me.RibbonButtonProjektorganisationModuleModulstart.ToolTip = "Startet Modul Projektorganisation"
        Me.RibbonButtonAVAModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonAVAModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAVAModuleModulstart.Name = "RibbonButtonAVAModuleModulstart"
        Me.RibbonButtonAVAModuleModulstart.Tag = "AVA"
        Me.RibbonButtonAVAModuleModulstart.Text = "AVA"
        Me.RibbonButtonAVAModuleModulstart.ToolTip = "Startet Modul Ausschreibung"
        Me.RibbonButtonKostenmanagerModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonKostenmanagerModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKostenmanagerModuleModulstart.Name = "RibbonButtonKostenmanagerModuleModulstart"
        Me.RibbonButtonKostenmanagerModuleModulstart.Tag = "KOMA"
        Me.RibbonButtonKostenmanagerModuleModulstart.Text = "Kosten- management"
        Me.RibbonButtonKostenmanagerModuleModulstart.ToolTip = "Startet Modul Kostenmanagement"
        Me.RibbonButtonRaumbuchModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonRaumbuchModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRaumbuchModuleModulstart.Name = "RibbonButtonRaumbuchModuleModulstart"
        Me.RibbonButtonRaumbuchModuleModulstart.Tag = "RAUMBUCH"
        Me.RibbonButtonRaumbuchModuleModulstart.Text = "Raumbuch"
        Me.RibbonButtonRaumbuchModuleModulstart.ToolTip = "Startet Modul Raumbuch"
        Me.RibbonButtonKostenplanungModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonKostenplanungModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKostenplanungModuleModulstart.Name = "RibbonButtonKostenplanungModuleModulstart"
        Me.RibbonButtonKostenplanungModuleModulstart.Tag = "KPL"
        Me.RibbonButtonKostenplanungModuleModulstart.Text = "Kosten- planung"
        Me.RibbonButtonKostenplanungModuleModulstart.ToolTip = "Startet eine weitere Instanz des Modul Kostenplanung"
        Me.RibbonButtonProkosauswertungModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonProkosauswertungModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProkosauswertungModuleModulstart.Name = "RibbonButtonProkosauswertungModuleModulstart"
        Me.RibbonButtonProkosauswertungModuleModulstart.Tag = "PROKOS"
        Me.RibbonButtonProkosauswertungModuleModulstart.Text = "Projektkosten- auswertung"
        Me.RibbonButtonProkosauswertungModuleModulstart.ToolTip = "Startet Modul Projektkostenauswertung"
        Me.RibbonButtonDokumanagerModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonDokumanagerModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDokumanagerModuleModulstart.Name = "RibbonButtonDokumanagerModuleModulstart"
        Me.RibbonButtonDokumanagerModuleModulstart.Tag = "DOKU"
        Me.RibbonButtonDokumanagerModuleModulstart.Text = "Dokumanager"
        Me.RibbonButtonDokumanagerModuleModulstart.ToolTip = "Startet Modul Dokumentenmanagement"
        Me.RibbonButtonDatanormModuleModulstart.LargeImage = CType(resources.GetObject("RibbonButtonDatanormModuleModulstart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDatanormModuleModulstart.Name = "RibbonButtonDatanormModuleModulstart"
        Me.RibbonButtonDatanormModuleModulstart.Tag = "DATANORM"
        Me.RibbonButtonDatanormModuleModulstart.Text = "Datanorm"
        Me.RibbonButtonDatanormModuleModulstart.ToolTip = "Startet Modul Datanorm"
        Me.RibbonGroupExtrasModule.Items.Add(Me.RibbonButtonAdressenModuleExtras)
        Me.RibbonGroupExtrasModule.Items.Add(Me.RibbonButtonListengeneratorModuleExtras)
        Me.RibbonGroupExtrasModule.Items.Add(Me.RibbonButtonStammtexteModuleExtras)
        Me.RibbonGroupExtrasModule.Items.Add(Me.RibbonButtonElementkatalogModuleExtras)
        Me.RibbonGroupExtrasModule.Name = "RibbonGroupExtrasModule"
        Me.RibbonGroupExtrasModule.Text = "Extras"
        Me.RibbonButtonAdressenModuleExtras.LargeImage = CType(resources.GetObject("RibbonButtonAdressenModuleExtras.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAdressenModuleExtras.Name = "RibbonButtonAdressenModuleExtras"
        Me.RibbonButtonAdressenModuleExtras.Tag = "ADR"
        Me.RibbonButtonAdressenModuleExtras.Text = "Adressen"
        Me.RibbonButtonAdressenModuleExtras.ToolTip = "Startet Adressverwaltung"
        Me.RibbonButtonListengeneratorModuleExtras.LargeImage = CType(resources.GetObject("RibbonButtonListengeneratorModuleExtras.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonListengeneratorModuleExtras.Name = "RibbonButtonListengeneratorModuleExtras"
        Me.RibbonButtonListengeneratorModuleExtras.Tag = "DESGEN"
        Me.RibbonButtonListengeneratorModuleExtras.Text = "Listen- generator"
        Me.RibbonButtonListengeneratorModuleExtras.ToolTip = "Startet Drucklistengenerator"
        Me.RibbonButtonStammtexteModuleExtras.LargeImage = CType(resources.GetObject("RibbonButtonStammtexteModuleExtras.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStammtexteModuleExtras.Name = "RibbonButtonStammtexteModuleExtras"
        Me.RibbonButtonStammtexteModuleExtras.Text = "Stammtexte"
        Me.RibbonButtonStammtexteModuleExtras.ToolTip = "Startet Stammtexte"
        Me.RibbonButtonElementkatalogModuleExtras.LargeImage = CType(resources.GetObject("RibbonButtonElementkatalogModuleExtras.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElementkatalogModuleExtras.Name = "RibbonButtonElementkatalogModuleExtras"
        Me.RibbonButtonElementkatalogModuleExtras.Text = "Elementkatalog"
        Me.RibbonButtonElementkatalogModuleExtras.ToolTip = "Startet Elementkatalog"
        Me.RibbonGroupHomeModule.Items.Add(Me.RibbonButtonStartmenueModuleHome)
        Me.RibbonGroupHomeModule.Name = "RibbonGroupHomeModule"
        Me.RibbonGroupHomeModule.Text = "Home"
        Me.RibbonButtonStartmenueModuleHome.LargeImage = CType(resources.GetObject("RibbonButtonStartmenueModuleHome.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStartmenueModuleHome.Name = "RibbonButtonStartmenueModuleHome"
        Me.RibbonButtonStartmenueModuleHome.SmallImage = CType(resources.GetObject("RibbonButtonStartmenueModuleHome.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStartmenueModuleHome.Text = "Startmenü"
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        CType(Me.C1StatusBar, C1.Framework.XView).AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar.LeftPaneItems.Add(Me.RibbonPBFortschritt)
        Me.C1StatusBar.LeftPaneItems.Add(Me.RibbonLabelAktDetailAnz)
        Me.C1StatusBar.Location = New System.Drawing.Point(0, 657)
        Me.C1StatusBar.Name = "C1StatusBar"
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonLabelBruttoNetto)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonSeparatorBruttoNetto)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonLabelAktiveSchaetzung)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonSeparatorAktiveSchaetzung)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonLabelPhaseSchaetzung)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonSeparatorPhaseSchaetzung)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonLabelLesestatus)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonSeparatorLesestatus)
        Me.C1StatusBar.RightPaneItems.Add(Me.RibbonLabelPosition)
        Me.C1StatusBar.Size = New System.Drawing.Size(1036, 22)
        Me.C1ThemeController1.SetTheme(Me.C1StatusBar, "(default)")
        Me.RibbonPBFortschritt.Name = "RibbonPBFortschritt"
        Me.RibbonPBFortschritt.Step = 1
        Me.RibbonLabelAktDetailAnz.Name = "RibbonLabelAktDetailAnz"
        Me.RibbonLabelAktDetailAnz.Text = "RibbonLabelAktDetailAnz"
        Me.RibbonLabelBruttoNetto.Name = "RibbonLabelBruttoNetto"
        Me.RibbonLabelBruttoNetto.Text = "RibbonLabelBruttoNetto"
        Me.RibbonSeparatorBruttoNetto.Name = "RibbonSeparatorBruttoNetto"
        Me.RibbonLabelAktiveSchaetzung.Name = "RibbonLabelAktiveSchaetzung"
        Me.RibbonLabelAktiveSchaetzung.Text = "RibbonLabelAktiveSchaetzung"
        Me.RibbonSeparatorAktiveSchaetzung.Name = "RibbonSeparatorAktiveSchaetzung"
        Me.RibbonLabelPhaseSchaetzung.Name = "RibbonLabelPhaseSchaetzung"
        Me.RibbonLabelPhaseSchaetzung.Text = "RibbonLabelPhaseSchaetzung"
        Me.RibbonSeparatorPhaseSchaetzung.Name = "RibbonSeparatorPhaseSchaetzung"
        Me.RibbonLabelLesestatus.Name = "RibbonLabelLesestatus"
        Me.RibbonLabelLesestatus.Text = "RibbonLabelLesestatus"
        Me.RibbonSeparatorLesestatus.Name = "RibbonSeparatorLesestatus"
        Me.RibbonLabelPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RibbonLabelPosition.Name = "RibbonLabelPosition"
        Me.RibbonLabelPosition.Text = "RibbonLabelPosition"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1036, 706)
        Me.Controls.Add(Me.C1StatusBar)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Controls.Add(Me.SplitConMain)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MainMenu
        Me.MinimumSize = New System.Drawing.Size(200, 250)
        Me.Name = "frmStart"
        Me.Text = "Kostenplanung"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.ToolTipC1FlexGridClassicDetail.SetToolTip(Me, "Ansicht 1..5")
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.SplitConMain.Panel1.ResumeLayout(False)
        Me.SplitConMain.Panel2.ResumeLayout(False)
        CType(Me.SplitConMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitConMain.ResumeLayout(False)
        Me.PanelNavBar.ResumeLayout(False)
        Me.SplitConRight.Panel1.ResumeLayout(False)
        Me.SplitConRight.Panel1.PerformLayout()
        Me.SplitConRight.Panel2.ResumeLayout(False)
        Me.SplitConRight.Panel2.PerformLayout()
        CType(Me.SplitConRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitConRight.ResumeLayout(False)
        Me.PanelTree.ResumeLayout(False)
        Me.TabControlTrees.ResumeLayout(False)
        Me.TabPageProjekte.ResumeLayout(False)
        Me.ContextMenuTVProjekte.ResumeLayout(False)
        Me.TabPageHierarchie.ResumeLayout(False)
        Me.PanelKoVgl.ResumeLayout(False)
        Me.PanelKoVgl.PerformLayout()
        CType(Me.C1FlexGridClassicVgl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelKo.ResumeLayout(False)
        Me.SplitConHorzMain.Panel1.ResumeLayout(False)
        Me.SplitConHorzMain.Panel1.PerformLayout()
        Me.SplitConHorzMain.Panel2.ResumeLayout(False)
        CType(Me.SplitConHorzMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitConHorzMain.ResumeLayout(False)
        CType(Me.C1FlexGridClassicNachDINNR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitConHorzUnten.Panel1.ResumeLayout(False)
        Me.SplitConHorzUnten.Panel2.ResumeLayout(False)
        CType(Me.SplitConHorzUnten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitConHorzUnten.ResumeLayout(False)
        Me.grpBoxINFOVglPros.ResumeLayout(False)
        CType(Me.C1FlexGridClassicVglProINFO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxPreisVglPros.ResumeLayout(False)
        Me.grpBoxPreisVglPros.PerformLayout()
        Me.grpBoxInEPorSchaetzwert.ResumeLayout(False)
        Me.grpBoxInEPorSchaetzwert.PerformLayout()
        CType(Me.C1FlexGridClassicDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuFlexDetail.ResumeLayout(False)
        CType(Me.C1FlexBudgetPuffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPro.ResumeLayout(False)
        CType(Me.Axbp_Projekt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ContextMenuFlexDetailVglPro.ResumeLayout(False)
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
