Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        CType(Me.RibbonButtonDimBearbDatenDienste, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonDimBearbDatenDienste"
        CType(Me.RibbonButtonDimBearbDatenDienste, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonDimBearbDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDimBearbDatenDienste.Text = "Dimensionen bearbeiten"
        CType(Me.RibbonButtonDimBearbDatenDienste, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Bearbeiten des Dimensions-POOLs."
        CType(Me.RibbonButtonKGAnlegenSchaetzungBearbeiten, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonKGAnlegenSchaetzungBearbeiten.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonKGAnlegenSchaetzungBearbeiten, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonKGAnlegenSchaetzungBearbeiten"
        Me.RibbonButtonKGAnlegenSchaetzungBearbeiten.Text = "KG/LB anlegen bzw. bearbeiten"
        CType(Me.RibbonButtonKGAnlegenSchaetzungBearbeiten, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Kostengruppen bzw. Leistungsbereiche<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "anlegen oder bearbeiten.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Auch freie Kostengruppen können<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "angelegt werden."
        CType(Me.RibbonButtonCADDefDienste, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonCADDefDienste.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonCADDefDienste, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonCADDefDienste"
        CType(Me.RibbonButtonCADDefDienste, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonCADDefDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADDefDienste.Text = "CAD definieren"
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupSicherungEinspielenImport)
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupIntSchnittstellenImport)
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupExtSchnittstellenImport)
        Me.RibbonTabImport.Name = "RibbonTabImport"
        Me.RibbonTabImport.Text = "Import"
        CType(Me.RibbonGroupSicherungEinspielenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonZurueckSichKPLTeilImportSicherung)
        CType(Me.RibbonGroupSicherungEinspielenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonZurueckSichKPLImportSicherung)
        CType(Me.RibbonGroupSicherungEinspielenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonZurueckSichProImportSicherung)
        CType(Me.RibbonGroupSicherungEinspielenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonZuruecksichernELEKAT)
        Me.RibbonGroupSicherungEinspielenImport.Name = "RibbonGroupSicherungEinspielenImport"
        Me.RibbonGroupSicherungEinspielenImport.Text = "Sicherungen einspielen"
        CType(Me.RibbonButtonZurueckSichKPLTeilImportSicherung, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichKPLTeilImportSicherung.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonZurueckSichKPLTeilImportSicherung, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonZurueckSichKPLTeilImportSicherung"
        Me.RibbonButtonZurueckSichKPLTeilImportSicherung.Text = "Zurücksichern Kostenplanung (Teil)"
        CType(Me.RibbonButtonZurueckSichKPLTeilImportSicherung, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Teilrücksicherung einzelner Schätzungen zu einem Projekt."
        CType(Me.RibbonButtonZurueckSichKPLImportSicherung, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichKPLImportSicherung.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonZurueckSichKPLImportSicherung, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonZurueckSichKPLImportSicherung"
        Me.RibbonButtonZurueckSichKPLImportSicherung.Text = "Zurücksichern Kostenplanung (Projekt)"
        CType(Me.RibbonButtonZurueckSichKPLImportSicherung, C1.Win.C1Ribbon.RibbonButton).ToolTip = resources.GetString("RibbonButtonZurueckSichKPLImportSicherung.ToolTip")
        CType(Me.RibbonButtonZurueckSichProImportSicherung, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonZurueckSichProImportSicherung.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonZurueckSichProImportSicherung, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonZurueckSichProImportSicherung"
        Me.RibbonButtonZurueckSichProImportSicherung.Text = "Zurücksichern Projekt(e)"
        CType(Me.RibbonButtonZurueckSichProImportSicherung, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Zurücksichern von Projekten modulüberegreifend."
        CType(Me.RibbonButtonZuruecksichernELEKAT, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonZuruecksichernELEKAT.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonZuruecksichernELEKAT, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonZuruecksichernELEKAT"
        Me.RibbonButtonZuruecksichernELEKAT.Text = "Zurücksichern Elementkatalog"
        CType(Me.RibbonGroupIntSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt)
        CType(Me.RibbonGroupIntSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonProLVsImportIntSchnitt)
        CType(Me.RibbonGroupIntSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonKostenschaetzungAltImportIntSchnitt)
        CType(Me.RibbonGroupIntSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonKalkulationAltImportIntSchnitt)
        Me.RibbonGroupIntSchnittstellenImport.Name = "RibbonGroupIntSchnittstellenImport"
        Me.RibbonGroupIntSchnittstellenImport.Text = "Interne Schnittstellen"
        CType(Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonEigenemEXCELFormatImportIntSchnitt"
        CType(Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonEigenemEXCELFormatImportIntSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt.Text = "Eigenes EXCEL-Format importieren"
        CType(Me.RibbonButtonEigenemEXCELFormatImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Import von aus Kostenplanung exportierten EXCEL-Dateien."
        CType(Me.RibbonButtonProLVsImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonProLVsImportIntSchnitt"
        Me.RibbonButtonProLVsImportIntSchnitt.Text = "Projekt / LVs importieren"
        CType(Me.RibbonButtonProLVsImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Erstellen einer Schätzung aus den LVs eines Projektes."
        CType(Me.RibbonButtonKostenschaetzungAltImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonKostenschaetzungAltImportIntSchnitt"
        Me.RibbonButtonKostenschaetzungAltImportIntSchnitt.Text = "AldeTra Kostenschätzung importieren"
        CType(Me.RibbonButtonKostenschaetzungAltImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Import von Schätzungen aus früherer AldeTra-Kostenschätzung."
        CType(Me.RibbonButtonKalkulationAltImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonKalkulationAltImportIntSchnitt"
        Me.RibbonButtonKalkulationAltImportIntSchnitt.Text = "Kalkulation v4.x importieren"
        CType(Me.RibbonButtonKalkulationAltImportIntSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Import von Kalkulationen aus früherer AldeTra-Elementkalkulation v4.x"
        CType(Me.RibbonGroupExtSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonBKIXMLImportExtSchnitt)
        CType(Me.RibbonGroupExtSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonAMADEUSDatexImportExtSchnitt)
        CType(Me.RibbonGroupExtSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSIRADOSMDIImportExtSchnitt)
        CType(Me.RibbonGroupExtSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSAPImportEXtSchnitt)
        CType(Me.RibbonGroupExtSchnittstellenImport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonCADEinlesenExtSchnitt)
        Me.RibbonGroupExtSchnittstellenImport.Name = "RibbonGroupExtSchnittstellenImport"
        Me.RibbonGroupExtSchnittstellenImport.Text = "Externe Schnittstellen"
        CType(Me.RibbonButtonBKIXMLImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonBKIXMLImportExtSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonBKIXMLImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonBKIXMLImportExtSchnitt"
        CType(Me.RibbonButtonBKIXMLImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonBKIXMLImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBKIXMLImportExtSchnitt.Text = "BKI (XML) importieren"
        CType(Me.RibbonButtonBKIXMLImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Importieren von Schätzungen die aus dem BKI-Kostenplaner exportiert wurden."
        CType(Me.RibbonButtonAMADEUSDatexImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonAMADEUSDatexImportExtSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonAMADEUSDatexImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonAMADEUSDatexImportExtSchnitt"
        CType(Me.RibbonButtonAMADEUSDatexImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonAMADEUSDatexImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAMADEUSDatexImportExtSchnitt.Text = "AMADEUS (Datex) importieren"
        CType(Me.RibbonButtonAMADEUSDatexImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Aus AMADEUS (Datex) exportierte Daten als Schätzung importieren."
        CType(Me.RibbonButtonSIRADOSMDIImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonSIRADOSMDIImportExtSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonSIRADOSMDIImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSIRADOSMDIImportExtSchnitt"
        CType(Me.RibbonButtonSIRADOSMDIImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSIRADOSMDIImportExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSIRADOSMDIImportExtSchnitt.Text = "sirAdos (MDI)  importieren"
        CType(Me.RibbonButtonSIRADOSMDIImportExtSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Aus sirAdos exportierte Daten als Schätzung importieren."
        CType(Me.RibbonButtonSAPImportEXtSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonSAPImportEXtSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonSAPImportEXtSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSAPImportEXtSchnitt"
        CType(Me.RibbonButtonSAPImportEXtSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSAPImportEXtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSAPImportEXtSchnitt.Text = "SAP importieren"
        CType(Me.RibbonButtonSAPImportEXtSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = resources.GetString("RibbonButtonSAPImportEXtSchnitt.ToolTip")
        CType(Me.RibbonButtonCADEinlesenExtSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonCADEinlesenExtSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonCADEinlesenExtSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonCADEinlesenExtSchnitt"
        CType(Me.RibbonButtonCADEinlesenExtSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonCADEinlesenExtSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEinlesenExtSchnitt.Text = "CAD importieren"
        Me.RibbonTabExport.Groups.Add(Me.RibbonGroupDatensicherungExport)
        Me.RibbonTabExport.Groups.Add(Me.RibbonGroupScnittstellenExport)
        Me.RibbonTabExport.Name = "RibbonTabExport"
        Me.RibbonTabExport.Text = "Export"
        CType(Me.RibbonGroupDatensicherungExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSichKPLTeilExportDatensich)
        CType(Me.RibbonGroupDatensicherungExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSichKPLExportDatensich)
        CType(Me.RibbonGroupDatensicherungExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSichProExportDatensich)
        CType(Me.RibbonGroupDatensicherungExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSichernELEKAT)
        Me.RibbonGroupDatensicherungExport.Name = "RibbonGroupDatensicherungExport"
        Me.RibbonGroupDatensicherungExport.Text = "Datensicherung"
        CType(Me.RibbonButtonSichKPLTeilExportDatensich, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSichKPLTeilExportDatensich"
        CType(Me.RibbonButtonSichKPLTeilExportDatensich, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSichKPLTeilExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichKPLTeilExportDatensich.Text = "Sichern Kostenplanung (Teil)"
        CType(Me.RibbonButtonSichKPLTeilExportDatensich, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Teilsicherung einzelner Schätzungen"
        CType(Me.RibbonButtonSichKPLExportDatensich, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSichKPLExportDatensich"
        CType(Me.RibbonButtonSichKPLExportDatensich, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSichKPLExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichKPLExportDatensich.Text = "Sichern Kostenplanung (Projekt)"
        CType(Me.RibbonButtonSichKPLExportDatensich, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Komplettsicherung des Kostenplanungprojektes"
        CType(Me.RibbonButtonSichProExportDatensich, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSichProExportDatensich"
        CType(Me.RibbonButtonSichProExportDatensich, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSichProExportDatensich.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSichProExportDatensich.Text = "Sichern Projekt(e)"
        CType(Me.RibbonButtonSichProExportDatensich, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Sichern von Projekten modulübergreifend"
        CType(Me.RibbonButtonSichernELEKAT, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonSichernELEKAT.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonSichernELEKAT, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSichernELEKAT"
        Me.RibbonButtonSichernELEKAT.Text = "Sichern Elementkatalog"
        CType(Me.RibbonGroupScnittstellenExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonExpNachExportSchnitt)
        CType(Me.RibbonGroupScnittstellenExport.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonLVErstellenExportSchnitt)
        Me.RibbonGroupScnittstellenExport.Name = "RibbonGroupScnittstellenExport"
        Me.RibbonGroupScnittstellenExport.Text = "Schnittstellen"
        CType(Me.RibbonButtonExpNachExportSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonExpNachExportSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonExpNachExportSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonExpNachExportSchnitt"
        CType(Me.RibbonButtonExpNachExportSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonExpNachExportSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpNachExportSchnitt.Text = "Exportieren nach"
        CType(Me.RibbonButtonExpNachExportSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Exportieren einer Tabelle in verschiedene Formate"
        CType(Me.RibbonButtonLVErstellenExportSchnitt, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonLVErstellenExportSchnitt.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonLVErstellenExportSchnitt, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonLVErstellenExportSchnitt"
        CType(Me.RibbonButtonLVErstellenExportSchnitt, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonLVErstellenExportSchnitt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLVErstellenExportSchnitt.Text = "LV für AVA erstellen"
        CType(Me.RibbonButtonLVErstellenExportSchnitt, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Erstellen eines Leistungsverzeichnisses aus einer Schätzung."
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupFensterelemente)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupSchaetzungstabelleAnsicht)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroupAktualisierenAnsicht)
        Me.RibbonTabAnsicht.Name = "RibbonTabAnsicht"
        Me.RibbonTabAnsicht.Text = "Ansicht"
        CType(Me.RibbonGroupFensterelemente.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonCheckBoxZusfassAnsichtFensterelemente)
        CType(Me.RibbonGroupFensterelemente.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente)
        CType(Me.RibbonGroupFensterelemente.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonCheckBoxProBaumAnsichtFensterelemente)
        Me.RibbonGroupFensterelemente.Name = "RibbonGroupFensterelemente"
        Me.RibbonGroupFensterelemente.Text = "Fensterelemente"
        CType(Me.RibbonCheckBoxZusfassAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonCheckBoxZusfassAnsichtFensterelemente"
        CType(Me.RibbonCheckBoxZusfassAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonButton).Text = "Zusammenfassung anzeigen"
        CType(Me.RibbonCheckBoxZusfassAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).ToolTip = resources.GetString("RibbonCheckBoxZusfassAnsichtFensterelemente.ToolTip")
        CType(Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonCheckBoxBudgetpufferAnsichtFensterelemente"
        CType(Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonButton).Text = "Budgetpuffer anzeigen"
        CType(Me.RibbonCheckBoxBudgetpufferAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).ToolTip = resources.GetString("RibbonCheckBoxBudgetpufferAnsichtFensterelemente.ToolTip")
        CType(Me.RibbonCheckBoxProBaumAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonCheckBoxProBaumAnsichtFensterelemente"
        CType(Me.RibbonCheckBoxProBaumAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonButton).Text = "Projektbaum anzeigen"
        CType(Me.RibbonCheckBoxProBaumAnsichtFensterelemente, C1.Win.C1Ribbon.RibbonItem).ToolTip = "Projektbaum ein-/ausblenden.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ausblenden schafft Platz für mehr Spalten,<br" & _
                                                                            ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wenn man an einer speziellen Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "arbeitet."
        CType(Me.RibbonGroupSchaetzungstabelleAnsicht.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab)
        CType(Me.RibbonGroupSchaetzungstabelleAnsicht.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab)
        Me.RibbonGroupSchaetzungstabelleAnsicht.Name = "RibbonGroupSchaetzungstabelleAnsicht"
        Me.RibbonGroupSchaetzungstabelleAnsicht.Text = "Schätzungstabelle"
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonSeparator9)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).LargeImage = CType(resources.GetObject("RibbonMenuAnsichtenAnsichtSchaetzungstab.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonMenuAnsichtenAnsichtSchaetzungstab"
        Me.RibbonMenuAnsichtenAnsichtSchaetzungstab.Text = "Ansichten"
        CType(Me.RibbonMenuAnsichtenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).ToolTip = "Verschiedene Schätzungsansichten einstellen."
        CType(Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonToggleButtonAnsicht1AnsichtSchaetzungstab"
        CType(Me.RibbonToggleButtonAnsicht1AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonButton).Text = "Tabellenansicht 1"
        CType(Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonToggleButtonAnsicht2AnsichtSchaetzungstab"
        CType(Me.RibbonToggleButtonAnsicht2AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonButton).Text = "Tabellenansicht 2"
        CType(Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonToggleButtonAnsicht3AnsichtSchaetzungstab"
        CType(Me.RibbonToggleButtonAnsicht3AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonButton).Text = "Tabellenansicht 3"
        CType(Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonToggleButtonAnsicht4AnsichtSchaetzungstab"
        CType(Me.RibbonToggleButtonAnsicht4AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonButton).Text = "Tabellenansicht 4"
        CType(Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonToggleButtonAnsicht5AnsichtSchaetzungstab"
        CType(Me.RibbonToggleButtonAnsicht5AnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonButton).Text = "Tabellenansicht 5"
        CType(Me.RibbonSeparator9, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparator9"
        CType(Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle"
        Me.RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle.Text = "Ansichten Verwalten"
        CType(Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonStandardansichtAnsichtSchaetzungstabelle"
        Me.RibbonButtonStandardansichtAnsichtSchaetzungstabelle.Text = "Auf Standardansicht zurücksetzen"
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonSeparatorFarbeSetzen1)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonDropDownBase).Items.Add(Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).LargeImage = CType(resources.GetObject("RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab"
        Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Text = "Farbmerker setzen"
        CType(Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Tag = "255;0;0"
        Me.RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.Text = "Rot"
        CType(Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Tag = "255;255;0"
        Me.RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.Text = "Gelb"
        CType(Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Tag = "30;227;51"
        Me.RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.Text = "Grün"
        CType(Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Tag = "118;183;255"
        Me.RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.Text = "Blau"
        CType(Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Tag = "255;171;0"
        Me.RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.Text = "Orange"
        CType(Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeLoeschenAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.Text = "Farbmerker löschen"
        CType(Me.RibbonSeparatorFarbeSetzen1, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparatorFarbeSetzen1"
        CType(Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab"
        CType(Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab, C1.Win.C1Ribbon.RibbonItem).SmallImage = CType(resources.GetObject("RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.Text = "alle Farbmerker löschen"
        CType(Me.RibbonGroupAktualisierenAnsicht.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonSchaetzungAktualisierenAnsicht)
        CType(Me.RibbonGroupAktualisierenAnsicht.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonProjektBaumAktualisierenAnsicht)
        Me.RibbonGroupAktualisierenAnsicht.Name = "RibbonGroupAktualisierenAnsicht"
        Me.RibbonGroupAktualisierenAnsicht.Text = "Aktualisieren"
        CType(Me.RibbonButtonSchaetzungAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonSchaetzungAktualisierenAnsicht.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonSchaetzungAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonSchaetzungAktualisierenAnsicht"
        CType(Me.RibbonButtonSchaetzungAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungAktualisierenAnsicht.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungAktualisierenAnsicht.Text = "Schätzung aktualisieren"
        CType(Me.RibbonButtonSchaetzungAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Neueinlesen der Schätzungsdaten mit Neuberechnung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "der Schätzwerte."
        CType(Me.RibbonButtonProjektBaumAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonProjektBaumAktualisierenAnsicht.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonProjektBaumAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonProjektBaumAktualisierenAnsicht"
        CType(Me.RibbonButtonProjektBaumAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonProjektBaumAktualisierenAnsicht.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektBaumAktualisierenAnsicht.Text = "Projektbaum aktualisieren"
        CType(Me.RibbonButtonProjektBaumAktualisierenAnsicht, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Neueinlesen der Projektdaten."
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupModulstartModule)
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupExtrasModule)
        Me.RibbonTabModule.Groups.Add(Me.RibbonGroupHomeModule)
        Me.RibbonTabModule.Name = "RibbonTabModule"
        Me.RibbonTabModule.Text = "Module"
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonProjektorganisationModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonAVAModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonKostenmanagerModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonRaumbuchModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonKostenplanungModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonProkosauswertungModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonDokumanagerModuleModulstart)
        CType(Me.RibbonGroupModulstartModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonDatanormModuleModulstart)
        Me.RibbonGroupModulstartModule.Name = "RibbonGroupModulstartModule"
        Me.RibbonGroupModulstartModule.Text = "Modulstart"
        CType(Me.RibbonButtonProjektorganisationModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonProjektorganisationModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonProjektorganisationModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonProjektorganisationModuleModulstart"
        CType(Me.RibbonButtonProjektorganisationModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "PROORG"
        Me.RibbonButtonProjektorganisationModuleModulstart.Text = "Projekt- organisation"
        CType(Me.RibbonButtonProjektorganisationModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Projektorganisation"
        CType(Me.RibbonButtonAVAModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonAVAModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonAVAModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonAVAModuleModulstart"
        CType(Me.RibbonButtonAVAModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "AVA"
        Me.RibbonButtonAVAModuleModulstart.Text = "AVA"
        CType(Me.RibbonButtonAVAModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Ausschreibung"
        CType(Me.RibbonButtonKostenmanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonKostenmanagerModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonKostenmanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonKostenmanagerModuleModulstart"
        CType(Me.RibbonButtonKostenmanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "KOMA"
        Me.RibbonButtonKostenmanagerModuleModulstart.Text = "Kosten- management"
        CType(Me.RibbonButtonKostenmanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Kostenmanagement"
        CType(Me.RibbonButtonRaumbuchModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonRaumbuchModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonRaumbuchModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonRaumbuchModuleModulstart"
        CType(Me.RibbonButtonRaumbuchModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "RAUMBUCH"
        Me.RibbonButtonRaumbuchModuleModulstart.Text = "Raumbuch"
        CType(Me.RibbonButtonRaumbuchModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Raumbuch"
        CType(Me.RibbonButtonKostenplanungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonKostenplanungModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonKostenplanungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonKostenplanungModuleModulstart"
        CType(Me.RibbonButtonKostenplanungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "KPL"
        Me.RibbonButtonKostenplanungModuleModulstart.Text = "Kosten- planung"
        CType(Me.RibbonButtonKostenplanungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet eine weitere Instanz des Modul Kostenplanung"
        CType(Me.RibbonButtonProkosauswertungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonProkosauswertungModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonProkosauswertungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonProkosauswertungModuleModulstart"
        CType(Me.RibbonButtonProkosauswertungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "PROKOS"
        Me.RibbonButtonProkosauswertungModuleModulstart.Text = "Projektkosten- auswertung"
        CType(Me.RibbonButtonProkosauswertungModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Projektkostenauswertung"
        CType(Me.RibbonButtonDokumanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonDokumanagerModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonDokumanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonDokumanagerModuleModulstart"
        CType(Me.RibbonButtonDokumanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "DOKU"
        Me.RibbonButtonDokumanagerModuleModulstart.Text = "Dokumanager"
        CType(Me.RibbonButtonDokumanagerModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Dokumentenmanagement"
        CType(Me.RibbonButtonDatanormModuleModulstart, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonDatanormModuleModulstart.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonDatanormModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonDatanormModuleModulstart"
        CType(Me.RibbonButtonDatanormModuleModulstart, C1.Win.C1Ribbon.RibbonButton).Tag = "DATANORM"
        Me.RibbonButtonDatanormModuleModulstart.Text = "Datanorm"
        CType(Me.RibbonButtonDatanormModuleModulstart, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Modul Datanorm"
        CType(Me.RibbonGroupExtrasModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonAdressenModuleExtras)
        CType(Me.RibbonGroupExtrasModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonListengeneratorModuleExtras)
        CType(Me.RibbonGroupExtrasModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonStammtexteModuleExtras)
        CType(Me.RibbonGroupExtrasModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonElementkatalogModuleExtras)
        Me.RibbonGroupExtrasModule.Name = "RibbonGroupExtrasModule"
        Me.RibbonGroupExtrasModule.Text = "Extras"
        CType(Me.RibbonButtonAdressenModuleExtras, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonAdressenModuleExtras.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonAdressenModuleExtras, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonAdressenModuleExtras"
        CType(Me.RibbonButtonAdressenModuleExtras, C1.Win.C1Ribbon.RibbonButton).Tag = "ADR"
        Me.RibbonButtonAdressenModuleExtras.Text = "Adressen"
        CType(Me.RibbonButtonAdressenModuleExtras, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Adressverwaltung"
        CType(Me.RibbonButtonListengeneratorModuleExtras, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonListengeneratorModuleExtras.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonListengeneratorModuleExtras, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonListengeneratorModuleExtras"
        CType(Me.RibbonButtonListengeneratorModuleExtras, C1.Win.C1Ribbon.RibbonButton).Tag = "DESGEN"
        Me.RibbonButtonListengeneratorModuleExtras.Text = "Listen- generator"
        CType(Me.RibbonButtonListengeneratorModuleExtras, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Drucklistengenerator"
        CType(Me.RibbonButtonStammtexteModuleExtras, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonStammtexteModuleExtras.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonStammtexteModuleExtras, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonStammtexteModuleExtras"
        Me.RibbonButtonStammtexteModuleExtras.Text = "Stammtexte"
        CType(Me.RibbonButtonStammtexteModuleExtras, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Stammtexte"
        CType(Me.RibbonButtonElementkatalogModuleExtras, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonElementkatalogModuleExtras.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonElementkatalogModuleExtras, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonElementkatalogModuleExtras"
        Me.RibbonButtonElementkatalogModuleExtras.Text = "Elementkatalog"
        CType(Me.RibbonButtonElementkatalogModuleExtras, C1.Win.C1Ribbon.RibbonButton).ToolTip = "Startet Elementkatalog"
        CType(Me.RibbonGroupHomeModule.Items, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonButtonStartmenueModuleHome)
        Me.RibbonGroupHomeModule.Name = "RibbonGroupHomeModule"
        Me.RibbonGroupHomeModule.Text = "Home"
        CType(Me.RibbonButtonStartmenueModuleHome, C1.Win.C1Ribbon.RibbonButton).LargeImage = CType(resources.GetObject("RibbonButtonStartmenueModuleHome.LargeImage"), System.Drawing.Image)
        CType(Me.RibbonButtonStartmenueModuleHome, C1.Win.C1Ribbon.RibbonButton).Name = "RibbonButtonStartmenueModuleHome"
        CType(Me.RibbonButtonStartmenueModuleHome, C1.Win.C1Ribbon.RibbonButton).SmallImage = CType(resources.GetObject("RibbonButtonStartmenueModuleHome.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStartmenueModuleHome.Text = "Startmenü"
        CType(Me.RibbonTopToolBar1, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonTopToolBar1"
        CType(Me.C1StatusBar, C1.Framework.XView).AutoSizeElement = C1.Framework.AutoSizeElement.Width
        CType(Me.C1StatusBar.LeftPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonPBFortschritt)
        CType(Me.C1StatusBar.LeftPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelAktDetailAnz)
        Me.C1StatusBar.Location = New System.Drawing.Point(0, 657)
        Me.C1StatusBar.Name = "C1StatusBar"
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelBruttoNetto)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonSeparatorBruttoNetto)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelAktiveSchaetzung)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonSeparatorAktiveSchaetzung)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelPhaseSchaetzung)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonSeparatorPhaseSchaetzung)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelLesestatus)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonSeparatorLesestatus)
        CType(Me.C1StatusBar.RightPaneItems, C1.Win.C1Ribbon.RibbonItemCollectionBase).Add(Me.RibbonLabelPosition)
        Me.C1StatusBar.Size = New System.Drawing.Size(1036, 22)
        Me.C1ThemeController1.SetTheme(Me.C1StatusBar, "(default)")
        CType(Me.RibbonPBFortschritt, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonPBFortschritt"
        Me.RibbonPBFortschritt.Step = 1
        CType(Me.RibbonLabelAktDetailAnz, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelAktDetailAnz"
        Me.RibbonLabelAktDetailAnz.Text = "RibbonLabelAktDetailAnz"
        CType(Me.RibbonLabelBruttoNetto, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelBruttoNetto"
        Me.RibbonLabelBruttoNetto.Text = "RibbonLabelBruttoNetto"
        CType(Me.RibbonSeparatorBruttoNetto, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparatorBruttoNetto"
        CType(Me.RibbonLabelAktiveSchaetzung, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelAktiveSchaetzung"
        Me.RibbonLabelAktiveSchaetzung.Text = "RibbonLabelAktiveSchaetzung"
        CType(Me.RibbonSeparatorAktiveSchaetzung, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparatorAktiveSchaetzung"
        CType(Me.RibbonLabelPhaseSchaetzung, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelPhaseSchaetzung"
        Me.RibbonLabelPhaseSchaetzung.Text = "RibbonLabelPhaseSchaetzung"
        CType(Me.RibbonSeparatorPhaseSchaetzung, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparatorPhaseSchaetzung"
        CType(Me.RibbonLabelLesestatus, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelLesestatus"
        Me.RibbonLabelLesestatus.Text = "RibbonLabelLesestatus"
        CType(Me.RibbonSeparatorLesestatus, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonSeparatorLesestatus"
        CType(Me.RibbonLabelPosition, C1.Win.C1Ribbon.RibbonItem).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CType(Me.RibbonLabelPosition, C1.Win.C1Ribbon.RibbonItem).Name = "RibbonLabelPosition"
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
