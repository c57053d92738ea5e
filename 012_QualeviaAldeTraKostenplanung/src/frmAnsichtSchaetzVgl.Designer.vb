<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnsichtSchaetzVgl
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnsichtSchaetzVgl))
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.PBFortschritt = New System.Windows.Forms.ToolStripProgressBar
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuDateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUebernehmenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDruckvorschauToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSchnelldruckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbbrechenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAusschneidenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuKopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEinfuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLoeschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditiermodusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMehrfachauswahlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAllesSelektierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelektierungAufhebenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSucheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWeitersuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSymbolleisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStatusleisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDiensteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportierenNachToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSDDBCollapseGridDetail = New System.Windows.Forms.ToolStripDropDownButton
        Me.TSMIAufklappen = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMIZuklappen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSBSchnelldruck = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBCopyToClipboard = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.C1FlexGridClassicUebersicht = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.StatusBar.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.C1FlexGridClassicUebersicht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PBFortschritt, Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 400)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(832, 23)
        Me.StatusBar.TabIndex = 8
        Me.StatusBar.Text = "StatusStrip1"
        '
        'PBFortschritt
        '
        Me.PBFortschritt.Name = "PBFortschritt"
        Me.PBFortschritt.Size = New System.Drawing.Size(100, 17)
        Me.PBFortschritt.Step = 1
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 19)
        Me.LBAktDetailAnzeige.Text = "LBAktDetailAnz"
        Me.LBAktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBPosition
        '
        Me.LBPosition.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBPosition.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBPosition.Name = "LBPosition"
        Me.LBPosition.Size = New System.Drawing.Size(90, 19)
        Me.LBPosition.Text = "*** Position ***"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDateiToolStripMenuItem, Me.mnuBearbeitenToolStripMenuItem, Me.mnuAnsichtToolStripMenuItem, Me.mnuDiensteToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(832, 24)
        Me.MenuStrip1.TabIndex = 9
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuDateiToolStripMenuItem
        '
        Me.mnuDateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUebernehmenToolStripMenuItem, Me.ToolStripSeparator4, Me.mnuNeuToolStripMenuItem, Me.ToolStripSeparator5, Me.mnuDruckvorschauToolStripMenuItem, Me.mnuSchnelldruckToolStripMenuItem, Me.ToolStripSeparator6, Me.mnuAbbrechenToolStripMenuItem})
        Me.mnuDateiToolStripMenuItem.Name = "mnuDateiToolStripMenuItem"
        Me.mnuDateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.mnuDateiToolStripMenuItem.Text = "Datei"
        '
        'mnuUebernehmenToolStripMenuItem
        '
        Me.mnuUebernehmenToolStripMenuItem.Name = "mnuUebernehmenToolStripMenuItem"
        Me.mnuUebernehmenToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.mnuUebernehmenToolStripMenuItem.Text = "Übernehmen"
        Me.mnuUebernehmenToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(162, 6)
        '
        'mnuNeuToolStripMenuItem
        '
        Me.mnuNeuToolStripMenuItem.Name = "mnuNeuToolStripMenuItem"
        Me.mnuNeuToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.mnuNeuToolStripMenuItem.Text = "Neu"
        Me.mnuNeuToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(162, 6)
        Me.ToolStripSeparator5.Visible = False
        '
        'mnuDruckvorschauToolStripMenuItem
        '
        Me.mnuDruckvorschauToolStripMenuItem.Name = "mnuDruckvorschauToolStripMenuItem"
        Me.mnuDruckvorschauToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.mnuDruckvorschauToolStripMenuItem.Text = "Druckvorschau ..."
        '
        'mnuSchnelldruckToolStripMenuItem
        '
        Me.mnuSchnelldruckToolStripMenuItem.Name = "mnuSchnelldruckToolStripMenuItem"
        Me.mnuSchnelldruckToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.mnuSchnelldruckToolStripMenuItem.Text = "Schnelldruck ..."
        Me.mnuSchnelldruckToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(162, 6)
        '
        'mnuAbbrechenToolStripMenuItem
        '
        Me.mnuAbbrechenToolStripMenuItem.Name = "mnuAbbrechenToolStripMenuItem"
        Me.mnuAbbrechenToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.mnuAbbrechenToolStripMenuItem.Text = "Abbrechen"
        '
        'mnuBearbeitenToolStripMenuItem
        '
        Me.mnuBearbeitenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAusschneidenToolStripMenuItem, Me.mnuKopierenToolStripMenuItem, Me.mnuEinfuegenToolStripMenuItem, Me.ToolStripSeparator7, Me.mnuLoeschenToolStripMenuItem, Me.ToolStripSeparator8, Me.mnuEditiermodusToolStripMenuItem, Me.ToolStripSeparator9, Me.mnuMehrfachauswahlToolStripMenuItem, Me.ToolStripSeparator10, Me.mnuAllesSelektierenToolStripMenuItem, Me.mnuSelektierungAufhebenToolStripMenuItem, Me.ToolStripSeparator11, Me.mnuSucheToolStripMenuItem, Me.mnuWeitersuchenToolStripMenuItem})
        Me.mnuBearbeitenToolStripMenuItem.Name = "mnuBearbeitenToolStripMenuItem"
        Me.mnuBearbeitenToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.mnuBearbeitenToolStripMenuItem.Text = "Bearbeiten"
        Me.mnuBearbeitenToolStripMenuItem.Visible = False
        '
        'mnuAusschneidenToolStripMenuItem
        '
        Me.mnuAusschneidenToolStripMenuItem.Name = "mnuAusschneidenToolStripMenuItem"
        Me.mnuAusschneidenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuAusschneidenToolStripMenuItem.Text = "Ausschneiden"
        Me.mnuAusschneidenToolStripMenuItem.Visible = False
        '
        'mnuKopierenToolStripMenuItem
        '
        Me.mnuKopierenToolStripMenuItem.Name = "mnuKopierenToolStripMenuItem"
        Me.mnuKopierenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuKopierenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuKopierenToolStripMenuItem.Text = "Kopieren"
        Me.mnuKopierenToolStripMenuItem.Visible = False
        '
        'mnuEinfuegenToolStripMenuItem
        '
        Me.mnuEinfuegenToolStripMenuItem.Name = "mnuEinfuegenToolStripMenuItem"
        Me.mnuEinfuegenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEinfuegenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuEinfuegenToolStripMenuItem.Text = "Einfügen"
        Me.mnuEinfuegenToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(199, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'mnuLoeschenToolStripMenuItem
        '
        Me.mnuLoeschenToolStripMenuItem.Name = "mnuLoeschenToolStripMenuItem"
        Me.mnuLoeschenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuLoeschenToolStripMenuItem.Text = "Löschen"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(199, 6)
        '
        'mnuEditiermodusToolStripMenuItem
        '
        Me.mnuEditiermodusToolStripMenuItem.Name = "mnuEditiermodusToolStripMenuItem"
        Me.mnuEditiermodusToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuEditiermodusToolStripMenuItem.Text = "Editiermodus"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(199, 6)
        Me.ToolStripSeparator9.Visible = False
        '
        'mnuMehrfachauswahlToolStripMenuItem
        '
        Me.mnuMehrfachauswahlToolStripMenuItem.Name = "mnuMehrfachauswahlToolStripMenuItem"
        Me.mnuMehrfachauswahlToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuMehrfachauswahlToolStripMenuItem.Text = "Mehrfachauswahl"
        Me.mnuMehrfachauswahlToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(199, 6)
        '
        'mnuAllesSelektierenToolStripMenuItem
        '
        Me.mnuAllesSelektierenToolStripMenuItem.Name = "mnuAllesSelektierenToolStripMenuItem"
        Me.mnuAllesSelektierenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuAllesSelektierenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuAllesSelektierenToolStripMenuItem.Text = "Alles selektieren"
        '
        'mnuSelektierungAufhebenToolStripMenuItem
        '
        Me.mnuSelektierungAufhebenToolStripMenuItem.Name = "mnuSelektierungAufhebenToolStripMenuItem"
        Me.mnuSelektierungAufhebenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuSelektierungAufhebenToolStripMenuItem.Text = "Selektierung aufheben"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(199, 6)
        Me.ToolStripSeparator11.Visible = False
        '
        'mnuSucheToolStripMenuItem
        '
        Me.mnuSucheToolStripMenuItem.Name = "mnuSucheToolStripMenuItem"
        Me.mnuSucheToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuSucheToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuSucheToolStripMenuItem.Text = "Suche ..."
        Me.mnuSucheToolStripMenuItem.Visible = False
        '
        'mnuWeitersuchenToolStripMenuItem
        '
        Me.mnuWeitersuchenToolStripMenuItem.Name = "mnuWeitersuchenToolStripMenuItem"
        Me.mnuWeitersuchenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuWeitersuchenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.mnuWeitersuchenToolStripMenuItem.Text = "Weitersuchen"
        Me.mnuWeitersuchenToolStripMenuItem.Visible = False
        '
        'mnuAnsichtToolStripMenuItem
        '
        Me.mnuAnsichtToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSymbolleisteToolStripMenuItem, Me.mnuStatusleisteToolStripMenuItem})
        Me.mnuAnsichtToolStripMenuItem.Name = "mnuAnsichtToolStripMenuItem"
        Me.mnuAnsichtToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.mnuAnsichtToolStripMenuItem.Text = "Ansicht"
        Me.mnuAnsichtToolStripMenuItem.Visible = False
        '
        'mnuSymbolleisteToolStripMenuItem
        '
        Me.mnuSymbolleisteToolStripMenuItem.Name = "mnuSymbolleisteToolStripMenuItem"
        Me.mnuSymbolleisteToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.mnuSymbolleisteToolStripMenuItem.Text = "Symbolleiste"
        '
        'mnuStatusleisteToolStripMenuItem
        '
        Me.mnuStatusleisteToolStripMenuItem.Name = "mnuStatusleisteToolStripMenuItem"
        Me.mnuStatusleisteToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.mnuStatusleisteToolStripMenuItem.Text = "Statusleiste"
        '
        'mnuDiensteToolStripMenuItem
        '
        Me.mnuDiensteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportierenNachToolStripMenuItem})
        Me.mnuDiensteToolStripMenuItem.Name = "mnuDiensteToolStripMenuItem"
        Me.mnuDiensteToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.mnuDiensteToolStripMenuItem.Text = "Dienste"
        '
        'mnuExportierenNachToolStripMenuItem
        '
        Me.mnuExportierenNachToolStripMenuItem.Name = "mnuExportierenNachToolStripMenuItem"
        Me.mnuExportierenNachToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.mnuExportierenNachToolStripMenuItem.Text = "Exportieren nach ..."
        '
        'TSBCloseApp
        '
        Me.TSBCloseApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCloseApp.Image = CType(resources.GetObject("TSBCloseApp.Image"), System.Drawing.Image)
        Me.TSBCloseApp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCloseApp.Name = "TSBCloseApp"
        Me.TSBCloseApp.Size = New System.Drawing.Size(23, 22)
        Me.TSBCloseApp.Text = "TSBCloseApp"
        Me.TSBCloseApp.ToolTipText = "Fenster schließen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSDDBCollapseGridDetail
        '
        Me.TSDDBCollapseGridDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIAufklappen, Me.TSMIZuklappen})
        Me.TSDDBCollapseGridDetail.Image = CType(resources.GetObject("TSDDBCollapseGridDetail.Image"), System.Drawing.Image)
        Me.TSDDBCollapseGridDetail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBCollapseGridDetail.Name = "TSDDBCollapseGridDetail"
        Me.TSDDBCollapseGridDetail.Size = New System.Drawing.Size(29, 22)
        Me.TSDDBCollapseGridDetail.Text = "TSDDBCollapseGridDetail"
        Me.TSDDBCollapseGridDetail.ToolTipText = "Tabelle komplett auf-/zuklappen"
        '
        'TSMIAufklappen
        '
        Me.TSMIAufklappen.Name = "TSMIAufklappen"
        Me.TSMIAufklappen.Size = New System.Drawing.Size(180, 22)
        Me.TSMIAufklappen.Text = "Aufklappen"
        '
        'TSMIZuklappen
        '
        Me.TSMIZuklappen.Name = "TSMIZuklappen"
        Me.TSMIZuklappen.Size = New System.Drawing.Size(180, 22)
        Me.TSMIZuklappen.Text = "Zuklappen"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBSchnelldruck, Me.ToolStripSeparator3, Me.TSBCopyToClipboard, Me.ToolStripSeparator1, Me.TSDDBCollapseGridDetail})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(832, 25)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBSchnelldruck
        '
        Me.TSBSchnelldruck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBSchnelldruck.Image = CType(resources.GetObject("TSBSchnelldruck.Image"), System.Drawing.Image)
        Me.TSBSchnelldruck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBSchnelldruck.Name = "TSBSchnelldruck"
        Me.TSBSchnelldruck.Size = New System.Drawing.Size(23, 22)
        Me.TSBSchnelldruck.Text = "TSBSchnelldruck"
        Me.TSBSchnelldruck.ToolTipText = "Druckvorschau starten"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TSBCopyToClipboard
        '
        Me.TSBCopyToClipboard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCopyToClipboard.Image = CType(resources.GetObject("TSBCopyToClipboard.Image"), System.Drawing.Image)
        Me.TSBCopyToClipboard.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCopyToClipboard.Name = "TSBCopyToClipboard"
        Me.TSBCopyToClipboard.Size = New System.Drawing.Size(23, 22)
        Me.TSBCopyToClipboard.Text = "TSBCopyToClipboard"
        Me.TSBCopyToClipboard.ToolTipText = "Tabelle in Zwischenablage kopieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'C1FlexGridClassicUebersicht
        '
        Me.C1FlexGridClassicUebersicht.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
        Me.C1FlexGridClassicUebersicht.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.C1FlexGridClassicUebersicht.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.C1FlexGridClassicUebersicht.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicUebersicht.ExtendLastCol = True
        Me.C1FlexGridClassicUebersicht.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1FlexGridClassicUebersicht.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicUebersicht.Location = New System.Drawing.Point(33, 67)
        Me.C1FlexGridClassicUebersicht.Name = "C1FlexGridClassicUebersicht"
        Me.C1FlexGridClassicUebersicht.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicUebersicht.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicUebersicht.OutlineCol = -1
        Me.C1FlexGridClassicUebersicht.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexGridClassicUebersicht.Size = New System.Drawing.Size(343, 173)
        Me.C1FlexGridClassicUebersicht.StyleInfo = resources.GetString("C1FlexGridClassicUebersicht.StyleInfo")
        Me.C1FlexGridClassicUebersicht.TabIndex = 11
        Me.C1FlexGridClassicUebersicht.TreeColor = System.Drawing.Color.DarkGray
        '
        'frmAnsichtSchaetzVgl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(832, 423)
        Me.Controls.Add(Me.C1FlexGridClassicUebersicht)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAnsichtSchaetzVgl"
        Me.Text = "Schätzungs-/Kalkulationsvergleich"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.C1FlexGridClassicUebersicht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents LBAktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBPosition As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuDateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUebernehmenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDruckvorschauToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchnelldruckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAbbrechenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAusschneidenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEinfuegenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuLoeschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditiermodusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMehrfachauswahlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAllesSelektierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelektierungAufhebenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSucheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWeitersuchenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnsichtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSymbolleisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStatusleisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDiensteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportierenNachToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PBFortschritt As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSDDBCollapseGridDetail As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSMIAufklappen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIZuklappen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBSchnelldruck As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBCopyToClipboard As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents C1FlexGridClassicUebersicht As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
End Class
