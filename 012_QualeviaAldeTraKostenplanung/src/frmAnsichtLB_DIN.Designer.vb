Partial Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnsichtLB_DIN))
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.PBFortschritt = New System.Windows.Forms.ToolStripProgressBar()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBGesamtbetrag = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuDateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUebernehmenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDruckvorschauToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSchnelldruckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAbbrechenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAusschneidenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEinfuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLoeschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditiermodusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMehrfachauswahlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAllesSelektierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelektierungAufhebenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSucheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWeitersuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnsichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSymbolleisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStatusleisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiensteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportierenNachToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlAnsichten = New System.Windows.Forms.TabControl()
        Me.TabPageLB = New System.Windows.Forms.TabPage()
        Me.C1FlexGridLB = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageDIN18 = New System.Windows.Forms.TabPage()
        Me.C1FlexGridDIN18 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageDIN06 = New System.Windows.Forms.TabPage()
        Me.C1FlexGridDIN06 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageDIN93 = New System.Windows.Forms.TabPage()
        Me.C1FlexGridDIN93 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageDIN81 = New System.Windows.Forms.TabPage()
        Me.C1FlexGridDIN81 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageFreieKG = New System.Windows.Forms.TabPage()
        Me.C1FlexGridFreieKG = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPageAKS = New System.Windows.Forms.TabPage()
        Me.C1FlexGridAKS = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSDDBCollapseGridDetail = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSMIAufklappen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIZuklappen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSBSchnelldruck = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBCopyToClipboard = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.StatusBar.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControlAnsichten.SuspendLayout()
        Me.TabPageLB.SuspendLayout()
        CType(Me.C1FlexGridLB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDIN18.SuspendLayout()
        CType(Me.C1FlexGridDIN18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDIN06.SuspendLayout()
        CType(Me.C1FlexGridDIN06, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDIN93.SuspendLayout()
        CType(Me.C1FlexGridDIN93, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDIN81.SuspendLayout()
        CType(Me.C1FlexGridDIN81, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageFreieKG.SuspendLayout()
        CType(Me.C1FlexGridFreieKG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageAKS.SuspendLayout()
        CType(Me.C1FlexGridAKS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PBFortschritt, Me.LBAktDetailAnzeige, Me.LBGesamtbetrag, Me.LBPosition})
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
        'LBGesamtbetrag
        '
        Me.LBGesamtbetrag.Name = "LBGesamtbetrag"
        Me.LBGesamtbetrag.Size = New System.Drawing.Size(94, 18)
        Me.LBGesamtbetrag.Text = "LBGesamtbetrag"
        '
        'LBPosition
        '
        Me.LBPosition.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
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
        Me.mnuUebernehmenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuUebernehmenToolStripMenuItem.Text = "Übernehmen"
        Me.mnuUebernehmenToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
        '
        'mnuNeuToolStripMenuItem
        '
        Me.mnuNeuToolStripMenuItem.Name = "mnuNeuToolStripMenuItem"
        Me.mnuNeuToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuNeuToolStripMenuItem.Text = "Neu"
        Me.mnuNeuToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(177, 6)
        Me.ToolStripSeparator5.Visible = False
        '
        'mnuDruckvorschauToolStripMenuItem
        '
        Me.mnuDruckvorschauToolStripMenuItem.Name = "mnuDruckvorschauToolStripMenuItem"
        Me.mnuDruckvorschauToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuDruckvorschauToolStripMenuItem.Text = "Druckvorschau ..."
        '
        'mnuSchnelldruckToolStripMenuItem
        '
        Me.mnuSchnelldruckToolStripMenuItem.Name = "mnuSchnelldruckToolStripMenuItem"
        Me.mnuSchnelldruckToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuSchnelldruckToolStripMenuItem.Text = "Schnelldruck ..."
        Me.mnuSchnelldruckToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(177, 6)
        '
        'mnuAbbrechenToolStripMenuItem
        '
        Me.mnuAbbrechenToolStripMenuItem.Name = "mnuAbbrechenToolStripMenuItem"
        Me.mnuAbbrechenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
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
        Me.mnuSymbolleisteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuSymbolleisteToolStripMenuItem.Text = "Symbolleiste"
        '
        'mnuStatusleisteToolStripMenuItem
        '
        Me.mnuStatusleisteToolStripMenuItem.Name = "mnuStatusleisteToolStripMenuItem"
        Me.mnuStatusleisteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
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
        Me.mnuExportierenNachToolStripMenuItem.Image = CType(resources.GetObject("mnuExportierenNachToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuExportierenNachToolStripMenuItem.Name = "mnuExportierenNachToolStripMenuItem"
        Me.mnuExportierenNachToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.mnuExportierenNachToolStripMenuItem.Text = "Exportieren nach ..."
        '
        'TabControlAnsichten
        '
        Me.TabControlAnsichten.Controls.Add(Me.TabPageLB)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageDIN18)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageDIN06)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageDIN93)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageDIN81)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageFreieKG)
        Me.TabControlAnsichten.Controls.Add(Me.TabPageAKS)
        Me.TabControlAnsichten.Location = New System.Drawing.Point(12, 109)
        Me.TabControlAnsichten.Name = "TabControlAnsichten"
        Me.TabControlAnsichten.SelectedIndex = 0
        Me.TabControlAnsichten.Size = New System.Drawing.Size(651, 177)
        Me.TabControlAnsichten.TabIndex = 10
        '
        'TabPageLB
        '
        Me.TabPageLB.Controls.Add(Me.C1FlexGridLB)
        Me.TabPageLB.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLB.Name = "TabPageLB"
        Me.TabPageLB.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLB.Size = New System.Drawing.Size(643, 151)
        Me.TabPageLB.TabIndex = 0
        Me.TabPageLB.Text = "Leistungsbereich"
        Me.TabPageLB.UseVisualStyleBackColor = True
        '
        'C1FlexGridLB
        '
        Me.C1FlexGridLB.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridLB.Location = New System.Drawing.Point(17, 23)
        Me.C1FlexGridLB.Name = "C1FlexGridLB"
        Me.C1FlexGridLB.Rows.DefaultSize = 17
        Me.C1FlexGridLB.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridLB.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridLB.TabIndex = 0
        '
        'TabPageDIN18
        '
        Me.TabPageDIN18.Controls.Add(Me.C1FlexGridDIN18)
        Me.TabPageDIN18.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDIN18.Name = "TabPageDIN18"
        Me.TabPageDIN18.Size = New System.Drawing.Size(643, 151)
        Me.TabPageDIN18.TabIndex = 6
        Me.TabPageDIN18.Text = "DIN 276:2018"
        Me.TabPageDIN18.UseVisualStyleBackColor = True
        '
        'C1FlexGridDIN18
        '
        Me.C1FlexGridDIN18.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridDIN18.Location = New System.Drawing.Point(90, 23)
        Me.C1FlexGridDIN18.Name = "C1FlexGridDIN18"
        Me.C1FlexGridDIN18.Rows.DefaultSize = 17
        Me.C1FlexGridDIN18.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridDIN18.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridDIN18.TabIndex = 2
        '
        'TabPageDIN06
        '
        Me.TabPageDIN06.Controls.Add(Me.C1FlexGridDIN06)
        Me.TabPageDIN06.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDIN06.Name = "TabPageDIN06"
        Me.TabPageDIN06.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDIN06.Size = New System.Drawing.Size(643, 151)
        Me.TabPageDIN06.TabIndex = 1
        Me.TabPageDIN06.Text = "DIN 276:2008"
        Me.TabPageDIN06.UseVisualStyleBackColor = True
        '
        'C1FlexGridDIN06
        '
        Me.C1FlexGridDIN06.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridDIN06.Location = New System.Drawing.Point(163, 18)
        Me.C1FlexGridDIN06.Name = "C1FlexGridDIN06"
        Me.C1FlexGridDIN06.Rows.DefaultSize = 17
        Me.C1FlexGridDIN06.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridDIN06.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridDIN06.TabIndex = 1
        '
        'TabPageDIN93
        '
        Me.TabPageDIN93.Controls.Add(Me.C1FlexGridDIN93)
        Me.TabPageDIN93.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDIN93.Name = "TabPageDIN93"
        Me.TabPageDIN93.Size = New System.Drawing.Size(643, 151)
        Me.TabPageDIN93.TabIndex = 2
        Me.TabPageDIN93.Text = "DIN 276:1993"
        Me.TabPageDIN93.UseVisualStyleBackColor = True
        '
        'C1FlexGridDIN93
        '
        Me.C1FlexGridDIN93.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridDIN93.Location = New System.Drawing.Point(400, 22)
        Me.C1FlexGridDIN93.Name = "C1FlexGridDIN93"
        Me.C1FlexGridDIN93.Rows.DefaultSize = 17
        Me.C1FlexGridDIN93.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridDIN93.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridDIN93.TabIndex = 1
        '
        'TabPageDIN81
        '
        Me.TabPageDIN81.Controls.Add(Me.C1FlexGridDIN81)
        Me.TabPageDIN81.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDIN81.Name = "TabPageDIN81"
        Me.TabPageDIN81.Size = New System.Drawing.Size(643, 151)
        Me.TabPageDIN81.TabIndex = 3
        Me.TabPageDIN81.Text = "DIN 276:1981"
        Me.TabPageDIN81.UseVisualStyleBackColor = True
        '
        'C1FlexGridDIN81
        '
        Me.C1FlexGridDIN81.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridDIN81.Location = New System.Drawing.Point(228, 24)
        Me.C1FlexGridDIN81.Name = "C1FlexGridDIN81"
        Me.C1FlexGridDIN81.Rows.DefaultSize = 17
        Me.C1FlexGridDIN81.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridDIN81.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridDIN81.TabIndex = 1
        '
        'TabPageFreieKG
        '
        Me.TabPageFreieKG.Controls.Add(Me.C1FlexGridFreieKG)
        Me.TabPageFreieKG.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFreieKG.Name = "TabPageFreieKG"
        Me.TabPageFreieKG.Size = New System.Drawing.Size(643, 151)
        Me.TabPageFreieKG.TabIndex = 4
        Me.TabPageFreieKG.Text = "Freie KG"
        Me.TabPageFreieKG.UseVisualStyleBackColor = True
        '
        'C1FlexGridFreieKG
        '
        Me.C1FlexGridFreieKG.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridFreieKG.Location = New System.Drawing.Point(295, 25)
        Me.C1FlexGridFreieKG.Name = "C1FlexGridFreieKG"
        Me.C1FlexGridFreieKG.Rows.DefaultSize = 17
        Me.C1FlexGridFreieKG.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridFreieKG.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridFreieKG.TabIndex = 1
        '
        'TabPageAKS
        '
        Me.TabPageAKS.Controls.Add(Me.C1FlexGridAKS)
        Me.TabPageAKS.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAKS.Name = "TabPageAKS"
        Me.TabPageAKS.Size = New System.Drawing.Size(643, 151)
        Me.TabPageAKS.TabIndex = 5
        Me.TabPageAKS.Text = "AKS"
        Me.TabPageAKS.UseVisualStyleBackColor = True
        '
        'C1FlexGridAKS
        '
        Me.C1FlexGridAKS.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridAKS.Location = New System.Drawing.Point(451, 26)
        Me.C1FlexGridAKS.Name = "C1FlexGridAKS"
        Me.C1FlexGridAKS.Rows.DefaultSize = 17
        Me.C1FlexGridAKS.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.C1FlexGridAKS.Size = New System.Drawing.Size(174, 100)
        Me.C1FlexGridAKS.TabIndex = 1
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
        'frmAnsichtLB_DIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(832, 423)
        Me.Controls.Add(Me.TabControlAnsichten)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAnsichtLB_DIN"
        Me.Text = "Übersicht(en)"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControlAnsichten.ResumeLayout(False)
        Me.TabPageLB.ResumeLayout(False)
        CType(Me.C1FlexGridLB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDIN18.ResumeLayout(False)
        CType(Me.C1FlexGridDIN18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDIN06.ResumeLayout(False)
        CType(Me.C1FlexGridDIN06, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDIN93.ResumeLayout(False)
        CType(Me.C1FlexGridDIN93, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDIN81.ResumeLayout(False)
        CType(Me.C1FlexGridDIN81, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageFreieKG.ResumeLayout(False)
        CType(Me.C1FlexGridFreieKG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAKS.ResumeLayout(False)
        CType(Me.C1FlexGridAKS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
