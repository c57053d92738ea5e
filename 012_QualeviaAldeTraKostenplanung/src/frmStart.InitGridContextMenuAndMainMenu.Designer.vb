Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.ImportExport
Imports System.Resources
Imports System.Runtime.InteropServices
Imports BPTreeView.BPTreeNode

Imports bpKp.ImportExport
Imports bpKp.ImportExport.frmImportExport



Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.C1FlexGridClassicDetail.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.C1FlexGridClassicDetail.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicDetail.ContextMenuStrip = Me.ContextMenuFlexDetail
        Me.C1FlexGridClassicDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1FlexGridClassicDetail.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.C1FlexGridClassicDetail.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.C1FlexGridClassicDetail.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGridClassicDetail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1FlexGridClassicDetail.ForeColorSel = System.Drawing.SystemColors.ControlLightLight
        Me.C1FlexGridClassicDetail.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicDetail.Location = New System.Drawing.Point(9, 31)
        Me.C1FlexGridClassicDetail.Name = "C1FlexGridClassicDetail"
        Me.C1FlexGridClassicDetail.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicDetail.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicDetail.OutlineCol = -1
        Me.C1FlexGridClassicDetail.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexGridClassicDetail.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridClassicDetail.Size = New System.Drawing.Size(111, 83)
        Me.C1FlexGridClassicDetail.StyleInfo = resources.GetString("C1FlexGridClassicDetail.StyleInfo")
        Me.C1FlexGridClassicDetail.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.C1FlexGridClassicDetail.TabIndex = 0
        Me.C1FlexGridClassicDetail.TreeColor = System.Drawing.Color.DarkGray
        '
        'ContextMenuFlexDetail
        '
        Me.ContextMenuFlexDetail.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.ContextMenuFlexDetail.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuLBAuswahl, Me.popmnuDINAuswahl, Me.popmnuDimensionEinfuegen, Me.popmnuSchaetzungsparameterEinfuegen, Me.popmnuMassenberechnung, Me.ToolStripSeparator15, Me.popmnuHierarchieKomplettAufklappen, Me.ToolStripSeparator36, Me.popmnuLosEinfuegen, Me.popmnuBauteilEinfuegen, Me.popmnuKostengruppenEinfuegen, Me.popmnuAlleGEWO276UntergruppenEinfuegen, Me.popmnuFreieEingabeEinfuegen, Me.popmnuPositionEinfuegen, Me.popmnuUeberschriftEinfuegen, Me.popmnuElementeEinfuegen, Me.mnuNeuNummerierenVonPositionen, Me.ToolStripSeparator5, Me.popmnuLoescheAktPos, Me.popmnuBearbeiteAktuellePosition, Me.popmnuSetNullAktPos, Me.ToolStripSeparator27, Me.popmnuAusschneiden, Me.popmnuKopieren, Me.popmnuEinfuegen, Me.ToolStripSeparator14, Me.popmnuGridEinstellungenZuruecksetzen, Me.popmnuBudgetAlsSchaetzwertUebernehmen, Me.popmnuSchaetzwertAlsBudgetUebernehmen})
        Me.ContextMenuFlexDetail.Name = "ContextMenuFlexDetail"
        Me.ContextMenuFlexDetail.Size = New System.Drawing.Size(283, 610)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuFlexDetail, "(default)")
        '
        'popmnuLBAuswahl
        '
        Me.popmnuLBAuswahl.Name = "popmnuLBAuswahl"
        Me.popmnuLBAuswahl.Size = New System.Drawing.Size(282, 24)
        Me.popmnuLBAuswahl.Text = "LB-Auswahl ..."
        '
        'popmnuDINAuswahl
        '
        Me.popmnuDINAuswahl.Name = "popmnuDINAuswahl"
        Me.popmnuDINAuswahl.Size = New System.Drawing.Size(282, 24)
        Me.popmnuDINAuswahl.Text = "KG-Auswahl ..."
        '
        'popmnuDimensionEinfuegen
        '
        Me.popmnuDimensionEinfuegen.Image = CType(resources.GetObject("popmnuDimensionEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuDimensionEinfuegen.Name = "popmnuDimensionEinfuegen"
        Me.popmnuDimensionEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuDimensionEinfuegen.Text = "Dimension wählen ..."
        '
        'popmnuSchaetzungsparameterEinfuegen
        '
        Me.popmnuSchaetzungsparameterEinfuegen.Image = CType(resources.GetObject("popmnuSchaetzungsparameterEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuSchaetzungsparameterEinfuegen.Name = "popmnuSchaetzungsparameterEinfuegen"
        Me.popmnuSchaetzungsparameterEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuSchaetzungsparameterEinfuegen.Text = "Kostenkennwert wählen ..."
        '
        'popmnuMassenberechnung
        '
        Me.popmnuMassenberechnung.Image = CType(resources.GetObject("popmnuMassenberechnung.Image"), System.Drawing.Image)
        Me.popmnuMassenberechnung.Name = "popmnuMassenberechnung"
        Me.popmnuMassenberechnung.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.popmnuMassenberechnung.Size = New System.Drawing.Size(282, 24)
        Me.popmnuMassenberechnung.Text = "Massenberechnung ..."
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(279, 6)
        '
        'popmnuHierarchieKomplettAufklappen
        '
        Me.popmnuHierarchieKomplettAufklappen.Image = CType(resources.GetObject("popmnuHierarchieKomplettAufklappen.Image"), System.Drawing.Image)
        Me.popmnuHierarchieKomplettAufklappen.Name = "popmnuHierarchieKomplettAufklappen"
        Me.popmnuHierarchieKomplettAufklappen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuHierarchieKomplettAufklappen.Text = "Hierarchie komplett aufklappen"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(279, 6)
        '
        'popmnuLosEinfuegen
        '
        Me.popmnuLosEinfuegen.Image = CType(resources.GetObject("popmnuLosEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuLosEinfuegen.Name = "popmnuLosEinfuegen"
        Me.popmnuLosEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuLosEinfuegen.Text = "Los einfügen ..."
        '
        'popmnuBauteilEinfuegen
        '
        Me.popmnuBauteilEinfuegen.Image = CType(resources.GetObject("popmnuBauteilEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuBauteilEinfuegen.Name = "popmnuBauteilEinfuegen"
        Me.popmnuBauteilEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuBauteilEinfuegen.Text = "Bauteil einfügen ..."
        '
        'popmnuKostengruppenEinfuegen
        '
        Me.popmnuKostengruppenEinfuegen.Image = CType(resources.GetObject("popmnuKostengruppenEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuKostengruppenEinfuegen.Name = "popmnuKostengruppenEinfuegen"
        Me.popmnuKostengruppenEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuKostengruppenEinfuegen.Text = "Kostengruppen / LBs einfügen"
        '
        'popmnuAlleGEWO276UntergruppenEinfuegen
        '
        Me.popmnuAlleGEWO276UntergruppenEinfuegen.Name = "popmnuAlleGEWO276UntergruppenEinfuegen"
        Me.popmnuAlleGEWO276UntergruppenEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuAlleGEWO276UntergruppenEinfuegen.Text = "Alle GEWO_276 Untergruppen einfügen"
        '
        'popmnuFreieEingabeEinfuegen
        '
        Me.popmnuFreieEingabeEinfuegen.Image = CType(resources.GetObject("popmnuFreieEingabeEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuFreieEingabeEinfuegen.Name = "popmnuFreieEingabeEinfuegen"
        Me.popmnuFreieEingabeEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuFreieEingabeEinfuegen.Text = "Freie Eingabe einfügen ..."
        '
        'popmnuPositionEinfuegen
        '
        Me.popmnuPositionEinfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuPositionFreieEingabeEinfuegen, Me.popmnuPositionStammtexteEinfuegen, Me.popmnuPositionSirAdosBaudaten, Me.popmnuPositionEinfuegenAVA, Me.popmnuSTLBBauPosition, Me.popmnuSTLBSTLKSTLByPosition})
        Me.popmnuPositionEinfuegen.Image = CType(resources.GetObject("popmnuPositionEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuPositionEinfuegen.Name = "popmnuPositionEinfuegen"
        Me.popmnuPositionEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuPositionEinfuegen.Text = "Position einfügen"
        '
        'popmnuPositionFreieEingabeEinfuegen
        '
        Me.popmnuPositionFreieEingabeEinfuegen.Image = CType(resources.GetObject("popmnuPositionFreieEingabeEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuPositionFreieEingabeEinfuegen.Name = "popmnuPositionFreieEingabeEinfuegen"
        Me.popmnuPositionFreieEingabeEinfuegen.Size = New System.Drawing.Size(207, 22)
        Me.popmnuPositionFreieEingabeEinfuegen.Text = "Freie Eingabe ..."
        '
        'popmnuPositionStammtexteEinfuegen
        '
        Me.popmnuPositionStammtexteEinfuegen.Image = CType(resources.GetObject("popmnuPositionStammtexteEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuPositionStammtexteEinfuegen.Name = "popmnuPositionStammtexteEinfuegen"
        Me.popmnuPositionStammtexteEinfuegen.Size = New System.Drawing.Size(207, 22)
        Me.popmnuPositionStammtexteEinfuegen.Text = "Stammtexte ..."
        '
        'popmnuPositionSirAdosBaudaten
        '
        Me.popmnuPositionSirAdosBaudaten.Image = CType(resources.GetObject("popmnuPositionSirAdosBaudaten.Image"), System.Drawing.Image)
        Me.popmnuPositionSirAdosBaudaten.Name = "popmnuPositionSirAdosBaudaten"
        Me.popmnuPositionSirAdosBaudaten.Size = New System.Drawing.Size(207, 22)
        Me.popmnuPositionSirAdosBaudaten.Text = "SIRADOS Baudaten / LIVE"
        '
        'popmnuPositionEinfuegenAVA
        '
        Me.popmnuPositionEinfuegenAVA.Image = CType(resources.GetObject("popmnuPositionEinfuegenAVA.Image"), System.Drawing.Image)
        Me.popmnuPositionEinfuegenAVA.Name = "popmnuPositionEinfuegenAVA"
        Me.popmnuPositionEinfuegenAVA.Size = New System.Drawing.Size(207, 22)
        Me.popmnuPositionEinfuegenAVA.Text = "Leistungsverzeichnis ..."
        '
        'popmnuSTLBBauPosition
        '
        Me.popmnuSTLBBauPosition.Image = CType(resources.GetObject("popmnuSTLBBauPosition.Image"), System.Drawing.Image)
        Me.popmnuSTLBBauPosition.Name = "popmnuSTLBBauPosition"
        Me.popmnuSTLBBauPosition.Size = New System.Drawing.Size(207, 22)
        Me.popmnuSTLBBauPosition.Text = "STLB-Bau ..."
        '
        'popmnuSTLBSTLKSTLByPosition
        '
        Me.popmnuSTLBSTLKSTLByPosition.Name = "popmnuSTLBSTLKSTLByPosition"
        Me.popmnuSTLBSTLKSTLByPosition.Size = New System.Drawing.Size(207, 22)
        Me.popmnuSTLBSTLKSTLByPosition.Text = "STLB, STLK, StB-By"
        '
        'popmnuUeberschriftEinfuegen
        '
        Me.popmnuUeberschriftEinfuegen.Image = CType(resources.GetObject("popmnuUeberschriftEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuUeberschriftEinfuegen.Name = "popmnuUeberschriftEinfuegen"
        Me.popmnuUeberschriftEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuUeberschriftEinfuegen.Text = "Überschrift einfügen ..."
        '
        'popmnuElementeEinfuegen
        '
        Me.popmnuElementeEinfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuElementeEinfuegenElementkatalog, Me.popmnuElementeEinfuegenDBDKostenelemente, Me.popmnuElementeEinfuegenDBDBIMElements, Me.popmnuElementeEinfuegenSirados, Me.ToolStripSeparator40, Me.mnuElementErsetzenToolStripMenuItem})
        Me.popmnuElementeEinfuegen.Image = CType(resources.GetObject("popmnuElementeEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuElementeEinfuegen.Name = "popmnuElementeEinfuegen"
        Me.popmnuElementeEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuElementeEinfuegen.Text = "Elemente einfügen / ersetzen"
        '
        'popmnuElementeEinfuegenElementkatalog
        '
        Me.popmnuElementeEinfuegenElementkatalog.Image = CType(resources.GetObject("popmnuElementeEinfuegenElementkatalog.Image"), System.Drawing.Image)
        Me.popmnuElementeEinfuegenElementkatalog.Name = "popmnuElementeEinfuegenElementkatalog"
        Me.popmnuElementeEinfuegenElementkatalog.Size = New System.Drawing.Size(207, 22)
        Me.popmnuElementeEinfuegenElementkatalog.Text = "Elementkatalog ..."
        '
        'popmnuElementeEinfuegenDBDKostenelemente
        '
        Me.popmnuElementeEinfuegenDBDKostenelemente.Image = CType(resources.GetObject("popmnuElementeEinfuegenDBDKostenelemente.Image"), System.Drawing.Image)
        Me.popmnuElementeEinfuegenDBDKostenelemente.Name = "popmnuElementeEinfuegenDBDKostenelemente"
        Me.popmnuElementeEinfuegenDBDKostenelemente.Size = New System.Drawing.Size(207, 22)
        Me.popmnuElementeEinfuegenDBDKostenelemente.Text = "DBD Kostenelemente ..."
        '
        'popmnuElementeEinfuegenDBDBIMElements
        '
        Me.popmnuElementeEinfuegenDBDBIMElements.Image = CType(resources.GetObject("popmnuElementeEinfuegenDBDBIMElements.Image"), System.Drawing.Image)
        Me.popmnuElementeEinfuegenDBDBIMElements.Name = "popmnuElementeEinfuegenDBDBIMElements"
        Me.popmnuElementeEinfuegenDBDBIMElements.Size = New System.Drawing.Size(207, 22)
        Me.popmnuElementeEinfuegenDBDBIMElements.Text = "DBD BIM Elements ..."
        '
        'popmnuElementeEinfuegenSirados
        '
        Me.popmnuElementeEinfuegenSirados.Image = CType(resources.GetObject("popmnuElementeEinfuegenSirados.Image"), System.Drawing.Image)
        Me.popmnuElementeEinfuegenSirados.Name = "popmnuElementeEinfuegenSirados"
        Me.popmnuElementeEinfuegenSirados.Size = New System.Drawing.Size(207, 22)
        Me.popmnuElementeEinfuegenSirados.Text = "SIRADOS Baudaten / LIVE"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(204, 6)
        '
        'mnuElementErsetzenToolStripMenuItem
        '
        Me.mnuElementErsetzenToolStripMenuItem.Image = CType(resources.GetObject("mnuElementErsetzenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuElementErsetzenToolStripMenuItem.Name = "mnuElementErsetzenToolStripMenuItem"
        Me.mnuElementErsetzenToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.mnuElementErsetzenToolStripMenuItem.Text = "Ersetzen ..."
        '
        'mnuNeuNummerierenVonPositionen
        '
        Me.mnuNeuNummerierenVonPositionen.Image = CType(resources.GetObject("mnuNeuNummerierenVonPositionen.Image"), System.Drawing.Image)
        Me.mnuNeuNummerierenVonPositionen.Name = "mnuNeuNummerierenVonPositionen"
        Me.mnuNeuNummerierenVonPositionen.Size = New System.Drawing.Size(282, 24)
        Me.mnuNeuNummerierenVonPositionen.Text = "Neu nummerieren von Positionen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(279, 6)
        '
        'popmnuLoescheAktPos
        '
        Me.popmnuLoescheAktPos.Image = CType(resources.GetObject("popmnuLoescheAktPos.Image"), System.Drawing.Image)
        Me.popmnuLoescheAktPos.Name = "popmnuLoescheAktPos"
        Me.popmnuLoescheAktPos.Size = New System.Drawing.Size(282, 24)
        Me.popmnuLoescheAktPos.Text = "Lösche aktuelle Zeile(n)"
        '
        'popmnuBearbeiteAktuellePosition
        '
        Me.popmnuBearbeiteAktuellePosition.Image = CType(resources.GetObject("popmnuBearbeiteAktuellePosition.Image"), System.Drawing.Image)
        Me.popmnuBearbeiteAktuellePosition.Name = "popmnuBearbeiteAktuellePosition"
        Me.popmnuBearbeiteAktuellePosition.Size = New System.Drawing.Size(282, 24)
        Me.popmnuBearbeiteAktuellePosition.Text = "Bearbeite aktuelle Zeile"
        '
        'popmnuSetNullAktPos
        '
        Me.popmnuSetNullAktPos.Image = CType(resources.GetObject("popmnuSetNullAktPos.Image"), System.Drawing.Image)
        Me.popmnuSetNullAktPos.Name = "popmnuSetNullAktPos"
        Me.popmnuSetNullAktPos.Size = New System.Drawing.Size(282, 24)
        Me.popmnuSetNullAktPos.Text = "Setze aktuelle Zeile zurück"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(279, 6)
        '
        'popmnuAusschneiden
        '
        Me.popmnuAusschneiden.Image = CType(resources.GetObject("popmnuAusschneiden.Image"), System.Drawing.Image)
        Me.popmnuAusschneiden.Name = "popmnuAusschneiden"
        Me.popmnuAusschneiden.Size = New System.Drawing.Size(282, 24)
        Me.popmnuAusschneiden.Text = "Ausschneiden Zeile(n)"
        '
        'popmnuKopieren
        '
        Me.popmnuKopieren.Image = CType(resources.GetObject("popmnuKopieren.Image"), System.Drawing.Image)
        Me.popmnuKopieren.Name = "popmnuKopieren"
        Me.popmnuKopieren.Size = New System.Drawing.Size(282, 24)
        Me.popmnuKopieren.Text = "Kopieren  Zeile(n)"
        '
        'popmnuEinfuegen
        '
        Me.popmnuEinfuegen.Image = CType(resources.GetObject("popmnuEinfuegen.Image"), System.Drawing.Image)
        Me.popmnuEinfuegen.Name = "popmnuEinfuegen"
        Me.popmnuEinfuegen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuEinfuegen.Text = "Einfügen  Zeile(n)"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(279, 6)
        '
        'popmnuGridEinstellungenZuruecksetzen
        '
        Me.popmnuGridEinstellungenZuruecksetzen.Name = "popmnuGridEinstellungenZuruecksetzen"
        Me.popmnuGridEinstellungenZuruecksetzen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuGridEinstellungenZuruecksetzen.Text = "Grideinstellungen zurücksetzen"
        Me.popmnuGridEinstellungenZuruecksetzen.Visible = False
        '
        'popmnuBudgetAlsSchaetzwertUebernehmen
        '
        Me.popmnuBudgetAlsSchaetzwertUebernehmen.Image = CType(resources.GetObject("popmnuBudgetAlsSchaetzwertUebernehmen.Image"), System.Drawing.Image)
        Me.popmnuBudgetAlsSchaetzwertUebernehmen.Name = "popmnuBudgetAlsSchaetzwertUebernehmen"
        Me.popmnuBudgetAlsSchaetzwertUebernehmen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuBudgetAlsSchaetzwertUebernehmen.Text = "Budget als Schätzwert übernehmen ..."
        '
        'popmnuSchaetzwertAlsBudgetUebernehmen
        '
        Me.popmnuSchaetzwertAlsBudgetUebernehmen.Image = CType(resources.GetObject("popmnuSchaetzwertAlsBudgetUebernehmen.Image"), System.Drawing.Image)
        Me.popmnuSchaetzwertAlsBudgetUebernehmen.Name = "popmnuSchaetzwertAlsBudgetUebernehmen"
        Me.popmnuSchaetzwertAlsBudgetUebernehmen.Size = New System.Drawing.Size(282, 24)
        Me.popmnuSchaetzwertAlsBudgetUebernehmen.Text = "Schätzwert als Budget übernehemen ..."

        '
        'lblUeberschriftGridBudgetBuffer
        '
        Me.lblUeberschriftGridBudgetBuffer.AllowDrop = True

        Me.lblUeberschriftGridBudgetBuffer.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(89, Byte), Integer))
        Me.lblUeberschriftGridBudgetBuffer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUeberschriftGridBudgetBuffer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUeberschriftGridBudgetBuffer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUeberschriftGridBudgetBuffer.ForeColor = System.Drawing.Color.White
        Me.lblUeberschriftGridBudgetBuffer.Location = New System.Drawing.Point(0, 0)
        Me.lblUeberschriftGridBudgetBuffer.Name = "lblUeberschriftGridBudgetBuffer"
        Me.lblUeberschriftGridBudgetBuffer.Size = New System.Drawing.Size(455, 25)
        Me.lblUeberschriftGridBudgetBuffer.TabIndex = 8
        Me.lblUeberschriftGridBudgetBuffer.Text = "Budgetpuffer zur nächsten höheren Hirarchiestufe"
        Me.lblUeberschriftGridBudgetBuffer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C1FlexBudgetPuffer
        '
        Me.C1FlexBudgetPuffer.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.C1FlexBudgetPuffer.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexBudgetPuffer.ExtendLastCol = True
        Me.C1FlexBudgetPuffer.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexBudgetPuffer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.C1FlexBudgetPuffer.ForeColorSel = System.Drawing.SystemColors.ControlLightLight
        Me.C1FlexBudgetPuffer.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexBudgetPuffer.Location = New System.Drawing.Point(0, 24)
        Me.C1FlexBudgetPuffer.Name = "C1FlexBudgetPuffer"
        Me.C1FlexBudgetPuffer.NodeClosedPicture = Nothing
        Me.C1FlexBudgetPuffer.NodeOpenPicture = Nothing
        Me.C1FlexBudgetPuffer.OutlineCol = -1
        Me.C1FlexBudgetPuffer.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexBudgetPuffer.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexBudgetPuffer.Size = New System.Drawing.Size(132, 51)
        Me.C1FlexBudgetPuffer.StyleInfo = resources.GetString("C1FlexBudgetPuffer.StyleInfo")
        Me.C1FlexBudgetPuffer.TabIndex = 3
        Me.C1FlexBudgetPuffer.TreeColor = System.Drawing.Color.DarkGray
        '
        'PanelPro
        '
        Me.PanelPro.AutoSize = True
        Me.PanelPro.Controls.Add(Me.Axbp_Projekt1)
        Me.PanelPro.Location = New System.Drawing.Point(11, 57)
        Me.PanelPro.Name = "PanelPro"
        Me.PanelPro.Size = New System.Drawing.Size(230, 188)
        Me.PanelPro.TabIndex = 9
        Me.C1ThemeController1.SetTheme(Me.PanelPro, "(default)")
        '
        'Axbp_Projekt1
        '
        Me.Axbp_Projekt1.Enabled = True
        Me.Axbp_Projekt1.Location = New System.Drawing.Point(18, 17)
        Me.Axbp_Projekt1.Name = "Axbp_Projekt1"
        Me.Axbp_Projekt1.OcxState = CType(resources.GetObject("Axbp_Projekt1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_Projekt1.Size = New System.Drawing.Size(209, 168)
        Me.Axbp_Projekt1.TabIndex = 0
        '
        'mnuProjekt
        '
        Me.mnuProjekt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProjektNeu, Me.mnuProjektSpeichern, Me.mnuProjektAendern, Me.ToolStripSeparator1, Me.mnuKostenschaetzungLoeschen, Me.mnuProjektLoeschenKostenplanung, Me.mnuProjektLoeschenAlleModule, Me.ToolStripSeparatorImport, Me.mnuImport, Me.ToolStripSeparator34, Me.mnuErstelleVergleichsprojekt, Me.ToolStripSeparator16, Me.mnuKopiereAktSchaetzung, Me.mnuKostenschaetzungSpeichernUnter, Me.ToolStripSeparatorKostenschaetzungenNeu, Me.mnuNeuKostenschaetzungNachDIN06, Me.mnuNeuKostenschaetzungNachDIN93, Me.mnuNeuKostenschaetzungNachDIN81, Me.mnuNeuKostenschaetzungNachLB, Me.mnuNeuKostenschaetzungNachELEMENTE, Me.mnuKostenschaetzungEigene, Me.mnuNeuKostenschaetzungNachAKS, Me.ToolStripSeparator4, Me.mnuSchnelldruck, Me.mnuSchnelldruckInvestitionsgenehmigung, Me.mnuSchnelldruckNachLBDIN, Me.mnuDrucken, Me.ToolStripSeparator3, Me.mnuLetzteArbeiten, Me.ToolStripSeparator31, Me.mnuBeenden})
        Me.mnuProjekt.Name = "mnuProjekt"
        Me.mnuProjekt.Size = New System.Drawing.Size(56, 20)
        Me.mnuProjekt.Text = "Projekt"
        '
        'mnuProjektNeu
        '
        Me.mnuProjektNeu.Name = "mnuProjektNeu"
        Me.mnuProjektNeu.Size = New System.Drawing.Size(280, 22)
        Me.mnuProjektNeu.Text = "Projekt neu"
        '
        'mnuProjektSpeichern
        '
        Me.mnuProjektSpeichern.Name = "mnuProjektSpeichern"
        Me.mnuProjektSpeichern.Size = New System.Drawing.Size(280, 22)
        Me.mnuProjektSpeichern.Text = "Projekt speichern"
        '
        'mnuProjektAendern
        '
        Me.mnuProjektAendern.Name = "mnuProjektAendern"
        Me.mnuProjektAendern.Size = New System.Drawing.Size(280, 22)
        Me.mnuProjektAendern.Text = "Projekt ändern"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(277, 6)
        '
        'mnuKostenschaetzungLoeschen
        '
        Me.mnuKostenschaetzungLoeschen.Name = "mnuKostenschaetzungLoeschen"
        Me.mnuKostenschaetzungLoeschen.Size = New System.Drawing.Size(280, 22)
        Me.mnuKostenschaetzungLoeschen.Text = "Schätzung löschen"
        '
        'mnuProjektLoeschenKostenplanung
        '
        Me.mnuProjektLoeschenKostenplanung.Name = "mnuProjektLoeschenKostenplanung"
        Me.mnuProjektLoeschenKostenplanung.Size = New System.Drawing.Size(280, 22)
        Me.mnuProjektLoeschenKostenplanung.Text = "Projekt löschen (Kostenplanung)"
        '
        'mnuProjektLoeschenAlleModule
        '
        Me.mnuProjektLoeschenAlleModule.Name = "mnuProjektLoeschenAlleModule"
        Me.mnuProjektLoeschenAlleModule.Size = New System.Drawing.Size(280, 22)
        Me.mnuProjektLoeschenAlleModule.Text = "Projekt Löschen (alle Module)"
        '
        'ToolStripSeparatorImport
        '
        Me.ToolStripSeparatorImport.Name = "ToolStripSeparatorImport"
        Me.ToolStripSeparatorImport.Size = New System.Drawing.Size(277, 6)
        '
        'mnuImport
        '
        Me.mnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAusBKI, Me.AusAMADEUSDatex, Me.mnuAusExcel, Me.mnuAusLVsInBestehendeSchaetzung, Me.mnuAusLVsInNeueSchaetzung, Me.mnuAusLVs, Me.mnuAusAlterKostenschaetzung, Me.mnuAusAlterElementKalkulation, Me.mnuAusMDIDatei, Me.ToolStripSeparator22, Me.mnuAusSAP})
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(280, 22)
        Me.mnuImport.Text = "Import"
        '
        'mnuAusBKI
        '
        Me.mnuAusBKI.Name = "mnuAusBKI"
        Me.mnuAusBKI.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusBKI.Text = "aus BKI (XML) ..."
        '
        'AusAMADEUSDatex
        '
        Me.AusAMADEUSDatex.Name = "AusAMADEUSDatex"
        Me.AusAMADEUSDatex.Size = New System.Drawing.Size(291, 22)
        Me.AusAMADEUSDatex.Text = "aus AMADEUS (Datex) ..."
        '
        'mnuAusExcel
        '
        Me.mnuAusExcel.Name = "mnuAusExcel"
        Me.mnuAusExcel.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusExcel.Text = "aus Excel ..."
        '
        'mnuAusLVsInBestehendeSchaetzung
        '
        Me.mnuAusLVsInBestehendeSchaetzung.Name = "mnuAusLVsInBestehendeSchaetzung"
        Me.mnuAusLVsInBestehendeSchaetzung.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusLVsInBestehendeSchaetzung.Text = "aus LVs in bestehende Schätzung ..."
        Me.mnuAusLVsInBestehendeSchaetzung.Visible = False
        '
        'mnuAusLVsInNeueSchaetzung
        '
        Me.mnuAusLVsInNeueSchaetzung.Name = "mnuAusLVsInNeueSchaetzung"
        Me.mnuAusLVsInNeueSchaetzung.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusLVsInNeueSchaetzung.Text = "aus LVs in neue Schätzung ..."
        Me.mnuAusLVsInNeueSchaetzung.Visible = False
        '
        'mnuAusLVs
        '
        Me.mnuAusLVs.Name = "mnuAusLVs"
        Me.mnuAusLVs.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusLVs.Text = "aus Projekt / LVs ..."
        '
        'mnuAusAlterKostenschaetzung
        '
        Me.mnuAusAlterKostenschaetzung.Name = "mnuAusAlterKostenschaetzung"
        Me.mnuAusAlterKostenschaetzung.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusAlterKostenschaetzung.Text = "aus AldeTra Kostenschätzungsmodul ..."
        '
        'mnuAusAlterElementKalkulation
        '
        Me.mnuAusAlterElementKalkulation.Name = "mnuAusAlterElementKalkulation"
        Me.mnuAusAlterElementKalkulation.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusAlterElementKalkulation.Text = "aus AldeTra Elementkalkulation v4.x"
        '
        'mnuAusMDIDatei
        '
        Me.mnuAusMDIDatei.Name = "mnuAusMDIDatei"
        Me.mnuAusMDIDatei.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusMDIDatei.Text = "aus sirAdos (MDI) ..."
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(288, 6)
        '
        'mnuAusSAP
        '
        Me.mnuAusSAP.Name = "mnuAusSAP"
        Me.mnuAusSAP.Size = New System.Drawing.Size(291, 22)
        Me.mnuAusSAP.Text = "aus SAP ..."
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(277, 6)
        '
        'mnuErstelleVergleichsprojekt
        '
        Me.mnuErstelleVergleichsprojekt.Name = "mnuErstelleVergleichsprojekt"
        Me.mnuErstelleVergleichsprojekt.Size = New System.Drawing.Size(280, 22)
        Me.mnuErstelleVergleichsprojekt.Text = "Erstelle Vergleichsprojekt ..."
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(277, 6)
        '
        'mnuKopiereAktSchaetzung
        '
        Me.mnuKopiereAktSchaetzung.Name = "mnuKopiereAktSchaetzung"
        Me.mnuKopiereAktSchaetzung.Size = New System.Drawing.Size(280, 22)
        Me.mnuKopiereAktSchaetzung.Text = "Schätzung kopieren (projektintern) ..."
        '
        'mnuKostenschaetzungSpeichernUnter
        '
        Me.mnuKostenschaetzungSpeichernUnter.Name = "mnuKostenschaetzungSpeichernUnter"
        Me.mnuKostenschaetzungSpeichernUnter.Size = New System.Drawing.Size(280, 22)
        Me.mnuKostenschaetzungSpeichernUnter.Text = "Schätzung speichern unter ..."
        '
        'ToolStripSeparatorKostenschaetzungenNeu
        '
        Me.ToolStripSeparatorKostenschaetzungenNeu.Name = "ToolStripSeparatorKostenschaetzungenNeu"
        Me.ToolStripSeparatorKostenschaetzungenNeu.Size = New System.Drawing.Size(277, 6)
        '
        'mnuNeuKostenschaetzungNachDIN06
        '
        Me.mnuNeuKostenschaetzungNachDIN06.Image = My.Resources.Resources.tree_din06
        Me.mnuNeuKostenschaetzungNachDIN06.Name = "mnuNeuKostenschaetzungNachDIN06"
        Me.mnuNeuKostenschaetzungNachDIN06.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachDIN06.Text = "Neue Schätzung nach &DIN276 '08"
        '
        'mnuNeuKostenschaetzungNachDIN93
        '
        Me.mnuNeuKostenschaetzungNachDIN93.Image = My.Resources.Resources.tree_din93
        Me.mnuNeuKostenschaetzungNachDIN93.Name = "mnuNeuKostenschaetzungNachDIN93"
        Me.mnuNeuKostenschaetzungNachDIN93.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachDIN93.Text = "Neue Schätzung nach D&IN267 '93"
        '
        'mnuNeuKostenschaetzungNachDIN81
        '
        Me.mnuNeuKostenschaetzungNachDIN81.Image = My.Resources.Resources.tree_din81
        Me.mnuNeuKostenschaetzungNachDIN81.Name = "mnuNeuKostenschaetzungNachDIN81"
        Me.mnuNeuKostenschaetzungNachDIN81.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachDIN81.Text = "Neue Schätzung nach DI&N276 '81"
        '
        'mnuNeuKostenschaetzungNachLB
        '
        Me.mnuNeuKostenschaetzungNachLB.Image = My.Resources.Resources.tree_lb
        Me.mnuNeuKostenschaetzungNachLB.Name = "mnuNeuKostenschaetzungNachLB"
        Me.mnuNeuKostenschaetzungNachLB.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachLB.Text = "Neue Schätzung nach &LB"
        '
        'mnuNeuKostenschaetzungNachELEMENTE
        '
        Me.mnuNeuKostenschaetzungNachELEMENTE.Image = My.Resources.Resources.tree_elemente
        Me.mnuNeuKostenschaetzungNachELEMENTE.Name = "mnuNeuKostenschaetzungNachELEMENTE"
        Me.mnuNeuKostenschaetzungNachELEMENTE.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachELEMENTE.Text = "Neue Schätzung nach ELEMENTE"
        '
        'mnuKostenschaetzungEigene
        '
        Me.mnuKostenschaetzungEigene.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDummyForCustomKG})
        Me.mnuKostenschaetzungEigene.Image = My.Resources.Resources.tree_custom
        Me.mnuKostenschaetzungEigene.Name = "mnuKostenschaetzungEigene"
        Me.mnuKostenschaetzungEigene.Size = New System.Drawing.Size(280, 22)
        Me.mnuKostenschaetzungEigene.Text = "Neue Schätzung nach eigener Def."
        '
        'mnuDummyForCustomKG
        '
        Me.mnuDummyForCustomKG.Name = "mnuDummyForCustomKG"
        Me.mnuDummyForCustomKG.Size = New System.Drawing.Size(197, 22)
        Me.mnuDummyForCustomKG.Text = "Wird dynamisch gefüllt"
        '
        'mnuNeuKostenschaetzungNachAKS
        '
        Me.mnuNeuKostenschaetzungNachAKS.Image = My.Resources.Resources.tree_aks
        Me.mnuNeuKostenschaetzungNachAKS.Name = "mnuNeuKostenschaetzungNachAKS"
        Me.mnuNeuKostenschaetzungNachAKS.Size = New System.Drawing.Size(280, 22)
        Me.mnuNeuKostenschaetzungNachAKS.Text = "Neue Schätzung nach &AKS"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(277, 6)
        '
        'mnuSchnelldruck
        '
        Me.mnuSchnelldruck.Name = "mnuSchnelldruck"
        Me.mnuSchnelldruck.Size = New System.Drawing.Size(280, 22)
        Me.mnuSchnelldruck.Text = "Schnelldruck ..."
        '
        'mnuSchnelldruckInvestitionsgenehmigung
        '
        Me.mnuSchnelldruckInvestitionsgenehmigung.Name = "mnuSchnelldruckInvestitionsgenehmigung"
        Me.mnuSchnelldruckInvestitionsgenehmigung.Size = New System.Drawing.Size(280, 22)
        Me.mnuSchnelldruckInvestitionsgenehmigung.Text = "Schnelldruck Investitionsgenehmigung"
        '
        'mnuSchnelldruckNachLBDIN
        '
        Me.mnuSchnelldruckNachLBDIN.Name = "mnuSchnelldruckNachLBDIN"
        Me.mnuSchnelldruckNachLBDIN.Size = New System.Drawing.Size(280, 22)
        Me.mnuSchnelldruckNachLBDIN.Text = "Schnelldruck nach LB / DIN ..."
        '
        'mnuDrucken
        '
        Me.mnuDrucken.Name = "mnuDrucken"
        Me.mnuDrucken.Size = New System.Drawing.Size(280, 22)
        Me.mnuDrucken.Text = "Drucken ..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(277, 6)
        '
        'mnuLetzteArbeiten
        '
        Me.mnuLetzteArbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDummyLetzteArbeiten})
        Me.mnuLetzteArbeiten.Name = "mnuLetzteArbeiten"
        Me.mnuLetzteArbeiten.Size = New System.Drawing.Size(280, 22)
        Me.mnuLetzteArbeiten.Text = "Letzte Arbeiten"
        '
        'mnuDummyLetzteArbeiten
        '
        Me.mnuDummyLetzteArbeiten.Name = "mnuDummyLetzteArbeiten"
        Me.mnuDummyLetzteArbeiten.Size = New System.Drawing.Size(197, 22)
        Me.mnuDummyLetzteArbeiten.Text = "Wird dynamisch gefüllt"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(277, 6)
        '
        'mnuBeenden
        '
        Me.mnuBeenden.Name = "mnuBeenden"
        Me.mnuBeenden.Size = New System.Drawing.Size(280, 22)
        Me.mnuBeenden.Text = "Beenden"
        '
        'MainMenu
        '
        Me.MainMenu.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProjekt, Me.mnuBearbeiten, Me.mnuAnsicht, Me.mnuDienste, Me.mnuExtras, Me.mnuFragezeichen})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(1036, 24)
        Me.MainMenu.TabIndex = 5
        Me.MainMenu.Text = "MenuStrip1"
        Me.C1ThemeController1.SetTheme(Me.MainMenu, "(default)")
        '
        'mnuBearbeiten
        '
        Me.mnuBearbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSchaetzungUmbenennen, Me.mnuSchaetzungsparameterEingeben, Me.ToolStripSeparator12, Me.mnuLosEinfuegen, Me.mnuBauteilEinfuegen, Me.mnuKostengruppenEinfuegen, Me.mnuFreieEingabeEinfuegen, Me.mnuPositionEinfuegen, Me.mnuUeberschriftEinfuegen, Me.mnuElementeEinfuegen, Me.ToolStripSeparator6, Me.mnuLoescheAktPos, Me.mnuSetNullAktPos, Me.mnuLoescheNULLWertZeilen, Me.ToolStripSeparator28, Me.mnuAusschneiden, Me.mnuKopieren, Me.mnuEinfuegen, Me.ToolStripSeparator29, Me.mnuBudgetspalteNeuBerechnen, Me.mnuSchaetzpreisanpassung, Me.ToolStripSeparator30, Me.mnuVergleichsprojekteHinzufuegen, Me.mnuVergleichsprojekteEntfernen})
        Me.mnuBearbeiten.Name = "mnuBearbeiten"
        Me.mnuBearbeiten.Size = New System.Drawing.Size(75, 20)
        Me.mnuBearbeiten.Text = "Bearbeiten"
        '
        'mnuSchaetzungUmbenennen
        '
        Me.mnuSchaetzungUmbenennen.Name = "mnuSchaetzungUmbenennen"
        Me.mnuSchaetzungUmbenennen.Size = New System.Drawing.Size(245, 22)
        Me.mnuSchaetzungUmbenennen.Text = "Schätzung umbenennen"
        '
        'mnuSchaetzungsparameterEingeben
        '
        Me.mnuSchaetzungsparameterEingeben.Name = "mnuSchaetzungsparameterEingeben"
        Me.mnuSchaetzungsparameterEingeben.Size = New System.Drawing.Size(245, 22)
        Me.mnuSchaetzungsparameterEingeben.Text = "Kostenkennwerte eingeben ..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(242, 6)
        '
        'mnuLosEinfuegen
        '
        Me.mnuLosEinfuegen.Name = "mnuLosEinfuegen"
        Me.mnuLosEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuLosEinfuegen.Text = "Los einfügen ..."
        '
        'mnuBauteilEinfuegen
        '
        Me.mnuBauteilEinfuegen.Name = "mnuBauteilEinfuegen"
        Me.mnuBauteilEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuBauteilEinfuegen.Text = "Bauteil einfügen ..."
        '
        'mnuKostengruppenEinfuegen
        '
        Me.mnuKostengruppenEinfuegen.Name = "mnuKostengruppenEinfuegen"
        Me.mnuKostengruppenEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuKostengruppenEinfuegen.Text = "Kostengruppen / LBs einfügen"
        '
        'mnuFreieEingabeEinfuegen
        '
        Me.mnuFreieEingabeEinfuegen.Name = "mnuFreieEingabeEinfuegen"
        Me.mnuFreieEingabeEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuFreieEingabeEinfuegen.Text = "Freie Eingabe einfügen ..."
        '
        'mnuPositionEinfuegen
        '
        Me.mnuPositionEinfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFreieEingabePosition, Me.mnuStammtextePosition, Me.mnuLeistungsverzeichnisPosition, Me.mnuSTLBBauPosition})
        Me.mnuPositionEinfuegen.Name = "mnuPositionEinfuegen"
        Me.mnuPositionEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuPositionEinfuegen.Text = "Position einfügen"
        '
        'mnuFreieEingabePosition
        '
        Me.mnuFreieEingabePosition.Name = "mnuFreieEingabePosition"
        Me.mnuFreieEingabePosition.Size = New System.Drawing.Size(194, 22)
        Me.mnuFreieEingabePosition.Text = "Freie Eingabe ..."
        '
        'mnuStammtextePosition
        '
        Me.mnuStammtextePosition.Name = "mnuStammtextePosition"
        Me.mnuStammtextePosition.Size = New System.Drawing.Size(194, 22)
        Me.mnuStammtextePosition.Text = "Stammtexte ..."
        '
        'mnuLeistungsverzeichnisPosition
        '
        Me.mnuLeistungsverzeichnisPosition.Name = "mnuLeistungsverzeichnisPosition"
        Me.mnuLeistungsverzeichnisPosition.Size = New System.Drawing.Size(194, 22)
        Me.mnuLeistungsverzeichnisPosition.Text = "Leistungsverzeichnis ..."
        '
        'mnuSTLBBauPosition
        '
        Me.mnuSTLBBauPosition.Name = "mnuSTLBBauPosition"
        Me.mnuSTLBBauPosition.Size = New System.Drawing.Size(194, 22)
        Me.mnuSTLBBauPosition.Text = "STLB-Bau ..."
        '
        'mnuUeberschriftEinfuegen
        '
        Me.mnuUeberschriftEinfuegen.Name = "mnuUeberschriftEinfuegen"
        Me.mnuUeberschriftEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuUeberschriftEinfuegen.Text = "Überschrift einfügen ..."
        '
        'mnuElementeEinfuegen
        '
        Me.mnuElementeEinfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuElementeEinfuegenElementkatalog, Me.mnuElementeEinfuegenDBDKostenelemente})
        Me.mnuElementeEinfuegen.Name = "mnuElementeEinfuegen"
        Me.mnuElementeEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuElementeEinfuegen.Text = "Elemente einfügen"
        '
        'mnuElementeEinfuegenElementkatalog
        '
        Me.mnuElementeEinfuegenElementkatalog.Name = "mnuElementeEinfuegenElementkatalog"
        Me.mnuElementeEinfuegenElementkatalog.Size = New System.Drawing.Size(197, 22)
        Me.mnuElementeEinfuegenElementkatalog.Text = "Elementkatalog ..."
        '
        'mnuElementeEinfuegenDBDKostenelemente
        '
        Me.mnuElementeEinfuegenDBDKostenelemente.Name = "mnuElementeEinfuegenDBDKostenelemente"
        Me.mnuElementeEinfuegenDBDKostenelemente.Size = New System.Drawing.Size(197, 22)
        Me.mnuElementeEinfuegenDBDKostenelemente.Text = "DBD Kostenelemente ..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(242, 6)
        '
        'mnuLoescheAktPos
        '
        Me.mnuLoescheAktPos.Name = "mnuLoescheAktPos"
        Me.mnuLoescheAktPos.Size = New System.Drawing.Size(245, 22)
        Me.mnuLoescheAktPos.Text = "Lösche aktuelle Zeile ..."
        '
        'mnuSetNullAktPos
        '
        Me.mnuSetNullAktPos.Name = "mnuSetNullAktPos"
        Me.mnuSetNullAktPos.Size = New System.Drawing.Size(245, 22)
        Me.mnuSetNullAktPos.Text = "Setze aktuelle Zeile zurück ..."
        '
        'mnuLoescheNULLWertZeilen
        '
        Me.mnuLoescheNULLWertZeilen.Name = "mnuLoescheNULLWertZeilen"
        Me.mnuLoescheNULLWertZeilen.Size = New System.Drawing.Size(245, 22)
        Me.mnuLoescheNULLWertZeilen.Text = "Lösche NULL-Wert Zeilen ..."
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(242, 6)
        Me.ToolStripSeparator28.Visible = False
        '
        'mnuAusschneiden
        '
        Me.mnuAusschneiden.Name = "mnuAusschneiden"
        Me.mnuAusschneiden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuAusschneiden.Size = New System.Drawing.Size(245, 22)
        Me.mnuAusschneiden.Text = "Ausschneiden"
        Me.mnuAusschneiden.Visible = False
        '
        'mnuKopieren
        '
        Me.mnuKopieren.Name = "mnuKopieren"
        Me.mnuKopieren.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuKopieren.Size = New System.Drawing.Size(245, 22)
        Me.mnuKopieren.Text = "Kopieren"
        Me.mnuKopieren.Visible = False
        '
        'mnuEinfuegen
        '
        Me.mnuEinfuegen.Name = "mnuEinfuegen"
        Me.mnuEinfuegen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEinfuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuEinfuegen.Text = "Einfügen"
        Me.mnuEinfuegen.Visible = False
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(242, 6)
        '
        'mnuBudgetspalteNeuBerechnen
        '
        Me.mnuBudgetspalteNeuBerechnen.Name = "mnuBudgetspalteNeuBerechnen"
        Me.mnuBudgetspalteNeuBerechnen.Size = New System.Drawing.Size(245, 22)
        Me.mnuBudgetspalteNeuBerechnen.Text = "Budgetspalte neu berechnen"
        '
        'mnuSchaetzpreisanpassung
        '
        Me.mnuSchaetzpreisanpassung.Name = "mnuSchaetzpreisanpassung"
        Me.mnuSchaetzpreisanpassung.Size = New System.Drawing.Size(245, 22)
        Me.mnuSchaetzpreisanpassung.Text = "Schätzpreisanpassung ..."
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(242, 6)
        '
        'mnuVergleichsprojekteHinzufuegen
        '
        Me.mnuVergleichsprojekteHinzufuegen.Name = "mnuVergleichsprojekteHinzufuegen"
        Me.mnuVergleichsprojekteHinzufuegen.Size = New System.Drawing.Size(245, 22)
        Me.mnuVergleichsprojekteHinzufuegen.Text = "Vergleichsprojekte hinzufügen ..."
        '
        'mnuVergleichsprojekteEntfernen
        '
        Me.mnuVergleichsprojekteEntfernen.Name = "mnuVergleichsprojekteEntfernen"
        Me.mnuVergleichsprojekteEntfernen.Size = New System.Drawing.Size(245, 22)
        Me.mnuVergleichsprojekteEntfernen.Text = "Vergleichsprojekte entfernen ..."
        '
        'mnuAnsicht
        '
        Me.mnuAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuZusfasGridEin, Me.mnuUnterenBereichEinblenden, Me.mnuTreeEinblenden, Me.mnuAktivleisteEinAusblenden, Me.ToolStripSeparatorWindows7Programmansicht, Me.mnuWindows7Programmansicht, Me.ToolStripSeparator2, Me.mnuProjektkostenauswertung, Me.mnuGrafischeDarstellung, Me.ToolStripSeparator19, Me.mnuAktualisieren, Me.mnuAktualisierenProjektbaum, Me.TestRAToolStripMenuItem})
        Me.mnuAnsicht.Name = "mnuAnsicht"
        Me.mnuAnsicht.Size = New System.Drawing.Size(59, 20)
        Me.mnuAnsicht.Text = "Ansicht"
        '
        'mnuZusfasGridEin
        '
        Me.mnuZusfasGridEin.Checked = True
        Me.mnuZusfasGridEin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuZusfasGridEin.Name = "mnuZusfasGridEin"
        Me.mnuZusfasGridEin.Size = New System.Drawing.Size(350, 22)
        Me.mnuZusfasGridEin.Text = "Zusammenfassung ein-/ausblenden "
        '
        'mnuUnterenBereichEinblenden
        '
        Me.mnuUnterenBereichEinblenden.Checked = True
        Me.mnuUnterenBereichEinblenden.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuUnterenBereichEinblenden.Name = "mnuUnterenBereichEinblenden"
        Me.mnuUnterenBereichEinblenden.Size = New System.Drawing.Size(350, 22)
        Me.mnuUnterenBereichEinblenden.Text = "Budgetpuffer ein-/ausblenden"
        '
        'mnuTreeEinblenden
        '
        Me.mnuTreeEinblenden.Checked = True
        Me.mnuTreeEinblenden.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTreeEinblenden.Name = "mnuTreeEinblenden"
        Me.mnuTreeEinblenden.Size = New System.Drawing.Size(350, 22)
        Me.mnuTreeEinblenden.Text = "Baum ein-/ausblenden"
        '
        'mnuAktivleisteEinAusblenden
        '
        Me.mnuAktivleisteEinAusblenden.Checked = True
        Me.mnuAktivleisteEinAusblenden.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAktivleisteEinAusblenden.Name = "mnuAktivleisteEinAusblenden"
        Me.mnuAktivleisteEinAusblenden.Size = New System.Drawing.Size(350, 22)
        Me.mnuAktivleisteEinAusblenden.Text = "Aktivleiste ein-/ausblenden"
        '
        'ToolStripSeparatorWindows7Programmansicht
        '
        Me.ToolStripSeparatorWindows7Programmansicht.Name = "ToolStripSeparatorWindows7Programmansicht"
        Me.ToolStripSeparatorWindows7Programmansicht.Size = New System.Drawing.Size(347, 6)
        '
        'mnuWindows7Programmansicht
        '
        Me.mnuWindows7Programmansicht.Name = "mnuWindows7Programmansicht"
        Me.mnuWindows7Programmansicht.Size = New System.Drawing.Size(350, 22)
        Me.mnuWindows7Programmansicht.Text = "Windows 7 Programmansicht"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(347, 6)
        '
        'mnuProjektkostenauswertung
        '
        Me.mnuProjektkostenauswertung.Name = "mnuProjektkostenauswertung"
        Me.mnuProjektkostenauswertung.Size = New System.Drawing.Size(350, 22)
        Me.mnuProjektkostenauswertung.Text = "Projektkostenfortschreibung nach DIN276/AKS/LB ..."
        '
        'mnuGrafischeDarstellung
        '
        Me.mnuGrafischeDarstellung.Name = "mnuGrafischeDarstellung"
        Me.mnuGrafischeDarstellung.Size = New System.Drawing.Size(350, 22)
        Me.mnuGrafischeDarstellung.Text = "Grafische Darstellung"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(347, 6)
        '
        'mnuAktualisieren
        '
        Me.mnuAktualisieren.Name = "mnuAktualisieren"
        Me.mnuAktualisieren.Size = New System.Drawing.Size(350, 22)
        Me.mnuAktualisieren.Text = "Aktualisieren"
        '
        'mnuAktualisierenProjektbaum
        '
        Me.mnuAktualisierenProjektbaum.Name = "mnuAktualisierenProjektbaum"
        Me.mnuAktualisierenProjektbaum.Size = New System.Drawing.Size(350, 22)
        Me.mnuAktualisierenProjektbaum.Text = "Aktualisieren Projektbaum"
        '
        'TestRAToolStripMenuItem
        '
        Me.TestRAToolStripMenuItem.Name = "TestRAToolStripMenuItem"
        Me.TestRAToolStripMenuItem.Size = New System.Drawing.Size(350, 22)
        Me.TestRAToolStripMenuItem.Text = "TestRABI"
        Me.TestRAToolStripMenuItem.Visible = False
        '
        'mnuDienste
        '
        Me.mnuDienste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCADEinlesen, Me.ToolStripSeparatorCADEinlesen, Me.mnuSichernKostenschaetzung, Me.mnuZuruecksichernKostenschaetzung, Me.mnuTeilsicherungKostenplanung, Me.mnuTeilruecksicherungKostenplanung, Me.ToolStripSeparator38, Me.mnuSichernProjekte, Me.mnuZuruecksichernProjekte, Me.ToolStripSeparator17, Me.mnuGesamtschaetzsummeSperren, Me.mnuBudgetAlsSchaetzwertUebernehmen, Me.mnuSchaetzwertAlsBudgetUebernehemen, Me.mnuBudgetspalteAuf0Setzen, Me.ToolStripSeparator18, Me.mnuExportierenNach, Me.mnuLVfuerAVAerstellen, Me.ToolStripSeparator33, Me.mnuDinLBBezeichnungenReorganisieren, Me.ToolStripSeparator39, Me.mnuSichernElementkatalog, Me.mnuZuruecksichernElementkatalog})
        Me.mnuDienste.Name = "mnuDienste"
        Me.mnuDienste.Size = New System.Drawing.Size(58, 20)
        Me.mnuDienste.Text = "Dienste"
        '
        'mnuCADEinlesen
        '
        Me.mnuCADEinlesen.Name = "mnuCADEinlesen"
        Me.mnuCADEinlesen.Size = New System.Drawing.Size(281, 22)
        Me.mnuCADEinlesen.Text = "CAD einlesen ..."
        '
        'ToolStripSeparatorCADEinlesen
        '
        Me.ToolStripSeparatorCADEinlesen.Name = "ToolStripSeparatorCADEinlesen"
        Me.ToolStripSeparatorCADEinlesen.Size = New System.Drawing.Size(278, 6)
        '
        'mnuSichernKostenschaetzung
        '
        Me.mnuSichernKostenschaetzung.Name = "mnuSichernKostenschaetzung"
        Me.mnuSichernKostenschaetzung.Size = New System.Drawing.Size(281, 22)
        Me.mnuSichernKostenschaetzung.Text = "Sichern Kostenplanung ..."
        '
        'mnuZuruecksichernKostenschaetzung
        '
        Me.mnuZuruecksichernKostenschaetzung.Name = "mnuZuruecksichernKostenschaetzung"
        Me.mnuZuruecksichernKostenschaetzung.Size = New System.Drawing.Size(281, 22)
        Me.mnuZuruecksichernKostenschaetzung.Text = "Zurücksichern Kostenplanung ..."
        '
        'mnuTeilsicherungKostenplanung
        '
        Me.mnuTeilsicherungKostenplanung.Name = "mnuTeilsicherungKostenplanung"
        Me.mnuTeilsicherungKostenplanung.Size = New System.Drawing.Size(281, 22)
        Me.mnuTeilsicherungKostenplanung.Text = "Teilsicherung Kostenplanung ..."
        '
        'mnuTeilruecksicherungKostenplanung
        '
        Me.mnuTeilruecksicherungKostenplanung.Name = "mnuTeilruecksicherungKostenplanung"
        Me.mnuTeilruecksicherungKostenplanung.Size = New System.Drawing.Size(281, 22)
        Me.mnuTeilruecksicherungKostenplanung.Text = "Teilrücksicherung Kostenplanung ..."
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(278, 6)
        '
        'mnuSichernProjekte
        '
        Me.mnuSichernProjekte.Name = "mnuSichernProjekte"
        Me.mnuSichernProjekte.Size = New System.Drawing.Size(281, 22)
        Me.mnuSichernProjekte.Text = "Sichern Projekt(e) ..."
        '
        'mnuZuruecksichernProjekte
        '
        Me.mnuZuruecksichernProjekte.Name = "mnuZuruecksichernProjekte"
        Me.mnuZuruecksichernProjekte.Size = New System.Drawing.Size(281, 22)
        Me.mnuZuruecksichernProjekte.Text = "Zurücksichern Projekt(e) ..."
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(278, 6)
        '
        'mnuGesamtschaetzsummeSperren
        '
        Me.mnuGesamtschaetzsummeSperren.Name = "mnuGesamtschaetzsummeSperren"
        Me.mnuGesamtschaetzsummeSperren.Size = New System.Drawing.Size(281, 22)
        Me.mnuGesamtschaetzsummeSperren.Text = "Budgetspalte sperren"
        '
        'mnuBudgetAlsSchaetzwertUebernehmen
        '
        Me.mnuBudgetAlsSchaetzwertUebernehmen.Name = "mnuBudgetAlsSchaetzwertUebernehmen"
        Me.mnuBudgetAlsSchaetzwertUebernehmen.Size = New System.Drawing.Size(281, 22)
        Me.mnuBudgetAlsSchaetzwertUebernehmen.Text = "Budget als Schätzwert übernehmen ..."
        '
        'mnuSchaetzwertAlsBudgetUebernehemen
        '
        Me.mnuSchaetzwertAlsBudgetUebernehemen.Name = "mnuSchaetzwertAlsBudgetUebernehemen"
        Me.mnuSchaetzwertAlsBudgetUebernehemen.Size = New System.Drawing.Size(281, 22)
        Me.mnuSchaetzwertAlsBudgetUebernehemen.Text = "Schätzwert als Budget übernehemen ..."
        '
        'mnuBudgetspalteAuf0Setzen
        '
        Me.mnuBudgetspalteAuf0Setzen.Name = "mnuBudgetspalteAuf0Setzen"
        Me.mnuBudgetspalteAuf0Setzen.Size = New System.Drawing.Size(281, 22)
        Me.mnuBudgetspalteAuf0Setzen.Text = "Budgetspalte auf 0 setzen ..."
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(278, 6)
        '
        'mnuExportierenNach
        '
        Me.mnuExportierenNach.Name = "mnuExportierenNach"
        Me.mnuExportierenNach.Size = New System.Drawing.Size(281, 22)
        Me.mnuExportierenNach.Text = "Exportieren nach ..."
        '
        'mnuLVfuerAVAerstellen
        '
        Me.mnuLVfuerAVAerstellen.Name = "mnuLVfuerAVAerstellen"
        Me.mnuLVfuerAVAerstellen.Size = New System.Drawing.Size(281, 22)
        Me.mnuLVfuerAVAerstellen.Text = "LV für AVA erstellen ..."
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(278, 6)
        '
        'mnuDinLBBezeichnungenReorganisieren
        '
        Me.mnuDinLBBezeichnungenReorganisieren.Name = "mnuDinLBBezeichnungenReorganisieren"
        Me.mnuDinLBBezeichnungenReorganisieren.Size = New System.Drawing.Size(281, 22)
        Me.mnuDinLBBezeichnungenReorganisieren.Text = "DIN-/LB-Bezeichnungen reorganisieren"
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(278, 6)
        '
        'mnuSichernElementkatalog
        '
        Me.mnuSichernElementkatalog.Name = "mnuSichernElementkatalog"
        Me.mnuSichernElementkatalog.Size = New System.Drawing.Size(281, 22)
        Me.mnuSichernElementkatalog.Text = "Sichern Elementkatalog ..."
        '
        'mnuZuruecksichernElementkatalog
        '
        Me.mnuZuruecksichernElementkatalog.Name = "mnuZuruecksichernElementkatalog"
        Me.mnuZuruecksichernElementkatalog.Size = New System.Drawing.Size(281, 22)
        Me.mnuZuruecksichernElementkatalog.Text = "Zurücksichern Elementkatalog ..."
        '
        'mnuExtras
        '
        Me.mnuExtras.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCADSchnittstelleDefinieren, Me.ToolStripSeparatorCADDef, Me.mnuSchaetzungsparameterBearbeiten, Me.ToolStripSeparator11, Me.mnuEigeneKostengruppenBearbeiten, Me.ToolStripSeparator13, Me.mnuDimensionenBearbeiten, Me.ToolStripSeparatorBerechtigungsvergabe, Me.mnuBerechtigungsvergabe, Me.ToolStripSeparator32, Me.mnuOptionen})
        Me.mnuExtras.Name = "mnuExtras"
        Me.mnuExtras.Size = New System.Drawing.Size(50, 20)
        Me.mnuExtras.Text = "Extras"
        '
        'mnuCADSchnittstelleDefinieren
        '
        Me.mnuCADSchnittstelleDefinieren.Name = "mnuCADSchnittstelleDefinieren"
        Me.mnuCADSchnittstelleDefinieren.Size = New System.Drawing.Size(236, 22)
        Me.mnuCADSchnittstelleDefinieren.Text = "CAD Schnittstelle definieren ..."
        '
        'ToolStripSeparatorCADDef
        '
        Me.ToolStripSeparatorCADDef.Name = "ToolStripSeparatorCADDef"
        Me.ToolStripSeparatorCADDef.Size = New System.Drawing.Size(233, 6)
        '
        'mnuSchaetzungsparameterBearbeiten
        '
        Me.mnuSchaetzungsparameterBearbeiten.Name = "mnuSchaetzungsparameterBearbeiten"
        Me.mnuSchaetzungsparameterBearbeiten.Size = New System.Drawing.Size(236, 22)
        Me.mnuSchaetzungsparameterBearbeiten.Text = "Kostenkennwerte bearbeiten ..."
        Me.mnuSchaetzungsparameterBearbeiten.Visible = False
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(233, 6)
        Me.ToolStripSeparator11.Visible = False
        '
        'mnuEigeneKostengruppenBearbeiten
        '
        Me.mnuEigeneKostengruppenBearbeiten.Name = "mnuEigeneKostengruppenBearbeiten"
        Me.mnuEigeneKostengruppenBearbeiten.Size = New System.Drawing.Size(236, 22)
        Me.mnuEigeneKostengruppenBearbeiten.Text = "Kostengruppen bearbeiten ..."
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(233, 6)
        '
        'mnuDimensionenBearbeiten
        '
        Me.mnuDimensionenBearbeiten.Name = "mnuDimensionenBearbeiten"
        Me.mnuDimensionenBearbeiten.Size = New System.Drawing.Size(236, 22)
        Me.mnuDimensionenBearbeiten.Text = "Dimensionen bearbeiten ..."
        '
        'ToolStripSeparatorBerechtigungsvergabe
        '
        Me.ToolStripSeparatorBerechtigungsvergabe.Name = "ToolStripSeparatorBerechtigungsvergabe"
        Me.ToolStripSeparatorBerechtigungsvergabe.Size = New System.Drawing.Size(233, 6)
        '
        'mnuBerechtigungsvergabe
        '
        Me.mnuBerechtigungsvergabe.Name = "mnuBerechtigungsvergabe"
        Me.mnuBerechtigungsvergabe.Size = New System.Drawing.Size(236, 22)
        Me.mnuBerechtigungsvergabe.Text = "Berechtigungsvergabe ..."
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(233, 6)
        '
        'mnuOptionen
        '
        Me.mnuOptionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptAllgOpt, Me.ToolStripSeparator21, Me.mnuOptDatenfelderEinstellen, Me.mnuAufStandardZuruecksetzen})
        Me.mnuOptionen.Name = "mnuOptionen"
        Me.mnuOptionen.Size = New System.Drawing.Size(236, 22)
        Me.mnuOptionen.Text = "Optionen"
        '
        'mnuOptAllgOpt
        '
        Me.mnuOptAllgOpt.Name = "mnuOptAllgOpt"
        Me.mnuOptAllgOpt.Size = New System.Drawing.Size(214, 22)
        Me.mnuOptAllgOpt.Text = "Allgemeine Optionen ..."
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(211, 6)
        '
        'mnuOptDatenfelderEinstellen
        '
        Me.mnuOptDatenfelderEinstellen.Name = "mnuOptDatenfelderEinstellen"
        Me.mnuOptDatenfelderEinstellen.Size = New System.Drawing.Size(214, 22)

    End Sub

End Class
