Partial Class frmElemente
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElemente))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuDateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUebernehmenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUebernehemenUndFensterSchliessenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorNeuStart = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUeberschriftHinzufuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPositionHinzufuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuElementHinzufuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorNeuEnde = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPositionErsetzenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuElementErsetzenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorErsetzenEnde = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDruckvorschauToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSchnelldruckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.mnuAktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiensteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportierenNachToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.LBGeheZuElement = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBMovePrev = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBMoveNext = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBSep1_Blanks = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.btnDBDBIMElements = New System.Windows.Forms.Button()
        Me.btnDBDKostenelemente = New System.Windows.Forms.Button()
        Me.lblWaehrungGP = New System.Windows.Forms.Label()
        Me.lblWaehrungEP = New System.Windows.Forms.Label()
        Me.txtELERootGP = New System.Windows.Forms.TextBox()
        Me.txtELERootEP = New System.Windows.Forms.TextBox()
        Me.txtELERootMenge = New System.Windows.Forms.TextBox()
        Me.lblELERootDimension = New System.Windows.Forms.Label()
        Me.lblELERootGP = New System.Windows.Forms.Label()
        Me.lblELERootEP = New System.Windows.Forms.Label()
        Me.lblELERootMenge = New System.Windows.Forms.Label()
        Me.SplitContainerUnten = New System.Windows.Forms.SplitContainer()
        Me.C1FlexRootElementDetail = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.ContextMenuStripFlex = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.popmnuDimensionWaehlenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuLBAuswahlELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuDINAuswahlELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuPreisWahlELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuFaktorberechnungELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.popmnuElementEinfuegenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuPositionEinfuegenPopELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuPositionEinfuegenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuSirAdosBaudatenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuUeberschriftEinfuegenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.popmnuElementErsetzenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.popmnuPositionErsetzenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.popmnuLoeschenELEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnpicTexteEinAusBlenden = New System.Windows.Forms.PictureBox()
        Me.TabControlTexte = New System.Windows.Forms.TabControl()
        Me.TabPageWurzelELE = New System.Windows.Forms.TabPage()
        Me.panelELETexteW = New System.Windows.Forms.Panel()
        Me.Axbp_HEPreishinweisW = New AxbpHE.Axbp_HE()
        Me.Axbp_HEKomplexbeschreibungW = New AxbpHE.Axbp_HE()
        Me.lblKomplexbeschreibungW = New System.Windows.Forms.Label()
        Me.Axbp_HEHinweistextW = New AxbpHE.Axbp_HE()
        Me.lblHinweistextW = New System.Windows.Forms.Label()
        Me.lblPreishinweisW = New System.Windows.Forms.Label()
        Me.TabPageUnterELE = New System.Windows.Forms.TabPage()
        Me.panelELETexteU = New System.Windows.Forms.Panel()
        Me.Axbp_HEPreishinweisU = New AxbpHE.Axbp_HE()
        Me.Axbp_HEKomplexbeschreibungU = New AxbpHE.Axbp_HE()
        Me.lblKomplexbeschreibungU = New System.Windows.Forms.Label()
        Me.Axbp_HEHinweistextU = New AxbpHE.Axbp_HE()
        Me.lblHinweistextU = New System.Windows.Forms.Label()
        Me.lblPreishinweisU = New System.Windows.Forms.Label()
        Me.TabPageELEPosition = New System.Windows.Forms.TabPage()
        Me.panelELEPosition = New System.Windows.Forms.Panel()
        Me.txtTextQuellenHistory = New System.Windows.Forms.TextBox()
        Me.chkShowTextQuellenHistoryXML = New System.Windows.Forms.CheckBox()
        Me.Axbp_HELangtext = New AxbpHE.Axbp_HE()
        Me.lblLangtext = New System.Windows.Forms.Label()
        Me.ImageListTabPagePics = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListBtnEinAusBlenden = New System.Windows.Forms.ImageList(Me.components)
        Me.TSBOk = New System.Windows.Forms.ToolStripButton()
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBEdit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSDDBNeu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.WirdDynamischAusDateiGefuelltToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AusschneidenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.KopierenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.EinfuegenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSDDBCollapseGridDetail = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSMIDummy1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLPositioniere = New System.Windows.Forms.ToolStripLabel()
        Me.TSCBMoveTo = New System.Windows.Forms.ToolStripComboBox()
        Me.TSBMoveFirst = New System.Windows.Forms.ToolStripButton()
        Me.TSBMovePrev = New System.Windows.Forms.ToolStripButton()
        Me.TSBMoveNext = New System.Windows.Forms.ToolStripButton()
        Me.TSBMoveLast = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        CType(Me.SplitContainerUnten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerUnten.Panel1.SuspendLayout()
        Me.SplitContainerUnten.Panel2.SuspendLayout()
        Me.SplitContainerUnten.SuspendLayout()
        CType(Me.C1FlexRootElementDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripFlex.SuspendLayout()
        CType(Me.btnpicTexteEinAusBlenden, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlTexte.SuspendLayout()
        Me.TabPageWurzelELE.SuspendLayout()
        Me.panelELETexteW.SuspendLayout()
        CType(Me.Axbp_HEPreishinweisW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Axbp_HEKomplexbeschreibungW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Axbp_HEHinweistextW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageUnterELE.SuspendLayout()
        Me.panelELETexteU.SuspendLayout()
        CType(Me.Axbp_HEPreishinweisU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Axbp_HEKomplexbeschreibungU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Axbp_HEHinweistextU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageELEPosition.SuspendLayout()
        Me.panelELEPosition.SuspendLayout()
        CType(Me.Axbp_HELangtext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDateiToolStripMenuItem, Me.mnuBearbeitenToolStripMenuItem, Me.mnuAnsichtToolStripMenuItem, Me.mnuDiensteToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(919, 25)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuDateiToolStripMenuItem
        '
        Me.mnuDateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUebernehmenToolStripMenuItem, Me.mnuUebernehemenUndFensterSchliessenToolStripMenuItem, Me.ToolStripSeparatorNeuStart, Me.mnuUeberschriftHinzufuegenToolStripMenuItem, Me.mnuPositionHinzufuegenToolStripMenuItem, Me.mnuElementHinzufuegenToolStripMenuItem, Me.ToolStripSeparatorNeuEnde, Me.mnuPositionErsetzenToolStripMenuItem, Me.mnuElementErsetzenToolStripMenuItem, Me.ToolStripSeparatorErsetzenEnde, Me.mnuDruckvorschauToolStripMenuItem, Me.mnuSchnelldruckToolStripMenuItem})
        Me.mnuDateiToolStripMenuItem.Name = "mnuDateiToolStripMenuItem"
        Me.mnuDateiToolStripMenuItem.Size = New System.Drawing.Size(50, 21)
        Me.mnuDateiToolStripMenuItem.Text = "Datei"
        '
        'mnuUebernehmenToolStripMenuItem
        '
        Me.mnuUebernehmenToolStripMenuItem.Name = "mnuUebernehmenToolStripMenuItem"
        Me.mnuUebernehmenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuUebernehmenToolStripMenuItem.Text = "Übernehmen"
        '
        'mnuUebernehemenUndFensterSchliessenToolStripMenuItem
        '
        Me.mnuUebernehemenUndFensterSchliessenToolStripMenuItem.Name = "mnuUebernehemenUndFensterSchliessenToolStripMenuItem"
        Me.mnuUebernehemenUndFensterSchliessenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuUebernehemenUndFensterSchliessenToolStripMenuItem.Text = "Übernehmen und schließen"
        '
        'ToolStripSeparatorNeuStart
        '
        Me.ToolStripSeparatorNeuStart.Name = "ToolStripSeparatorNeuStart"
        Me.ToolStripSeparatorNeuStart.Size = New System.Drawing.Size(233, 6)
        '
        'mnuUeberschriftHinzufuegenToolStripMenuItem
        '
        Me.mnuUeberschriftHinzufuegenToolStripMenuItem.Name = "mnuUeberschriftHinzufuegenToolStripMenuItem"
        Me.mnuUeberschriftHinzufuegenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuUeberschriftHinzufuegenToolStripMenuItem.Text = "Überschrift einfügen ..."
        '
        'mnuPositionHinzufuegenToolStripMenuItem
        '
        Me.mnuPositionHinzufuegenToolStripMenuItem.Name = "mnuPositionHinzufuegenToolStripMenuItem"
        Me.mnuPositionHinzufuegenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuPositionHinzufuegenToolStripMenuItem.Text = "Position einfügen ..."
        '
        'mnuElementHinzufuegenToolStripMenuItem
        '
        Me.mnuElementHinzufuegenToolStripMenuItem.Name = "mnuElementHinzufuegenToolStripMenuItem"
        Me.mnuElementHinzufuegenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuElementHinzufuegenToolStripMenuItem.Text = "Element einfügen ..."
        '
        'ToolStripSeparatorNeuEnde
        '
        Me.ToolStripSeparatorNeuEnde.Name = "ToolStripSeparatorNeuEnde"
        Me.ToolStripSeparatorNeuEnde.Size = New System.Drawing.Size(233, 6)
        '
        'mnuPositionErsetzenToolStripMenuItem
        '
        Me.mnuPositionErsetzenToolStripMenuItem.Name = "mnuPositionErsetzenToolStripMenuItem"
        Me.mnuPositionErsetzenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuPositionErsetzenToolStripMenuItem.Text = "Position ersetzen ..."
        '
        'mnuElementErsetzenToolStripMenuItem
        '
        Me.mnuElementErsetzenToolStripMenuItem.Name = "mnuElementErsetzenToolStripMenuItem"
        Me.mnuElementErsetzenToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuElementErsetzenToolStripMenuItem.Text = "Element ersetzen ..."
        '
        'ToolStripSeparatorErsetzenEnde
        '
        Me.ToolStripSeparatorErsetzenEnde.Name = "ToolStripSeparatorErsetzenEnde"
        Me.ToolStripSeparatorErsetzenEnde.Size = New System.Drawing.Size(233, 6)
        '
        'mnuDruckvorschauToolStripMenuItem
        '
        Me.mnuDruckvorschauToolStripMenuItem.Name = "mnuDruckvorschauToolStripMenuItem"
        Me.mnuDruckvorschauToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuDruckvorschauToolStripMenuItem.Text = "Druckvorschau ..."
        '
        'mnuSchnelldruckToolStripMenuItem
        '
        Me.mnuSchnelldruckToolStripMenuItem.Name = "mnuSchnelldruckToolStripMenuItem"
        Me.mnuSchnelldruckToolStripMenuItem.Size = New System.Drawing.Size(236, 24)
        Me.mnuSchnelldruckToolStripMenuItem.Text = "Schnelldruck ..."
        Me.mnuSchnelldruckToolStripMenuItem.Visible = False
        '
        'mnuBearbeitenToolStripMenuItem
        '
        Me.mnuBearbeitenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAusschneidenToolStripMenuItem, Me.mnuKopierenToolStripMenuItem, Me.mnuEinfuegenToolStripMenuItem, Me.ToolStripSeparator7, Me.mnuLoeschenToolStripMenuItem, Me.ToolStripSeparator8, Me.mnuEditiermodusToolStripMenuItem, Me.ToolStripSeparator9, Me.mnuMehrfachauswahlToolStripMenuItem, Me.ToolStripSeparator10, Me.mnuAllesSelektierenToolStripMenuItem, Me.mnuSelektierungAufhebenToolStripMenuItem, Me.ToolStripSeparator11, Me.mnuSucheToolStripMenuItem, Me.mnuWeitersuchenToolStripMenuItem})
        Me.mnuBearbeitenToolStripMenuItem.Name = "mnuBearbeitenToolStripMenuItem"
        Me.mnuBearbeitenToolStripMenuItem.Size = New System.Drawing.Size(82, 21)
        Me.mnuBearbeitenToolStripMenuItem.Text = "Bearbeiten"
        '
        'mnuAusschneidenToolStripMenuItem
        '
        Me.mnuAusschneidenToolStripMenuItem.Name = "mnuAusschneidenToolStripMenuItem"
        Me.mnuAusschneidenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuAusschneidenToolStripMenuItem.Text = "Ausschneiden"
        Me.mnuAusschneidenToolStripMenuItem.Visible = False
        '
        'mnuKopierenToolStripMenuItem
        '
        Me.mnuKopierenToolStripMenuItem.Name = "mnuKopierenToolStripMenuItem"
        Me.mnuKopierenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuKopierenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuKopierenToolStripMenuItem.Text = "Kopieren"
        Me.mnuKopierenToolStripMenuItem.Visible = False
        '
        'mnuEinfuegenToolStripMenuItem
        '
        Me.mnuEinfuegenToolStripMenuItem.Name = "mnuEinfuegenToolStripMenuItem"
        Me.mnuEinfuegenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEinfuegenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuEinfuegenToolStripMenuItem.Text = "Einfügen"
        Me.mnuEinfuegenToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(217, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'mnuLoeschenToolStripMenuItem
        '
        Me.mnuLoeschenToolStripMenuItem.Name = "mnuLoeschenToolStripMenuItem"
        Me.mnuLoeschenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuLoeschenToolStripMenuItem.Text = "Löschen"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(217, 6)
        '
        'mnuEditiermodusToolStripMenuItem
        '
        Me.mnuEditiermodusToolStripMenuItem.Name = "mnuEditiermodusToolStripMenuItem"
        Me.mnuEditiermodusToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuEditiermodusToolStripMenuItem.Text = "Editiermodus"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(217, 6)
        Me.ToolStripSeparator9.Visible = False
        '
        'mnuMehrfachauswahlToolStripMenuItem
        '
        Me.mnuMehrfachauswahlToolStripMenuItem.Name = "mnuMehrfachauswahlToolStripMenuItem"
        Me.mnuMehrfachauswahlToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuMehrfachauswahlToolStripMenuItem.Text = "Mehrfachauswahl"
        Me.mnuMehrfachauswahlToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(217, 6)
        '
        'mnuAllesSelektierenToolStripMenuItem
        '
        Me.mnuAllesSelektierenToolStripMenuItem.Name = "mnuAllesSelektierenToolStripMenuItem"
        Me.mnuAllesSelektierenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuAllesSelektierenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuAllesSelektierenToolStripMenuItem.Text = "Alles selektieren"
        '
        'mnuSelektierungAufhebenToolStripMenuItem
        '
        Me.mnuSelektierungAufhebenToolStripMenuItem.Name = "mnuSelektierungAufhebenToolStripMenuItem"
        Me.mnuSelektierungAufhebenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuSelektierungAufhebenToolStripMenuItem.Text = "Selektierung aufheben"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(217, 6)
        Me.ToolStripSeparator11.Visible = False
        '
        'mnuSucheToolStripMenuItem
        '
        Me.mnuSucheToolStripMenuItem.Name = "mnuSucheToolStripMenuItem"
        Me.mnuSucheToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuSucheToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuSucheToolStripMenuItem.Text = "Suche ..."
        Me.mnuSucheToolStripMenuItem.Visible = False
        '
        'mnuWeitersuchenToolStripMenuItem
        '
        Me.mnuWeitersuchenToolStripMenuItem.Name = "mnuWeitersuchenToolStripMenuItem"
        Me.mnuWeitersuchenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuWeitersuchenToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.mnuWeitersuchenToolStripMenuItem.Text = "Weitersuchen"
        Me.mnuWeitersuchenToolStripMenuItem.Visible = False
        '
        'mnuAnsichtToolStripMenuItem
        '
        Me.mnuAnsichtToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSymbolleisteToolStripMenuItem, Me.mnuStatusleisteToolStripMenuItem, Me.mnuAktualisierenToolStripMenuItem})
        Me.mnuAnsichtToolStripMenuItem.Name = "mnuAnsichtToolStripMenuItem"
        Me.mnuAnsichtToolStripMenuItem.Size = New System.Drawing.Size(61, 21)
        Me.mnuAnsichtToolStripMenuItem.Text = "Ansicht"
        '
        'mnuSymbolleisteToolStripMenuItem
        '
        Me.mnuSymbolleisteToolStripMenuItem.Name = "mnuSymbolleisteToolStripMenuItem"
        Me.mnuSymbolleisteToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.mnuSymbolleisteToolStripMenuItem.Text = "Symbolleiste"
        '
        'mnuStatusleisteToolStripMenuItem
        '
        Me.mnuStatusleisteToolStripMenuItem.Name = "mnuStatusleisteToolStripMenuItem"
        Me.mnuStatusleisteToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.mnuStatusleisteToolStripMenuItem.Text = "Statusleiste"
        '
        'mnuAktualisierenToolStripMenuItem
        '
        Me.mnuAktualisierenToolStripMenuItem.Name = "mnuAktualisierenToolStripMenuItem"
        Me.mnuAktualisierenToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.mnuAktualisierenToolStripMenuItem.Text = "Aktualisieren"
        '
        'mnuDiensteToolStripMenuItem
        '
        Me.mnuDiensteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportierenNachToolStripMenuItem})
        Me.mnuDiensteToolStripMenuItem.Name = "mnuDiensteToolStripMenuItem"
        Me.mnuDiensteToolStripMenuItem.Size = New System.Drawing.Size(63, 21)
        Me.mnuDiensteToolStripMenuItem.Text = "Dienste"
        '
        'mnuExportierenNachToolStripMenuItem
        '
        Me.mnuExportierenNachToolStripMenuItem.Image = CType(resources.GetObject("mnuExportierenNachToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuExportierenNachToolStripMenuItem.Name = "mnuExportierenNachToolStripMenuItem"
        Me.mnuExportierenNachToolStripMenuItem.Size = New System.Drawing.Size(189, 24)
        Me.mnuExportierenNachToolStripMenuItem.Text = "Exportieren nach ..."
        '
        'StatusBar
        '
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBGeheZuElement, Me.LBMovePrev, Me.LBMoveNext, Me.LBSep1_Blanks, Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 390)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.ShowItemToolTips = True
        Me.StatusBar.Size = New System.Drawing.Size(919, 26)
        Me.StatusBar.TabIndex = 9
        Me.StatusBar.Text = "StatusStrip1"
        '
        'LBGeheZuElement
        '
        Me.LBGeheZuElement.Name = "LBGeheZuElement"
        Me.LBGeheZuElement.Size = New System.Drawing.Size(105, 21)
        Me.LBGeheZuElement.Text = "Gehe zu Element"
        '
        'LBMovePrev
        '
        Me.LBMovePrev.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBMovePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LBMovePrev.Image = CType(resources.GetObject("LBMovePrev.Image"), System.Drawing.Image)
        Me.LBMovePrev.Name = "LBMovePrev"
        Me.LBMovePrev.Size = New System.Drawing.Size(21, 21)
        Me.LBMovePrev.Text = "LBMovePrev"
        Me.LBMovePrev.ToolTipText = "vorhergehendes Element"
        '
        'LBMoveNext
        '
        Me.LBMoveNext.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LBMoveNext.Image = CType(resources.GetObject("LBMoveNext.Image"), System.Drawing.Image)
        Me.LBMoveNext.Name = "LBMoveNext"
        Me.LBMoveNext.Size = New System.Drawing.Size(21, 21)
        Me.LBMoveNext.Text = "LBMoveNext"
        Me.LBMoveNext.ToolTipText = "nächstes Element"
        '
        'LBSep1_Blanks
        '
        Me.LBSep1_Blanks.Name = "LBSep1_Blanks"
        Me.LBSep1_Blanks.Size = New System.Drawing.Size(48, 21)
        Me.LBSep1_Blanks.Text = "          "
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.AutoToolTip = True
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 22)
        Me.LBAktDetailAnzeige.Text = "LBAktDetailAnz"
        Me.LBAktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBPosition
        '
        Me.LBPosition.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBPosition.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBPosition.Name = "LBPosition"
        Me.LBPosition.Size = New System.Drawing.Size(96, 22)
        Me.LBPosition.Text = "*** Position ***"
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 50)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        Me.SplitContainerMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.btnDBDBIMElements)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.btnDBDKostenelemente)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblWaehrungGP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblWaehrungEP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.txtELERootGP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.txtELERootEP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.txtELERootMenge)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblELERootDimension)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblELERootGP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblELERootEP)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.lblELERootMenge)
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.Controls.Add(Me.SplitContainerUnten)
        Me.SplitContainerMain.Size = New System.Drawing.Size(919, 340)
        Me.SplitContainerMain.SplitterDistance = 55
        Me.SplitContainerMain.TabIndex = 10
        '
        'btnDBDBIMElements
        '
        Me.btnDBDBIMElements.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        Me.btnDBDBIMElements.FlatAppearance.BorderSize = 0
        Me.btnDBDBIMElements.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDBDBIMElements.FlatAppearance.MouseOverBackColor = System.Drawing.Color.PowderBlue
        Me.btnDBDBIMElements.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDBDBIMElements.Image = CType(resources.GetObject("btnDBDBIMElements.Image"), System.Drawing.Image)
        Me.btnDBDBIMElements.Location = New System.Drawing.Point(853, 14)
        Me.btnDBDBIMElements.Name = "btnDBDBIMElements"
        Me.btnDBDBIMElements.Size = New System.Drawing.Size(32, 32)
        Me.btnDBDBIMElements.TabIndex = 23
        Me.btnDBDBIMElements.UseVisualStyleBackColor = True
        '
        'btnDBDKostenelemente
        '
        Me.btnDBDKostenelemente.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        Me.btnDBDKostenelemente.FlatAppearance.BorderSize = 0
        Me.btnDBDKostenelemente.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDBDKostenelemente.FlatAppearance.MouseOverBackColor = System.Drawing.Color.PowderBlue
        Me.btnDBDKostenelemente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDBDKostenelemente.Image = CType(resources.GetObject("btnDBDKostenelemente.Image"), System.Drawing.Image)
        Me.btnDBDKostenelemente.Location = New System.Drawing.Point(800, 14)
        Me.btnDBDKostenelemente.Name = "btnDBDKostenelemente"
        Me.btnDBDKostenelemente.Size = New System.Drawing.Size(32, 32)
        Me.btnDBDKostenelemente.TabIndex = 22
        Me.btnDBDKostenelemente.UseVisualStyleBackColor = True
        '
        'lblWaehrungGP
        '
        Me.lblWaehrungGP.AutoSize = True
        Me.lblWaehrungGP.Location = New System.Drawing.Point(749, 20)
        Me.lblWaehrungGP.Name = "lblWaehrungGP"
        Me.lblWaehrungGP.Size = New System.Drawing.Size(33, 15)
        Me.lblWaehrungGP.TabIndex = 21
        Me.lblWaehrungGP.Text = "EUR"
        '
        'lblWaehrungEP
        '
        Me.lblWaehrungEP.AutoSize = True
        Me.lblWaehrungEP.Location = New System.Drawing.Point(432, 20)
        Me.lblWaehrungEP.Name = "lblWaehrungEP"
        Me.lblWaehrungEP.Size = New System.Drawing.Size(33, 15)
        Me.lblWaehrungEP.TabIndex = 20
        Me.lblWaehrungEP.Text = "EUR"
        '
        'txtELERootGP
        '
        Me.txtELERootGP.Enabled = False
        Me.txtELERootGP.Location = New System.Drawing.Point(566, 17)
        Me.txtELERootGP.Name = "txtELERootGP"
        Me.txtELERootGP.Size = New System.Drawing.Size(177, 20)
        Me.txtELERootGP.TabIndex = 19
        Me.txtELERootGP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtELERootEP
        '
        Me.txtELERootEP.Enabled = False
        Me.txtELERootEP.Location = New System.Drawing.Point(313, 17)
        Me.txtELERootEP.Name = "txtELERootEP"
        Me.txtELERootEP.Size = New System.Drawing.Size(113, 20)
        Me.txtELERootEP.TabIndex = 18
        Me.txtELERootEP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtELERootMenge
        '
        Me.txtELERootMenge.Location = New System.Drawing.Point(70, 17)
        Me.txtELERootMenge.Name = "txtELERootMenge"
        Me.txtELERootMenge.Size = New System.Drawing.Size(115, 20)
        Me.txtELERootMenge.TabIndex = 15
        Me.txtELERootMenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblELERootDimension
        '
        Me.lblELERootDimension.AutoSize = True
        Me.lblELERootDimension.Location = New System.Drawing.Point(191, 20)
        Me.lblELERootDimension.Name = "lblELERootDimension"
        Me.lblELERootDimension.Size = New System.Drawing.Size(30, 15)
        Me.lblELERootDimension.TabIndex = 14
        Me.lblELERootDimension.Text = "DIM"
        '
        'lblELERootGP
        '
        Me.lblELERootGP.AutoSize = True
        Me.lblELERootGP.Location = New System.Drawing.Point(495, 20)
        Me.lblELERootGP.Name = "lblELERootGP"
        Me.lblELERootGP.Size = New System.Drawing.Size(85, 15)
        Me.lblELERootGP.TabIndex = 13
        Me.lblELERootGP.Text = "Gesamtbetrag"
        '
        'lblELERootEP
        '
        Me.lblELERootEP.AutoSize = True
        Me.lblELERootEP.Location = New System.Drawing.Point(241, 20)
        Me.lblELERootEP.Name = "lblELERootEP"
        Me.lblELERootEP.Size = New System.Drawing.Size(78, 15)
        Me.lblELERootEP.TabIndex = 12
        Me.lblELERootEP.Text = "Einheitspreis"
        '
        'lblELERootMenge
        '
        Me.lblELERootMenge.AutoSize = True
        Me.lblELERootMenge.Location = New System.Drawing.Point(24, 20)
        Me.lblELERootMenge.Name = "lblELERootMenge"
        Me.lblELERootMenge.Size = New System.Drawing.Size(46, 15)
        Me.lblELERootMenge.TabIndex = 11
        Me.lblELERootMenge.Text = "Menge"
        '
        'SplitContainerUnten
        '
        Me.SplitContainerUnten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerUnten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerUnten.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainerUnten.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerUnten.Name = "SplitContainerUnten"
        Me.SplitContainerUnten.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerUnten.Panel1
        '
        Me.SplitContainerUnten.Panel1.Controls.Add(Me.C1FlexRootElementDetail)
        '
        'SplitContainerUnten.Panel2
        '
        Me.SplitContainerUnten.Panel2.Controls.Add(Me.btnpicTexteEinAusBlenden)
        Me.SplitContainerUnten.Panel2.Controls.Add(Me.TabControlTexte)
        Me.SplitContainerUnten.Size = New System.Drawing.Size(919, 281)
        Me.SplitContainerUnten.SplitterDistance = 77
        Me.SplitContainerUnten.TabIndex = 0
        '
        'C1FlexRootElementDetail
        '
        Me.C1FlexRootElementDetail.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.C1FlexRootElementDetail.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexRootElementDetail.ContextMenuStrip = Me.ContextMenuStripFlex
        Me.C1FlexRootElementDetail.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.C1FlexRootElementDetail.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.C1FlexRootElementDetail.ExtendLastCol = True
        Me.C1FlexRootElementDetail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1FlexRootElementDetail.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexRootElementDetail.Location = New System.Drawing.Point(12, 12)
        Me.C1FlexRootElementDetail.Name = "C1FlexRootElementDetail"
        Me.C1FlexRootElementDetail.NodeClosedPicture = Nothing
        Me.C1FlexRootElementDetail.NodeOpenPicture = Nothing
        Me.C1FlexRootElementDetail.OutlineCol = -1
        Me.C1FlexRootElementDetail.Size = New System.Drawing.Size(476, 62)
        Me.C1FlexRootElementDetail.StyleInfo = resources.GetString("C1FlexRootElementDetail.StyleInfo")
        Me.C1FlexRootElementDetail.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.C1FlexRootElementDetail.TabIndex = 1
        Me.C1FlexRootElementDetail.TreeColor = System.Drawing.Color.DarkGray
        '
        'ContextMenuStripFlex
        '
        Me.ContextMenuStripFlex.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.ContextMenuStripFlex.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuDimensionWaehlenELEToolStripMenuItem, Me.popmnuLBAuswahlELEToolStripMenuItem, Me.popmnuDINAuswahlELEToolStripMenuItem, Me.popmnuPreisWahlELEToolStripMenuItem, Me.popmnuFaktorberechnungELEToolStripMenuItem, Me.ToolStripSeparator4, Me.popmnuElementEinfuegenELEToolStripMenuItem, Me.popmnuPositionEinfuegenPopELEToolStripMenuItem, Me.popmnuUeberschriftEinfuegenELEToolStripMenuItem, Me.ToolStripSeparator5, Me.popmnuElementErsetzenELEToolStripMenuItem, Me.popmnuPositionErsetzenELEToolStripMenuItem, Me.ToolStripSeparator13, Me.popmnuLoeschenELEToolStripMenuItem})
        Me.ContextMenuStripFlex.Name = "ContextMenuStripFlex"
        Me.ContextMenuStripFlex.Size = New System.Drawing.Size(223, 264)
        '
        'popmnuDimensionWaehlenELEToolStripMenuItem
        '
        Me.popmnuDimensionWaehlenELEToolStripMenuItem.Name = "popmnuDimensionWaehlenELEToolStripMenuItem"
        Me.popmnuDimensionWaehlenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuDimensionWaehlenELEToolStripMenuItem.Text = "Dimension wählen ..."
        '
        'popmnuLBAuswahlELEToolStripMenuItem
        '
        Me.popmnuLBAuswahlELEToolStripMenuItem.Name = "popmnuLBAuswahlELEToolStripMenuItem"
        Me.popmnuLBAuswahlELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuLBAuswahlELEToolStripMenuItem.Text = "LB-Auswahl ..."
        '
        'popmnuDINAuswahlELEToolStripMenuItem
        '
        Me.popmnuDINAuswahlELEToolStripMenuItem.Name = "popmnuDINAuswahlELEToolStripMenuItem"
        Me.popmnuDINAuswahlELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuDINAuswahlELEToolStripMenuItem.Text = "KG-Auswahl ..."
        '
        'popmnuPreisWahlELEToolStripMenuItem
        '
        Me.popmnuPreisWahlELEToolStripMenuItem.Name = "popmnuPreisWahlELEToolStripMenuItem"
        Me.popmnuPreisWahlELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuPreisWahlELEToolStripMenuItem.Text = "Preis-Wahl ..."
        '
        'popmnuFaktorberechnungELEToolStripMenuItem
        '
        Me.popmnuFaktorberechnungELEToolStripMenuItem.Name = "popmnuFaktorberechnungELEToolStripMenuItem"
        Me.popmnuFaktorberechnungELEToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.popmnuFaktorberechnungELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuFaktorberechnungELEToolStripMenuItem.Text = "Faktorberechnung ..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(219, 6)
        '
        'popmnuElementEinfuegenELEToolStripMenuItem
        '
        Me.popmnuElementEinfuegenELEToolStripMenuItem.Name = "popmnuElementEinfuegenELEToolStripMenuItem"
        Me.popmnuElementEinfuegenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuElementEinfuegenELEToolStripMenuItem.Text = "Element einfügen ..."
        '
        'popmnuPositionEinfuegenPopELEToolStripMenuItem
        '
        Me.popmnuPositionEinfuegenPopELEToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuPositionEinfuegenELEToolStripMenuItem, Me.popmnuSirAdosBaudatenELEToolStripMenuItem})
        Me.popmnuPositionEinfuegenPopELEToolStripMenuItem.Name = "popmnuPositionEinfuegenPopELEToolStripMenuItem"
        Me.popmnuPositionEinfuegenPopELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuPositionEinfuegenPopELEToolStripMenuItem.Text = "Position einfügen ..."
        '
        'popmnuPositionEinfuegenELEToolStripMenuItem
        '
        Me.popmnuPositionEinfuegenELEToolStripMenuItem.Name = "popmnuPositionEinfuegenELEToolStripMenuItem"
        Me.popmnuPositionEinfuegenELEToolStripMenuItem.Size = New System.Drawing.Size(240, 24)
        Me.popmnuPositionEinfuegenELEToolStripMenuItem.Text = "Stammtextposition einfügen"
        '
        'popmnuSirAdosBaudatenELEToolStripMenuItem
        '
        Me.popmnuSirAdosBaudatenELEToolStripMenuItem.Name = "popmnuSirAdosBaudatenELEToolStripMenuItem"
        Me.popmnuSirAdosBaudatenELEToolStripMenuItem.Size = New System.Drawing.Size(240, 24)
        Me.popmnuSirAdosBaudatenELEToolStripMenuItem.Text = "SIRADOS Baudaten / LIVE"
        '
        'popmnuUeberschriftEinfuegenELEToolStripMenuItem
        '
        Me.popmnuUeberschriftEinfuegenELEToolStripMenuItem.Name = "popmnuUeberschriftEinfuegenELEToolStripMenuItem"
        Me.popmnuUeberschriftEinfuegenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuUeberschriftEinfuegenELEToolStripMenuItem.Text = "Überschrift einfügen ..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(219, 6)
        '
        'popmnuElementErsetzenELEToolStripMenuItem
        '
        Me.popmnuElementErsetzenELEToolStripMenuItem.Name = "popmnuElementErsetzenELEToolStripMenuItem"
        Me.popmnuElementErsetzenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuElementErsetzenELEToolStripMenuItem.Text = "Element ersetzen ..."
        '
        'popmnuPositionErsetzenELEToolStripMenuItem
        '
        Me.popmnuPositionErsetzenELEToolStripMenuItem.Name = "popmnuPositionErsetzenELEToolStripMenuItem"
        Me.popmnuPositionErsetzenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuPositionErsetzenELEToolStripMenuItem.Text = "Position ersetzen ..."
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(219, 6)
        '
        'popmnuLoeschenELEToolStripMenuItem
        '
        Me.popmnuLoeschenELEToolStripMenuItem.Name = "popmnuLoeschenELEToolStripMenuItem"
        Me.popmnuLoeschenELEToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.popmnuLoeschenELEToolStripMenuItem.Text = "Löschen ..."
        '
        'btnpicTexteEinAusBlenden
        '
        Me.btnpicTexteEinAusBlenden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnpicTexteEinAusBlenden.Image = CType(resources.GetObject("btnpicTexteEinAusBlenden.Image"), System.Drawing.Image)
        Me.btnpicTexteEinAusBlenden.Location = New System.Drawing.Point(898, 179)
        Me.btnpicTexteEinAusBlenden.Name = "btnpicTexteEinAusBlenden"
        Me.btnpicTexteEinAusBlenden.Size = New System.Drawing.Size(16, 16)
        Me.btnpicTexteEinAusBlenden.TabIndex = 2
        Me.btnpicTexteEinAusBlenden.TabStop = False
        '
        'TabControlTexte
        '
        Me.TabControlTexte.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControlTexte.Controls.Add(Me.TabPageWurzelELE)
        Me.TabControlTexte.Controls.Add(Me.TabPageUnterELE)
        Me.TabControlTexte.Controls.Add(Me.TabPageELEPosition)
        Me.TabControlTexte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlTexte.ImageList = Me.ImageListTabPagePics
        Me.TabControlTexte.Location = New System.Drawing.Point(0, 0)
        Me.TabControlTexte.Name = "TabControlTexte"
        Me.TabControlTexte.SelectedIndex = 0
        Me.TabControlTexte.Size = New System.Drawing.Size(917, 198)
        Me.TabControlTexte.TabIndex = 0
        '
        'TabPageWurzelELE
        '
        Me.TabPageWurzelELE.Controls.Add(Me.panelELETexteW)
        Me.TabPageWurzelELE.Location = New System.Drawing.Point(4, 4)
        Me.TabPageWurzelELE.Name = "TabPageWurzelELE"
        Me.TabPageWurzelELE.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageWurzelELE.Size = New System.Drawing.Size(909, 171)
        Me.TabPageWurzelELE.TabIndex = 0
        Me.TabPageWurzelELE.Text = "Hauptelement"
        Me.TabPageWurzelELE.UseVisualStyleBackColor = True
        '
        'panelELETexteW
        '
        Me.panelELETexteW.Controls.Add(Me.Axbp_HEPreishinweisW)
        Me.panelELETexteW.Controls.Add(Me.Axbp_HEKomplexbeschreibungW)
        Me.panelELETexteW.Controls.Add(Me.lblKomplexbeschreibungW)
        Me.panelELETexteW.Controls.Add(Me.Axbp_HEHinweistextW)
        Me.panelELETexteW.Controls.Add(Me.lblHinweistextW)
        Me.panelELETexteW.Controls.Add(Me.lblPreishinweisW)
        Me.panelELETexteW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelELETexteW.Location = New System.Drawing.Point(3, 3)
        Me.panelELETexteW.Name = "panelELETexteW"
        Me.panelELETexteW.Size = New System.Drawing.Size(903, 165)
        Me.panelELETexteW.TabIndex = 1
        '
        'Axbp_HEPreishinweisW
        '
        Me.Axbp_HEPreishinweisW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEPreishinweisW.Enabled = True
        Me.Axbp_HEPreishinweisW.Location = New System.Drawing.Point(86, 7)
        Me.Axbp_HEPreishinweisW.Name = "Axbp_HEPreishinweisW"
        Me.Axbp_HEPreishinweisW.OcxState = CType(resources.GetObject("Axbp_HEPreishinweisW.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEPreishinweisW.Size = New System.Drawing.Size(848, 24)
        Me.Axbp_HEPreishinweisW.TabIndex = 15
        '
        'Axbp_HEKomplexbeschreibungW
        '
        Me.Axbp_HEKomplexbeschreibungW.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEKomplexbeschreibungW.Enabled = True
        Me.Axbp_HEKomplexbeschreibungW.Location = New System.Drawing.Point(86, 97)
        Me.Axbp_HEKomplexbeschreibungW.Name = "Axbp_HEKomplexbeschreibungW"
        Me.Axbp_HEKomplexbeschreibungW.OcxState = CType(resources.GetObject("Axbp_HEKomplexbeschreibungW.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEKomplexbeschreibungW.Size = New System.Drawing.Size(848, 63)
        Me.Axbp_HEKomplexbeschreibungW.TabIndex = 14
        '
        'lblKomplexbeschreibungW
        '
        Me.lblKomplexbeschreibungW.Location = New System.Drawing.Point(17, 97)
        Me.lblKomplexbeschreibungW.Name = "lblKomplexbeschreibungW"
        Me.lblKomplexbeschreibungW.Size = New System.Drawing.Size(71, 26)
        Me.lblKomplexbeschreibungW.TabIndex = 13
        Me.lblKomplexbeschreibungW.Text = "Komplex- " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "beschreibung"
        '
        'Axbp_HEHinweistextW
        '
        Me.Axbp_HEHinweistextW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEHinweistextW.Enabled = True
        Me.Axbp_HEHinweistextW.Location = New System.Drawing.Point(86, 33)
        Me.Axbp_HEHinweistextW.Name = "Axbp_HEHinweistextW"
        Me.Axbp_HEHinweistextW.OcxState = CType(resources.GetObject("Axbp_HEHinweistextW.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEHinweistextW.Size = New System.Drawing.Size(848, 61)
        Me.Axbp_HEHinweistextW.TabIndex = 12
        '
        'lblHinweistextW
        '
        Me.lblHinweistextW.AutoSize = True
        Me.lblHinweistextW.Location = New System.Drawing.Point(17, 33)
        Me.lblHinweistextW.Name = "lblHinweistextW"
        Me.lblHinweistextW.Size = New System.Drawing.Size(70, 15)
        Me.lblHinweistextW.TabIndex = 11
        Me.lblHinweistextW.Text = "Hinweistext"
        '
        'lblPreishinweisW
        '
        Me.lblPreishinweisW.AutoSize = True
        Me.lblPreishinweisW.Location = New System.Drawing.Point(15, 7)
        Me.lblPreishinweisW.Name = "lblPreishinweisW"
        Me.lblPreishinweisW.Size = New System.Drawing.Size(77, 15)
        Me.lblPreishinweisW.TabIndex = 9
        Me.lblPreishinweisW.Text = "Preishinweis"
        '
        'TabPageUnterELE
        '
        Me.TabPageUnterELE.Controls.Add(Me.panelELETexteU)
        Me.TabPageUnterELE.Location = New System.Drawing.Point(4, 4)
        Me.TabPageUnterELE.Name = "TabPageUnterELE"
        Me.TabPageUnterELE.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUnterELE.Size = New System.Drawing.Size(907, 171)
        Me.TabPageUnterELE.TabIndex = 1
        Me.TabPageUnterELE.Text = "Unterelement"
        Me.TabPageUnterELE.UseVisualStyleBackColor = True
        '
        'panelELETexteU
        '
        Me.panelELETexteU.Controls.Add(Me.Axbp_HEPreishinweisU)
        Me.panelELETexteU.Controls.Add(Me.Axbp_HEKomplexbeschreibungU)
        Me.panelELETexteU.Controls.Add(Me.lblKomplexbeschreibungU)
        Me.panelELETexteU.Controls.Add(Me.Axbp_HEHinweistextU)
        Me.panelELETexteU.Controls.Add(Me.lblHinweistextU)
        Me.panelELETexteU.Controls.Add(Me.lblPreishinweisU)
        Me.panelELETexteU.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelELETexteU.Location = New System.Drawing.Point(3, 3)
        Me.panelELETexteU.Name = "panelELETexteU"
        Me.panelELETexteU.Size = New System.Drawing.Size(901, 165)
        Me.panelELETexteU.TabIndex = 2
        '
        'Axbp_HEPreishinweisU
        '
        Me.Axbp_HEPreishinweisU.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEPreishinweisU.Enabled = True
        Me.Axbp_HEPreishinweisU.Location = New System.Drawing.Point(86, 10)
        Me.Axbp_HEPreishinweisU.Name = "Axbp_HEPreishinweisU"
        Me.Axbp_HEPreishinweisU.OcxState = CType(resources.GetObject("Axbp_HEPreishinweisU.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEPreishinweisU.Size = New System.Drawing.Size(846, 25)
        Me.Axbp_HEPreishinweisU.TabIndex = 16
        '
        'Axbp_HEKomplexbeschreibungU
        '
        Me.Axbp_HEKomplexbeschreibungU.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEKomplexbeschreibungU.Enabled = True
        Me.Axbp_HEKomplexbeschreibungU.Location = New System.Drawing.Point(86, 100)
        Me.Axbp_HEKomplexbeschreibungU.Name = "Axbp_HEKomplexbeschreibungU"
        Me.Axbp_HEKomplexbeschreibungU.OcxState = CType(resources.GetObject("Axbp_HEKomplexbeschreibungU.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEKomplexbeschreibungU.Size = New System.Drawing.Size(846, 63)
        Me.Axbp_HEKomplexbeschreibungU.TabIndex = 14
        '
        'lblKomplexbeschreibungU
        '
        Me.lblKomplexbeschreibungU.AutoSize = True
        Me.lblKomplexbeschreibungU.Location = New System.Drawing.Point(17, 97)
        Me.lblKomplexbeschreibungU.Name = "lblKomplexbeschreibungU"
        Me.lblKomplexbeschreibungU.Size = New System.Drawing.Size(82, 30)
        Me.lblKomplexbeschreibungU.TabIndex = 13
        Me.lblKomplexbeschreibungU.Text = "Komplex- " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "beschreibung"
        '
        'Axbp_HEHinweistextU
        '
        Me.Axbp_HEHinweistextU.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HEHinweistextU.Enabled = True
        Me.Axbp_HEHinweistextU.Location = New System.Drawing.Point(86, 36)
        Me.Axbp_HEHinweistextU.Name = "Axbp_HEHinweistextU"
        Me.Axbp_HEHinweistextU.OcxState = CType(resources.GetObject("Axbp_HEHinweistextU.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HEHinweistextU.Size = New System.Drawing.Size(846, 61)
        Me.Axbp_HEHinweistextU.TabIndex = 12
        '
        'lblHinweistextU
        '
        Me.lblHinweistextU.AutoSize = True
        Me.lblHinweistextU.Location = New System.Drawing.Point(17, 33)
        Me.lblHinweistextU.Name = "lblHinweistextU"
        Me.lblHinweistextU.Size = New System.Drawing.Size(70, 15)
        Me.lblHinweistextU.TabIndex = 11
        Me.lblHinweistextU.Text = "Hinweistext"
        '
        'lblPreishinweisU
        '
        Me.lblPreishinweisU.AutoSize = True
        Me.lblPreishinweisU.Location = New System.Drawing.Point(17, 10)
        Me.lblPreishinweisU.Name = "lblPreishinweisU"
        Me.lblPreishinweisU.Size = New System.Drawing.Size(77, 15)
        Me.lblPreishinweisU.TabIndex = 9
        Me.lblPreishinweisU.Text = "Preishinweis"
        '
        'TabPageELEPosition
        '
        Me.TabPageELEPosition.Controls.Add(Me.panelELEPosition)
        Me.TabPageELEPosition.Location = New System.Drawing.Point(4, 4)
        Me.TabPageELEPosition.Name = "TabPageELEPosition"
        Me.TabPageELEPosition.Size = New System.Drawing.Size(907, 171)
        Me.TabPageELEPosition.TabIndex = 2
        Me.TabPageELEPosition.Text = "Position"
        Me.TabPageELEPosition.UseVisualStyleBackColor = True
        '
        'panelELEPosition
        '
        Me.panelELEPosition.Controls.Add(Me.txtTextQuellenHistory)
        Me.panelELEPosition.Controls.Add(Me.chkShowTextQuellenHistoryXML)
        Me.panelELEPosition.Controls.Add(Me.Axbp_HELangtext)
        Me.panelELEPosition.Controls.Add(Me.lblLangtext)
        Me.panelELEPosition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelELEPosition.Location = New System.Drawing.Point(0, 0)
        Me.panelELEPosition.Name = "panelELEPosition"
        Me.panelELEPosition.Size = New System.Drawing.Size(907, 171)
        Me.panelELEPosition.TabIndex = 0
        '
        'txtTextQuellenHistory
        '
        Me.txtTextQuellenHistory.Location = New System.Drawing.Point(19, 84)
        Me.txtTextQuellenHistory.Multiline = True
        Me.txtTextQuellenHistory.Name = "txtTextQuellenHistory"
        Me.txtTextQuellenHistory.Size = New System.Drawing.Size(50, 20)
        Me.txtTextQuellenHistory.TabIndex = 17
        Me.txtTextQuellenHistory.Visible = False
        '
        'chkShowTextQuellenHistoryXML
        '
        Me.chkShowTextQuellenHistoryXML.AutoSize = True
        Me.chkShowTextQuellenHistoryXML.Location = New System.Drawing.Point(20, 61)
        Me.chkShowTextQuellenHistoryXML.Name = "chkShowTextQuellenHistoryXML"
        Me.chkShowTextQuellenHistoryXML.Size = New System.Drawing.Size(62, 19)
        Me.chkShowTextQuellenHistoryXML.TabIndex = 16
        Me.chkShowTextQuellenHistoryXML.Text = "Quelle"
        Me.chkShowTextQuellenHistoryXML.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkShowTextQuellenHistoryXML.UseVisualStyleBackColor = True
        '
        'Axbp_HELangtext
        '
        Me.Axbp_HELangtext.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HELangtext.Enabled = True
        Me.Axbp_HELangtext.Location = New System.Drawing.Point(82, 15)
        Me.Axbp_HELangtext.Name = "Axbp_HELangtext"
        Me.Axbp_HELangtext.OcxState = CType(resources.GetObject("Axbp_HELangtext.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HELangtext.Size = New System.Drawing.Size(850, 148)
        Me.Axbp_HELangtext.TabIndex = 15
        '
        'lblLangtext
        '
        Me.lblLangtext.AutoSize = True
        Me.lblLangtext.Location = New System.Drawing.Point(17, 15)
        Me.lblLangtext.Name = "lblLangtext"
        Me.lblLangtext.Size = New System.Drawing.Size(61, 30)
        Me.lblLangtext.TabIndex = 14
        Me.lblLangtext.Text = "Positions-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "langtext"
        '
        'ImageListTabPagePics
        '
        Me.ImageListTabPagePics.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageListTabPagePics.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListTabPagePics.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListBtnEinAusBlenden
        '
        Me.ImageListBtnEinAusBlenden.ImageStream = CType(resources.GetObject("ImageListBtnEinAusBlenden.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBtnEinAusBlenden.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBtnEinAusBlenden.Images.SetKeyName(0, "AUSBLENDENPNG")
        Me.ImageListBtnEinAusBlenden.Images.SetKeyName(1, "EINBLENDENPNG")
        '
        'TSBOk
        '
        Me.TSBOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOk.Image = CType(resources.GetObject("TSBOk.Image"), System.Drawing.Image)
        Me.TSBOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOk.Name = "TSBOk"
        Me.TSBOk.Size = New System.Drawing.Size(24, 23)
        Me.TSBOk.Text = "Ok"
        Me.TSBOk.ToolTipText = "Übernehmen"
        '
        'TSBCloseApp
        '
        Me.TSBCloseApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCloseApp.Image = CType(resources.GetObject("TSBCloseApp.Image"), System.Drawing.Image)
        Me.TSBCloseApp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCloseApp.Name = "TSBCloseApp"
        Me.TSBCloseApp.Size = New System.Drawing.Size(24, 23)
        Me.TSBCloseApp.Text = "TSBCloseApp"
        Me.TSBCloseApp.ToolTipText = "Übernehmen und schließen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 26)
        '
        'TSBEdit
        '
        Me.TSBEdit.CheckOnClick = True
        Me.TSBEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBEdit.Image = CType(resources.GetObject("TSBEdit.Image"), System.Drawing.Image)
        Me.TSBEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBEdit.Name = "TSBEdit"
        Me.TSBEdit.Size = New System.Drawing.Size(24, 23)
        Me.TSBEdit.Text = "&Editiermodus"
        Me.TSBEdit.ToolTipText = "Editiermodus "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 26)
        '
        'TSBDelete
        '
        Me.TSBDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDelete.Image = CType(resources.GetObject("TSBDelete.Image"), System.Drawing.Image)
        Me.TSBDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDelete.Name = "TSBDelete"
        Me.TSBDelete.Size = New System.Drawing.Size(24, 23)
        Me.TSBDelete.Text = "&Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 26)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSDDBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete, Me.ToolStripSeparator3, Me.AusschneidenToolStripButton, Me.KopierenToolStripButton, Me.EinfuegenToolStripButton, Me.ToolStripSeparator6, Me.TSDDBCollapseGridDetail, Me.ToolStripSeparator12, Me.TSLPositioniere, Me.TSCBMoveTo, Me.TSBMoveFirst, Me.TSBMovePrev, Me.TSBMoveNext, Me.TSBMoveLast})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(919, 25)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSDDBNeu
        '
        Me.TSDDBNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBNeu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WirdDynamischAusDateiGefuelltToolStripMenuItem})
        Me.TSDDBNeu.Image = CType(resources.GetObject("TSDDBNeu.Image"), System.Drawing.Image)
        Me.TSDDBNeu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBNeu.Name = "TSDDBNeu"
        Me.TSDDBNeu.Size = New System.Drawing.Size(30, 23)
        Me.TSDDBNeu.Text = "ToolStripDropDownButton1"
        Me.TSDDBNeu.ToolTipText = "Neu"
        '
        'WirdDynamischAusDateiGefuelltToolStripMenuItem
        '
        Me.WirdDynamischAusDateiGefuelltToolStripMenuItem.Name = "WirdDynamischAusDateiGefuelltToolStripMenuItem"
        Me.WirdDynamischAusDateiGefuelltToolStripMenuItem.Size = New System.Drawing.Size(269, 24)
        Me.WirdDynamischAusDateiGefuelltToolStripMenuItem.Text = "Wird dynamisch aus Datei gefüllt"
        '
        'AusschneidenToolStripButton
        '
        Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
        Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
        Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(24, 23)
        Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
        '
        'KopierenToolStripButton
        '
        Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
        Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
        Me.KopierenToolStripButton.Size = New System.Drawing.Size(24, 23)
        Me.KopierenToolStripButton.Text = "&Kopieren"
        '
        'EinfuegenToolStripButton
        '
        Me.EinfuegenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EinfuegenToolStripButton.Image = CType(resources.GetObject("EinfuegenToolStripButton.Image"), System.Drawing.Image)
        Me.EinfuegenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EinfuegenToolStripButton.Name = "EinfuegenToolStripButton"
        Me.EinfuegenToolStripButton.Size = New System.Drawing.Size(24, 23)
        Me.EinfuegenToolStripButton.Text = "&Einfügen"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 26)
        '
        'TSDDBCollapseGridDetail
        '
        Me.TSDDBCollapseGridDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIDummy1})
        Me.TSDDBCollapseGridDetail.Image = CType(resources.GetObject("TSDDBCollapseGridDetail.Image"), System.Drawing.Image)
        Me.TSDDBCollapseGridDetail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBCollapseGridDetail.Name = "TSDDBCollapseGridDetail"
        Me.TSDDBCollapseGridDetail.Size = New System.Drawing.Size(30, 23)
        Me.TSDDBCollapseGridDetail.ToolTipText = "Ansicht von Hierarchien in der Tabelle"
        '
        'TSMIDummy1
        '
        Me.TSMIDummy1.Name = "TSMIDummy1"
        Me.TSMIDummy1.Size = New System.Drawing.Size(211, 24)
        Me.TSMIDummy1.Text = "Wird dynamisch gefüllt"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 26)
        '
        'TSLPositioniere
        '
        Me.TSLPositioniere.Name = "TSLPositioniere"
        Me.TSLPositioniere.Size = New System.Drawing.Size(94, 23)
        Me.TSLPositioniere.Text = "positioniere zu"
        '
        'TSCBMoveTo
        '
        Me.TSCBMoveTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSCBMoveTo.Name = "TSCBMoveTo"
        Me.TSCBMoveTo.Size = New System.Drawing.Size(150, 26)
        '
        'TSBMoveFirst
        '
        Me.TSBMoveFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveFirst.Image = CType(resources.GetObject("TSBMoveFirst.Image"), System.Drawing.Image)
        Me.TSBMoveFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveFirst.Name = "TSBMoveFirst"
        Me.TSBMoveFirst.Size = New System.Drawing.Size(24, 23)
        Me.TSBMoveFirst.Text = "ToolStripButton1"
        Me.TSBMoveFirst.ToolTipText = "Erste"
        '
        'TSBMovePrev
        '
        Me.TSBMovePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMovePrev.Image = CType(resources.GetObject("TSBMovePrev.Image"), System.Drawing.Image)
        Me.TSBMovePrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMovePrev.Name = "TSBMovePrev"
        Me.TSBMovePrev.Size = New System.Drawing.Size(24, 23)
        Me.TSBMovePrev.Text = "ToolStripButton1"
        Me.TSBMovePrev.ToolTipText = "Vorhergehende"
        '
        'TSBMoveNext
        '
        Me.TSBMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveNext.Image = CType(resources.GetObject("TSBMoveNext.Image"), System.Drawing.Image)
        Me.TSBMoveNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveNext.Name = "TSBMoveNext"
        Me.TSBMoveNext.Size = New System.Drawing.Size(24, 23)
        Me.TSBMoveNext.Text = "ToolStripButton1"
        Me.TSBMoveNext.ToolTipText = "Nächste"
        '
        'TSBMoveLast
        '
        Me.TSBMoveLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveLast.Image = CType(resources.GetObject("TSBMoveLast.Image"), System.Drawing.Image)
        Me.TSBMoveLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveLast.Name = "TSBMoveLast"
        Me.TSBMoveLast.Size = New System.Drawing.Size(24, 23)
        Me.TSBMoveLast.Text = "ToolStripButton1"
        Me.TSBMoveLast.ToolTipText = "Letzte"
        '
        'frmElemente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(919, 416)
        Me.Controls.Add(Me.SplitContainerMain)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmElemente"
        Me.Text = "Elementaufschlüsselung"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel1.PerformLayout()
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.SplitContainerUnten.Panel1.ResumeLayout(False)
        Me.SplitContainerUnten.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerUnten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUnten.ResumeLayout(False)
        CType(Me.C1FlexRootElementDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripFlex.ResumeLayout(False)
        CType(Me.btnpicTexteEinAusBlenden, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlTexte.ResumeLayout(False)
        Me.TabPageWurzelELE.ResumeLayout(False)
        Me.panelELETexteW.ResumeLayout(False)
        Me.panelELETexteW.PerformLayout()
        CType(Me.Axbp_HEPreishinweisW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Axbp_HEKomplexbeschreibungW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Axbp_HEHinweistextW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageUnterELE.ResumeLayout(False)
        Me.panelELETexteU.ResumeLayout(False)
        Me.panelELETexteU.PerformLayout()
        CType(Me.Axbp_HEPreishinweisU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Axbp_HEKomplexbeschreibungU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Axbp_HEHinweistextU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageELEPosition.ResumeLayout(False)
        Me.panelELEPosition.ResumeLayout(False)
        Me.panelELEPosition.PerformLayout()
        CType(Me.Axbp_HELangtext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
