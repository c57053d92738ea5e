Partial Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormElementKatalog))
        Me.ImageListElementKatalog = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStripTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NeueGruppeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NeuesElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NeuesUnterelementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AusschneidenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EinfügenAlsNeuesElementToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.LöschenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ContextMenuStripDetail = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ÜberschriftEinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PositionEinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ElementEinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ElementErfassenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.PositionstypToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NormalpositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EventualpositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GrundpositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AlternativpositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.AusschneidenToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.KopierenToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.EinfügenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.EinfügenAlsNeuesElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonButtonBeenden = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonMenuHelp = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonButtonInfoElekat = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonTake = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonTakeExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonCopy = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonCut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonDelete = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonPaste = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonPasteNew = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonNeueUeberschrift = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonNeuesElement = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonNeuePosition = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupSave = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonSaveNewElement = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTabAnsicht = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonComboBoxFilter = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonButton1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton10 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton11 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton12 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTextBoxSearchText = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.RibbonToggleButtonFilter = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonSkizze = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonLangtext = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonFlexHierarchie = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonFlexDetail = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonEinstellungen = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup8 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonCopyWindow = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTabImport = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonMDIImport = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupImportQualevia = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonOldImport = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab2 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroupPreise = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonPreise = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SplitContainerLayout = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Punkt1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeueHierarchieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeueGruppeToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuesElementToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SchließenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Punkt2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AusschneidenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.KopierenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Punkt3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiensteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlAnsicht = New System.Windows.Forms.TabControl()
        Me.TabPageHierarchie = New System.Windows.Forms.TabPage()
        Me.TabPageDetail = New System.Windows.Forms.TabPage()
        Me.SplitContainerHorizontal = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControlDetail = New System.Windows.Forms.TabControl()
        Me.TabPageDetailElement = New System.Windows.Forms.TabPage()
        Me.TextBoxPreishinweis = New System.Windows.Forms.RichTextBox()
        Me.RichTextBoxKomplexbeschreibung = New System.Windows.Forms.RichTextBox()
        Me.RichTextBoxHinweistext = New System.Windows.Forms.RichTextBox()
        Me.LabelPreishinweis = New System.Windows.Forms.Label()
        Me.LabelHinweistext = New System.Windows.Forms.Label()
        Me.LabelKomplexbeschreibung = New System.Windows.Forms.Label()
        Me.TabPageSubDetail = New System.Windows.Forms.TabPage()
        Me.TextBoxPreishinweisSub = New System.Windows.Forms.RichTextBox()
        Me.RichTextBoxKomplexbeschreibungSub = New System.Windows.Forms.RichTextBox()
        Me.RichTextBoxHinweistextSub = New System.Windows.Forms.RichTextBox()
        Me.LabelPreishinweisSub = New System.Windows.Forms.Label()
        Me.LabelHinweistextSub = New System.Windows.Forms.Label()
        Me.LabelKomplexbeschreibungSub = New System.Windows.Forms.Label()
        Me.TabPagePositionLangtext = New System.Windows.Forms.TabPage()
        Me.LabelStammSelektion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelStamm = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Axbp_HE1 = New AxbpHE.Axbp_HE()
        Me.TabPageSkizze = New System.Windows.Forms.TabPage()
        Me.ButtonSkizzenPfad = New System.Windows.Forms.Button()
        Me.TextBoxSkizzenPfad = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.BechFlexTree = New EleTreeGrid()
        Me.BechFlexDetail = New EleDetailGrid()
        Me.PictureBox1 = New PictureBoxSkizze()
        Me.ContextMenuStripTree.SuspendLayout()
        Me.ContextMenuStripDetail.SuspendLayout()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerLayout.Panel1.SuspendLayout()
        Me.SplitContainerLayout.Panel2.SuspendLayout()
        Me.SplitContainerLayout.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControlAnsicht.SuspendLayout()
        Me.TabPageHierarchie.SuspendLayout()
        Me.TabPageDetail.SuspendLayout()
        CType(Me.SplitContainerHorizontal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerHorizontal.Panel2.SuspendLayout()
        Me.SplitContainerHorizontal.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControlDetail.SuspendLayout()
        Me.TabPageDetailElement.SuspendLayout()
        Me.TabPageSubDetail.SuspendLayout()
        Me.TabPagePositionLangtext.SuspendLayout()
        CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageSkizze.SuspendLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BechFlexTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BechFlexDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageListElementKatalog
        '
        Me.ImageListElementKatalog.ImageStream = CType(resources.GetObject("ImageListElementKatalog.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListElementKatalog.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListElementKatalog.Images.SetKeyName(0, "")
        Me.ImageListElementKatalog.Images.SetKeyName(1, "")
        Me.ImageListElementKatalog.Images.SetKeyName(2, "")
        Me.ImageListElementKatalog.Images.SetKeyName(3, "")
        Me.ImageListElementKatalog.Images.SetKeyName(4, "GEBÄUDEELEMENT")
        Me.ImageListElementKatalog.Images.SetKeyName(5, "MAKROELEMENT")
        Me.ImageListElementKatalog.Images.SetKeyName(6, "GROBELEMENT")
        Me.ImageListElementKatalog.Images.SetKeyName(7, "FEINELEMENT")
        Me.ImageListElementKatalog.Images.SetKeyName(8, "TITEL")
        Me.ImageListElementKatalog.Images.SetKeyName(9, "TITELSelected")
        Me.ImageListElementKatalog.Images.SetKeyName(10, "GEBÄUDEELEMENTselected")
        Me.ImageListElementKatalog.Images.SetKeyName(11, "MAKROELEMENTselected")
        Me.ImageListElementKatalog.Images.SetKeyName(12, "GROBELEMENTselected")
        Me.ImageListElementKatalog.Images.SetKeyName(13, "FEINELEMENTselected")
        Me.ImageListElementKatalog.Images.SetKeyName(14, "POSITION")
        Me.ImageListElementKatalog.Images.SetKeyName(15, "POSITIONselected")
        '
        'ContextMenuStripTree
        '
        Me.ContextMenuStripTree.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeueGruppeToolStripMenuItem, Me.NeuesElementToolStripMenuItem, Me.NeuesUnterelementToolStripMenuItem, Me.ToolStripSeparator1, Me.AusschneidenToolStripMenuItem, Me.KopierenToolStripMenuItem, Me.EinfügenToolStripMenuItem, Me.EinfügenAlsNeuesElementToolStripMenuItem1, Me.LöschenToolStripMenuItem1, Me.ToolStripSeparator3})
        Me.ContextMenuStripTree.Name = "ContextMenuStrip1"
        Me.ContextMenuStripTree.Size = New System.Drawing.Size(219, 192)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuStripTree, "(default)")
        '
        'NeueGruppeToolStripMenuItem
        '
        Me.NeueGruppeToolStripMenuItem.Name = "NeueGruppeToolStripMenuItem"
        Me.NeueGruppeToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.NeueGruppeToolStripMenuItem.Text = "Neue Gruppe"
        '
        'NeuesElementToolStripMenuItem
        '
        Me.NeuesElementToolStripMenuItem.Name = "NeuesElementToolStripMenuItem"
        Me.NeuesElementToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.NeuesElementToolStripMenuItem.Text = "Neues Element"
        '
        'NeuesUnterelementToolStripMenuItem
        '
        Me.NeuesUnterelementToolStripMenuItem.Name = "NeuesUnterelementToolStripMenuItem"
        Me.NeuesUnterelementToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.NeuesUnterelementToolStripMenuItem.Text = "Neues Unterelement"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(215, 6)
        '
        'AusschneidenToolStripMenuItem
        '
        Me.AusschneidenToolStripMenuItem.Enabled = False
        Me.AusschneidenToolStripMenuItem.Name = "AusschneidenToolStripMenuItem"
        Me.AusschneidenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.AusschneidenToolStripMenuItem.Text = "Ausschneiden"
        '
        'KopierenToolStripMenuItem
        '
        Me.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem"
        Me.KopierenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.KopierenToolStripMenuItem.Text = "Kopieren"
        '
        'EinfügenToolStripMenuItem
        '
        Me.EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem"
        Me.EinfügenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.EinfügenToolStripMenuItem.Text = "Einfügen"
        '
        'EinfügenAlsNeuesElementToolStripMenuItem1
        '
        Me.EinfügenAlsNeuesElementToolStripMenuItem1.Name = "EinfügenAlsNeuesElementToolStripMenuItem1"
        Me.EinfügenAlsNeuesElementToolStripMenuItem1.Size = New System.Drawing.Size(218, 22)
        Me.EinfügenAlsNeuesElementToolStripMenuItem1.Text = "Einfügen als neues Element"
        '
        'LöschenToolStripMenuItem1
        '
        Me.LöschenToolStripMenuItem1.Name = "LöschenToolStripMenuItem1"
        Me.LöschenToolStripMenuItem1.Size = New System.Drawing.Size(218, 22)
        Me.LöschenToolStripMenuItem1.Text = "Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(215, 6)
        '
        'ContextMenuStripDetail
        '
        Me.ContextMenuStripDetail.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripDetail.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ÜberschriftEinfügenToolStripMenuItem, Me.PositionEinfügenToolStripMenuItem, Me.ElementEinfügenToolStripMenuItem, Me.ElementErfassenToolStripMenuItem, Me.ToolStripSeparator5, Me.PositionstypToolStripMenuItem, Me.ToolStripSeparator4, Me.AusschneidenToolStripMenuItem2, Me.KopierenToolStripMenuItem2, Me.EinfügenToolStripMenuItem1, Me.EinfügenAlsNeuesElementToolStripMenuItem, Me.LöschenToolStripMenuItem})
        Me.ContextMenuStripDetail.Name = "ContextMenuStripDetail"
        Me.ContextMenuStripDetail.Size = New System.Drawing.Size(219, 236)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuStripDetail, "(default)")
        '
        'ÜberschriftEinfügenToolStripMenuItem
        '
        Me.ÜberschriftEinfügenToolStripMenuItem.Name = "ÜberschriftEinfügenToolStripMenuItem"
        Me.ÜberschriftEinfügenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.ÜberschriftEinfügenToolStripMenuItem.Text = "Überschrift einfügen"
        '
        'PositionEinfügenToolStripMenuItem
        '
        Me.PositionEinfügenToolStripMenuItem.Name = "PositionEinfügenToolStripMenuItem"
        Me.PositionEinfügenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.PositionEinfügenToolStripMenuItem.Text = "Position einfügen"
        '
        'ElementEinfügenToolStripMenuItem
        '
        Me.ElementEinfügenToolStripMenuItem.Enabled = False
        Me.ElementEinfügenToolStripMenuItem.Name = "ElementEinfügenToolStripMenuItem"
        Me.ElementEinfügenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.ElementEinfügenToolStripMenuItem.Text = "Element einfügen"
        '
        'ElementErfassenToolStripMenuItem
        '
        Me.ElementErfassenToolStripMenuItem.Enabled = False
        Me.ElementErfassenToolStripMenuItem.Name = "ElementErfassenToolStripMenuItem"
        Me.ElementErfassenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.ElementErfassenToolStripMenuItem.Text = "Element erfassen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(215, 6)
        '
        'PositionstypToolStripMenuItem
        '
        Me.PositionstypToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalpositionToolStripMenuItem, Me.EventualpositionToolStripMenuItem, Me.GrundpositionToolStripMenuItem, Me.AlternativpositionToolStripMenuItem})
        Me.PositionstypToolStripMenuItem.Name = "PositionstypToolStripMenuItem"
        Me.PositionstypToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.PositionstypToolStripMenuItem.Text = "Positionstyp"
        '
        'NormalpositionToolStripMenuItem
        '
        Me.NormalpositionToolStripMenuItem.Name = "NormalpositionToolStripMenuItem"
        Me.NormalpositionToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.NormalpositionToolStripMenuItem.Text = "N Normalposition"
        '
        'EventualpositionToolStripMenuItem
        '
        Me.EventualpositionToolStripMenuItem.Name = "EventualpositionToolStripMenuItem"
        Me.EventualpositionToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.EventualpositionToolStripMenuItem.Text = "E Bedarfsposition"
        '
        'GrundpositionToolStripMenuItem
        '
        Me.GrundpositionToolStripMenuItem.Name = "GrundpositionToolStripMenuItem"
        Me.GrundpositionToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.GrundpositionToolStripMenuItem.Text = "G Grundposition"
        '
        'AlternativpositionToolStripMenuItem
        '
        Me.AlternativpositionToolStripMenuItem.Name = "AlternativpositionToolStripMenuItem"
        Me.AlternativpositionToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.AlternativpositionToolStripMenuItem.Text = "A Alternativposition"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(215, 6)
        '
        'AusschneidenToolStripMenuItem2
        '
        Me.AusschneidenToolStripMenuItem2.Name = "AusschneidenToolStripMenuItem2"
        Me.AusschneidenToolStripMenuItem2.Size = New System.Drawing.Size(218, 22)
        Me.AusschneidenToolStripMenuItem2.Text = "Ausschneiden"
        '
        'KopierenToolStripMenuItem2
        '
        Me.KopierenToolStripMenuItem2.Name = "KopierenToolStripMenuItem2"
        Me.KopierenToolStripMenuItem2.Size = New System.Drawing.Size(218, 22)
        Me.KopierenToolStripMenuItem2.Text = "Kopieren"
        '
        'EinfügenToolStripMenuItem1
        '
        Me.EinfügenToolStripMenuItem1.Name = "EinfügenToolStripMenuItem1"
        Me.EinfügenToolStripMenuItem1.Size = New System.Drawing.Size(218, 22)
        Me.EinfügenToolStripMenuItem1.Text = "Einfügen"
        '
        'EinfügenAlsNeuesElementToolStripMenuItem
        '
        Me.EinfügenAlsNeuesElementToolStripMenuItem.Name = "EinfügenAlsNeuesElementToolStripMenuItem"
        Me.EinfügenAlsNeuesElementToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.EinfügenAlsNeuesElementToolStripMenuItem.Text = "Einfügen als neues Element"
        '
        'LöschenToolStripMenuItem
        '
        Me.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem"
        Me.LöschenToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.LöschenToolStripMenuItem.Text = "Löschen"
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(697, 143)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabAnsicht)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabImport)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab2)
        Me.C1ThemeController1.SetTheme(Me.C1Ribbon1, "(default)")
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.DropDownWidth = 120
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonButtonBeenden)
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonApplicationMenu1.Text = "Datei"
        Me.RibbonApplicationMenu1.Win7Look = True
        '
        'RibbonButtonBeenden
        '
        Me.RibbonButtonBeenden.LargeImage = CType(resources.GetObject("RibbonButtonBeenden.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBeenden.Name = "RibbonButtonBeenden"
        Me.RibbonButtonBeenden.SmallImage = CType(resources.GetObject("RibbonButtonBeenden.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBeenden.Text = "Beenden"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me.RibbonMenuHelp)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonMenuHelp
        '
        Me.RibbonMenuHelp.Items.Add(Me.RibbonButtonInfoElekat)
        Me.RibbonMenuHelp.LargeImage = CType(resources.GetObject("RibbonMenuHelp.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuHelp.Name = "RibbonMenuHelp"
        Me.RibbonMenuHelp.SmallImage = CType(resources.GetObject("RibbonMenuHelp.SmallImage"), System.Drawing.Image)
        '
        'RibbonButtonInfoElekat
        '
        Me.RibbonButtonInfoElekat.LargeImage = CType(resources.GetObject("RibbonButtonInfoElekat.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInfoElekat.Name = "RibbonButtonInfoElekat"
        Me.RibbonButtonInfoElekat.SmallImage = CType(resources.GetObject("RibbonButtonInfoElekat.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInfoElekat.Text = "Info zum Elementkatalog ..."
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupSave)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "QuanoLin"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonTake)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonTakeExit)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonExit)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "Übernehmen"
        '
        'RibbonButtonTake
        '
        Me.RibbonButtonTake.Enabled = False
        Me.RibbonButtonTake.LargeImage = CType(resources.GetObject("RibbonButtonTake.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonTake.Name = "RibbonButtonTake"
        Me.RibbonButtonTake.SmallImage = CType(resources.GetObject("RibbonButtonTake.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonTake.Text = "Übernehmen"
        '
        'RibbonButtonTakeExit
        '
        Me.RibbonButtonTakeExit.Enabled = False
        Me.RibbonButtonTakeExit.LargeImage = CType(resources.GetObject("RibbonButtonTakeExit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonTakeExit.Name = "RibbonButtonTakeExit"
        Me.RibbonButtonTakeExit.SmallImage = CType(resources.GetObject("RibbonButtonTakeExit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonTakeExit.Text = "Übernehmen und beenden"
        '
        'RibbonButtonExit
        '
        Me.RibbonButtonExit.LargeImage = CType(resources.GetObject("RibbonButtonExit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExit.Name = "RibbonButtonExit"
        Me.RibbonButtonExit.SmallImage = CType(resources.GetObject("RibbonButtonExit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExit.Text = "Beenden"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonCopy)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonCut)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonDelete)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonPaste)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonPasteNew)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "Bearbeiten"
        '
        'RibbonButtonCopy
        '
        Me.RibbonButtonCopy.Name = "RibbonButtonCopy"
        Me.RibbonButtonCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.RibbonButtonCopy.SmallImage = CType(resources.GetObject("RibbonButtonCopy.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopy.Text = "Kopieren"
        '
        'RibbonButtonCut
        '
        Me.RibbonButtonCut.Name = "RibbonButtonCut"
        Me.RibbonButtonCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.RibbonButtonCut.SmallImage = CType(resources.GetObject("RibbonButtonCut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCut.Text = "Ausschneiden"
        '
        'RibbonButtonDelete
        '
        Me.RibbonButtonDelete.Name = "RibbonButtonDelete"
        Me.RibbonButtonDelete.SmallImage = CType(resources.GetObject("RibbonButtonDelete.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDelete.Text = "Löschen"
        '
        'RibbonButtonPaste
        '
        Me.RibbonButtonPaste.LargeImage = CType(resources.GetObject("RibbonButtonPaste.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPaste.Name = "RibbonButtonPaste"
        Me.RibbonButtonPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.RibbonButtonPaste.SmallImage = CType(resources.GetObject("RibbonButtonPaste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPaste.Text = "Einfügen"
        '
        'RibbonButtonPasteNew
        '
        Me.RibbonButtonPasteNew.LargeImage = CType(resources.GetObject("RibbonButtonPasteNew.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPasteNew.Name = "RibbonButtonPasteNew"
        Me.RibbonButtonPasteNew.SmallImage = CType(resources.GetObject("RibbonButtonPasteNew.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPasteNew.Text = "Als neues Element einfügen"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.RibbonButtonNeueUeberschrift)
        Me.RibbonGroup3.Items.Add(Me.RibbonButtonNeuesElement)
        Me.RibbonGroup3.Items.Add(Me.RibbonButtonNeuePosition)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "Neu"
        '
        'RibbonButtonNeueUeberschrift
        '
        Me.RibbonButtonNeueUeberschrift.Enabled = False
        Me.RibbonButtonNeueUeberschrift.Name = "RibbonButtonNeueUeberschrift"
        Me.RibbonButtonNeueUeberschrift.SmallImage = CType(resources.GetObject("RibbonButtonNeueUeberschrift.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeueUeberschrift.Text = "Neue Überschrift"
        '
        'RibbonButtonNeuesElement
        '
        Me.RibbonButtonNeuesElement.Enabled = False
        Me.RibbonButtonNeuesElement.Name = "RibbonButtonNeuesElement"
        Me.RibbonButtonNeuesElement.SmallImage = CType(resources.GetObject("RibbonButtonNeuesElement.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuesElement.Text = "Neues Element"
        '
        'RibbonButtonNeuePosition
        '
        Me.RibbonButtonNeuePosition.Enabled = False
        Me.RibbonButtonNeuePosition.Name = "RibbonButtonNeuePosition"
        Me.RibbonButtonNeuePosition.SmallImage = CType(resources.GetObject("RibbonButtonNeuePosition.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuePosition.Text = "Neue Position"
        '
        'RibbonGroupSave
        '
        Me.RibbonGroupSave.Items.Add(Me.RibbonButtonSaveNewElement)
        Me.RibbonGroupSave.Name = "RibbonGroupSave"
        Me.RibbonGroupSave.Text = "Ändern"
        '
        'RibbonButtonSaveNewElement
        '
        Me.RibbonButtonSaveNewElement.LargeImage = CType(resources.GetObject("RibbonButtonSaveNewElement.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSaveNewElement.Name = "RibbonButtonSaveNewElement"
        Me.RibbonButtonSaveNewElement.Text = "Element als neues Element speichern"
        '
        'RibbonTabAnsicht
        '
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroup5)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroup7)
        Me.RibbonTabAnsicht.Groups.Add(Me.RibbonGroup8)
        Me.RibbonTabAnsicht.Name = "RibbonTabAnsicht"
        Me.RibbonTabAnsicht.Text = "Ansicht"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.RibbonComboBoxFilter)
        Me.RibbonGroup5.Items.Add(Me.RibbonTextBoxSearchText)
        Me.RibbonGroup5.Items.Add(Me.RibbonToggleButtonFilter)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "Filter"
        '
        'RibbonComboBoxFilter
        '
        Me.RibbonComboBoxFilter.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.RibbonComboBoxFilter.Items.Add(Me.RibbonButton1)
        Me.RibbonComboBoxFilter.Items.Add(Me.RibbonButton2)
        Me.RibbonComboBoxFilter.Items.Add(Me.RibbonButton10)
        Me.RibbonComboBoxFilter.Items.Add(Me.RibbonButton11)
        Me.RibbonComboBoxFilter.Items.Add(Me.RibbonButton12)
        Me.RibbonComboBoxFilter.Label = "Typ"
        Me.RibbonComboBoxFilter.LabelWidth = 30
        Me.RibbonComboBoxFilter.Name = "RibbonComboBoxFilter"
        Me.RibbonComboBoxFilter.SmallImage = CType(resources.GetObject("RibbonComboBoxFilter.SmallImage"), System.Drawing.Image)
        Me.RibbonComboBoxFilter.Text = "alle"
        Me.RibbonComboBoxFilter.TextAreaWidth = 108
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Name = "RibbonButton1"
        Me.RibbonButton1.Text = "alle"
        '
        'RibbonButton2
        '
        Me.RibbonButton2.Name = "RibbonButton2"
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "Gebäudeelement"
        '
        'RibbonButton10
        '
        Me.RibbonButton10.Name = "RibbonButton10"
        Me.RibbonButton10.SmallImage = CType(resources.GetObject("RibbonButton10.SmallImage"), System.Drawing.Image)
        Me.RibbonButton10.Text = "Makroelement"
        '
        'RibbonButton11
        '
        Me.RibbonButton11.Name = "RibbonButton11"
        Me.RibbonButton11.SmallImage = CType(resources.GetObject("RibbonButton11.SmallImage"), System.Drawing.Image)
        Me.RibbonButton11.Text = "Grobelement"
        '
        'RibbonButton12
        '
        Me.RibbonButton12.Name = "RibbonButton12"
        Me.RibbonButton12.SmallImage = CType(resources.GetObject("RibbonButton12.SmallImage"), System.Drawing.Image)
        Me.RibbonButton12.Text = "Feinelement"
        '
        'RibbonTextBoxSearchText
        '
        Me.RibbonTextBoxSearchText.Label = "Text"
        Me.RibbonTextBoxSearchText.LabelWidth = 30
        Me.RibbonTextBoxSearchText.Name = "RibbonTextBoxSearchText"
        Me.RibbonTextBoxSearchText.SmallImage = CType(resources.GetObject("RibbonTextBoxSearchText.SmallImage"), System.Drawing.Image)
        Me.RibbonTextBoxSearchText.TextAreaWidth = 120
        '
        'RibbonToggleButtonFilter
        '
        Me.RibbonToggleButtonFilter.LargeImage = CType(resources.GetObject("RibbonToggleButtonFilter.LargeImage"), System.Drawing.Image)
        Me.RibbonToggleButtonFilter.Name = "RibbonToggleButtonFilter"
        Me.RibbonToggleButtonFilter.SmallImage = CType(resources.GetObject("RibbonToggleButtonFilter.SmallImage"), System.Drawing.Image)
        Me.RibbonToggleButtonFilter.Text = "Filtern"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.RibbonButtonSkizze)
        Me.RibbonGroup4.Items.Add(Me.RibbonButtonLangtext)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "Details"
        '
        'RibbonButtonSkizze
        '
        Me.RibbonButtonSkizze.Name = "RibbonButtonSkizze"
        Me.RibbonButtonSkizze.SmallImage = CType(resources.GetObject("RibbonButtonSkizze.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSkizze.Text = "Skizze"
        '
        'RibbonButtonLangtext
        '
        Me.RibbonButtonLangtext.Enabled = False
        Me.RibbonButtonLangtext.Name = "RibbonButtonLangtext"
        Me.RibbonButtonLangtext.SmallImage = CType(resources.GetObject("RibbonButtonLangtext.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLangtext.Text = "Langtext"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.RibbonButtonFlexHierarchie)
        Me.RibbonGroup7.Items.Add(Me.RibbonButtonFlexDetail)
        Me.RibbonGroup7.Items.Add(Me.RibbonButtonEinstellungen)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "Optionen"
        '
        'RibbonButtonFlexHierarchie
        '
        Me.RibbonButtonFlexHierarchie.Name = "RibbonButtonFlexHierarchie"
        Me.RibbonButtonFlexHierarchie.SmallImage = CType(resources.GetObject("RibbonButtonFlexHierarchie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFlexHierarchie.Text = "Datenfelder einstellen Hierarchie"
        '
        'RibbonButtonFlexDetail
        '
        Me.RibbonButtonFlexDetail.Name = "RibbonButtonFlexDetail"
        Me.RibbonButtonFlexDetail.SmallImage = CType(resources.GetObject("RibbonButtonFlexDetail.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFlexDetail.Text = "Datenfelder einstellen Detail"
        '
        'RibbonButtonEinstellungen
        '
        Me.RibbonButtonEinstellungen.Name = "RibbonButtonEinstellungen"
        Me.RibbonButtonEinstellungen.SmallImage = CType(resources.GetObject("RibbonButtonEinstellungen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEinstellungen.Text = "Einstellungen"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Items.Add(Me.RibbonButtonCopyWindow)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Text = "Kopierfenster"
        '
        'RibbonButtonCopyWindow
        '
        Me.RibbonButtonCopyWindow.LargeImage = CType(resources.GetObject("RibbonButtonCopyWindow.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopyWindow.Name = "RibbonButtonCopyWindow"
        Me.RibbonButtonCopyWindow.SmallImage = CType(resources.GetObject("RibbonButtonCopyWindow.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopyWindow.Text = "Kopierfenster einblenden"
        '
        'RibbonTabImport
        '
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroup6)
        Me.RibbonTabImport.Groups.Add(Me.RibbonGroupImportQualevia)
        Me.RibbonTabImport.Name = "RibbonTabImport"
        Me.RibbonTabImport.Text = "Import"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Items.Add(Me.RibbonButtonMDIImport)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Text = "Sirados"
        '
        'RibbonButtonMDIImport
        '
        Me.RibbonButtonMDIImport.LargeImage = CType(resources.GetObject("RibbonButtonMDIImport.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMDIImport.Name = "RibbonButtonMDIImport"
        Me.RibbonButtonMDIImport.SmallImage = CType(resources.GetObject("RibbonButtonMDIImport.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMDIImport.Text = "MDI-Import"
        '
        'RibbonGroupImportQualevia
        '
        Me.RibbonGroupImportQualevia.Items.Add(Me.RibbonButtonOldImport)
        Me.RibbonGroupImportQualevia.Name = "RibbonGroupImportQualevia"
        Me.RibbonGroupImportQualevia.Text = "Qualevia"
        '
        'RibbonButtonOldImport
        '
        Me.RibbonButtonOldImport.LargeImage = CType(resources.GetObject("RibbonButtonOldImport.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonOldImport.Name = "RibbonButtonOldImport"
        Me.RibbonButtonOldImport.SmallImage = CType(resources.GetObject("RibbonButtonOldImport.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOldImport.Text = "Elementkatalog Vorversion"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Groups.Add(Me.RibbonGroupPreise)
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "Daten"
        '
        'RibbonGroupPreise
        '
        Me.RibbonGroupPreise.Items.Add(Me.RibbonButtonPreise)
        Me.RibbonGroupPreise.Name = "RibbonGroupPreise"
        Me.RibbonGroupPreise.Text = "Preise"
        '
        'RibbonButtonPreise
        '
        Me.RibbonButtonPreise.LargeImage = CType(resources.GetObject("RibbonButtonPreise.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPreise.Name = "RibbonButtonPreise"
        Me.RibbonButtonPreise.SmallImage = CType(resources.GetObject("RibbonButtonPreise.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPreise.Text = "Preise ändern"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 634)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(697, 22)
        Me.C1ThemeController1.SetTheme(Me.C1StatusBar1, "(default)")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SplitContainerLayout
        '
        Me.SplitContainerLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerLayout.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerLayout.IsSplitterFixed = True
        Me.SplitContainerLayout.Location = New System.Drawing.Point(0, 143)
        Me.SplitContainerLayout.Name = "SplitContainerLayout"
        Me.SplitContainerLayout.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerLayout.Panel1
        '
        Me.SplitContainerLayout.Panel1.Controls.Add(Me.ToolStrip1)
        Me.SplitContainerLayout.Panel1.Controls.Add(Me.MenuStrip1)
        Me.SplitContainerLayout.Panel1MinSize = 0
        '
        'SplitContainerLayout.Panel2
        '
        Me.SplitContainerLayout.Panel2.Controls.Add(Me.TabControlAnsicht)
        Me.SplitContainerLayout.Size = New System.Drawing.Size(697, 491)
        Me.SplitContainerLayout.SplitterWidth = 1
        Me.SplitContainerLayout.TabIndex = 30
        Me.C1ThemeController1.SetTheme(Me.SplitContainerLayout, "(default)")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButtonExit, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(697, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        Me.C1ThemeController1.SetTheme(Me.ToolStrip1, "(default)")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        '
        'ToolStripButtonExit
        '
        Me.ToolStripButtonExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExit.Name = "ToolStripButtonExit"
        Me.ToolStripButtonExit.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonExit.Text = "ToolStripButton3"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "ToolStripButton4"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "ToolStripButton5"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "ToolStripButton6"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Punkt1ToolStripMenuItem, Me.Punkt2ToolStripMenuItem, Me.Punkt3ToolStripMenuItem, Me.DiensteToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(697, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.C1ThemeController1.SetTheme(Me.MenuStrip1, "(default)")
        '
        'Punkt1ToolStripMenuItem
        '
        Me.Punkt1ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeueHierarchieToolStripMenuItem, Me.NeueGruppeToolStripMenuItem1, Me.NeuesElementToolStripMenuItem1, Me.ToolStripSeparator2, Me.SchließenToolStripMenuItem})
        Me.Punkt1ToolStripMenuItem.Name = "Punkt1ToolStripMenuItem"
        Me.Punkt1ToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.Punkt1ToolStripMenuItem.Text = "Datei"
        '
        'NeueHierarchieToolStripMenuItem
        '
        Me.NeueHierarchieToolStripMenuItem.Name = "NeueHierarchieToolStripMenuItem"
        Me.NeueHierarchieToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.NeueHierarchieToolStripMenuItem.Text = "Neue Hierarchie"
        '
        'NeueGruppeToolStripMenuItem1
        '
        Me.NeueGruppeToolStripMenuItem1.Name = "NeueGruppeToolStripMenuItem1"
        Me.NeueGruppeToolStripMenuItem1.Size = New System.Drawing.Size(159, 22)
        Me.NeueGruppeToolStripMenuItem1.Text = "Neue Gruppe"
        '
        'NeuesElementToolStripMenuItem1
        '
        Me.NeuesElementToolStripMenuItem1.Name = "NeuesElementToolStripMenuItem1"
        Me.NeuesElementToolStripMenuItem1.Size = New System.Drawing.Size(159, 22)
        Me.NeuesElementToolStripMenuItem1.Text = "Neues Element"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(156, 6)
        '
        'SchließenToolStripMenuItem
        '
        Me.SchließenToolStripMenuItem.Name = "SchließenToolStripMenuItem"
        Me.SchließenToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SchließenToolStripMenuItem.Text = "Schließen"
        '
        'Punkt2ToolStripMenuItem
        '
        Me.Punkt2ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AusschneidenToolStripMenuItem1, Me.KopierenToolStripMenuItem1, Me.EToolStripMenuItem})
        Me.Punkt2ToolStripMenuItem.Name = "Punkt2ToolStripMenuItem"
        Me.Punkt2ToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.Punkt2ToolStripMenuItem.Text = "Bearbeiten"
        '
        'AusschneidenToolStripMenuItem1
        '
        Me.AusschneidenToolStripMenuItem1.Enabled = False
        Me.AusschneidenToolStripMenuItem1.Name = "AusschneidenToolStripMenuItem1"
        Me.AusschneidenToolStripMenuItem1.Size = New System.Drawing.Size(148, 22)
        Me.AusschneidenToolStripMenuItem1.Text = "Ausschneiden"
        '
        'KopierenToolStripMenuItem1
        '
        Me.KopierenToolStripMenuItem1.Name = "KopierenToolStripMenuItem1"
        Me.KopierenToolStripMenuItem1.Size = New System.Drawing.Size(148, 22)
        Me.KopierenToolStripMenuItem1.Text = "Kopieren"
        '
        'EToolStripMenuItem
        '
        Me.EToolStripMenuItem.Name = "EToolStripMenuItem"
        Me.EToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.EToolStripMenuItem.Text = "Einfügen"
        '
        'Punkt3ToolStripMenuItem
        '
        Me.Punkt3ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktualisierenToolStripMenuItem})
        Me.Punkt3ToolStripMenuItem.Name = "Punkt3ToolStripMenuItem"
        Me.Punkt3ToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.Punkt3ToolStripMenuItem.Text = "Ansicht"
        '
        'AktualisierenToolStripMenuItem
        '
        Me.AktualisierenToolStripMenuItem.Name = "AktualisierenToolStripMenuItem"
        Me.AktualisierenToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.AktualisierenToolStripMenuItem.Text = "Aktualisieren"
        '
        'DiensteToolStripMenuItem
        '
        Me.DiensteToolStripMenuItem.Name = "DiensteToolStripMenuItem"
        Me.DiensteToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.DiensteToolStripMenuItem.Text = "Dienste"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "?"
        '
        'TabControlAnsicht
        '
        Me.TabControlAnsicht.Controls.Add(Me.TabPageHierarchie)
        Me.TabControlAnsicht.Controls.Add(Me.TabPageDetail)
        Me.TabControlAnsicht.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlAnsicht.Location = New System.Drawing.Point(0, 0)
        Me.TabControlAnsicht.Name = "TabControlAnsicht"
        Me.TabControlAnsicht.SelectedIndex = 0
        Me.TabControlAnsicht.Size = New System.Drawing.Size(697, 440)
        Me.TabControlAnsicht.TabIndex = 2
        '
        'TabPageHierarchie
        '
        Me.TabPageHierarchie.Controls.Add(Me.BechFlexTree)
        Me.TabPageHierarchie.Location = New System.Drawing.Point(4, 22)
        Me.TabPageHierarchie.Name = "TabPageHierarchie"
        Me.TabPageHierarchie.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageHierarchie.Size = New System.Drawing.Size(689, 414)
        Me.TabPageHierarchie.TabIndex = 0
        Me.TabPageHierarchie.Text = "Hierarchie"
        Me.C1ThemeController1.SetTheme(Me.TabPageHierarchie, "(default)")
        Me.TabPageHierarchie.UseVisualStyleBackColor = True
        '
        'TabPageDetail
        '
        Me.TabPageDetail.Controls.Add(Me.SplitContainerHorizontal)
        Me.TabPageDetail.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDetail.Name = "TabPageDetail"
        Me.TabPageDetail.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDetail.Size = New System.Drawing.Size(689, 414)
        Me.TabPageDetail.TabIndex = 1
        Me.TabPageDetail.Text = "Details"
        Me.C1ThemeController1.SetTheme(Me.TabPageDetail, "(default)")
        Me.TabPageDetail.UseVisualStyleBackColor = True
        '
        'SplitContainerHorizontal
        '
        Me.SplitContainerHorizontal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerHorizontal.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerHorizontal.Name = "SplitContainerHorizontal"
        '
        'SplitContainerHorizontal.Panel2
        '
        Me.SplitContainerHorizontal.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SplitContainerHorizontal.Size = New System.Drawing.Size(683, 408)
        Me.SplitContainerHorizontal.SplitterDistance = 224
        Me.SplitContainerHorizontal.TabIndex = 12
        Me.C1ThemeController1.SetTheme(Me.SplitContainerHorizontal, "(default)")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BechFlexDetail)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControlDetail)
        Me.SplitContainer1.Size = New System.Drawing.Size(455, 408)
        Me.SplitContainer1.SplitterDistance = 209
        Me.SplitContainer1.TabIndex = 35
        Me.C1ThemeController1.SetTheme(Me.SplitContainer1, "(default)")
        '
        'TabControlDetail
        '
        Me.TabControlDetail.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControlDetail.Controls.Add(Me.TabPageDetailElement)
        Me.TabControlDetail.Controls.Add(Me.TabPageSubDetail)
        Me.TabControlDetail.Controls.Add(Me.TabPagePositionLangtext)
        Me.TabControlDetail.Controls.Add(Me.TabPageSkizze)
        Me.TabControlDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDetail.ImageList = Me.ImageListElementKatalog
        Me.TabControlDetail.Location = New System.Drawing.Point(0, 0)
        Me.TabControlDetail.Name = "TabControlDetail"
        Me.TabControlDetail.SelectedIndex = 0
        Me.TabControlDetail.Size = New System.Drawing.Size(455, 195)
        Me.TabControlDetail.TabIndex = 35
        '
        'TabPageDetailElement
        '
        Me.TabPageDetailElement.Controls.Add(Me.TextBoxPreishinweis)
        Me.TabPageDetailElement.Controls.Add(Me.RichTextBoxKomplexbeschreibung)
        Me.TabPageDetailElement.Controls.Add(Me.RichTextBoxHinweistext)
        Me.TabPageDetailElement.Controls.Add(Me.LabelPreishinweis)
        Me.TabPageDetailElement.Controls.Add(Me.LabelHinweistext)
        Me.TabPageDetailElement.Controls.Add(Me.LabelKomplexbeschreibung)
        Me.TabPageDetailElement.Location = New System.Drawing.Point(4, 4)
        Me.TabPageDetailElement.Name = "TabPageDetailElement"
        Me.TabPageDetailElement.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDetailElement.Size = New System.Drawing.Size(447, 168)
        Me.TabPageDetailElement.TabIndex = 0
        Me.TabPageDetailElement.Text = "Element"
        Me.C1ThemeController1.SetTheme(Me.TabPageDetailElement, "(default)")
        Me.TabPageDetailElement.UseVisualStyleBackColor = True
        '
        'TextBoxPreishinweis
        '
        Me.TextBoxPreishinweis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPreishinweis.Location = New System.Drawing.Point(87, 5)
        Me.TextBoxPreishinweis.Name = "TextBoxPreishinweis"
        Me.TextBoxPreishinweis.Size = New System.Drawing.Size(357, 20)
        Me.TextBoxPreishinweis.TabIndex = 40
        Me.TextBoxPreishinweis.Text = ""
        '
        'RichTextBoxKomplexbeschreibung
        '
        Me.RichTextBoxKomplexbeschreibung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxKomplexbeschreibung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBoxKomplexbeschreibung.Location = New System.Drawing.Point(87, 96)
        Me.RichTextBoxKomplexbeschreibung.Name = "RichTextBoxKomplexbeschreibung"
        Me.RichTextBoxKomplexbeschreibung.Size = New System.Drawing.Size(357, 67)
        Me.RichTextBoxKomplexbeschreibung.TabIndex = 38
        Me.RichTextBoxKomplexbeschreibung.Text = ""
        '
        'RichTextBoxHinweistext
        '
        Me.RichTextBoxHinweistext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxHinweistext.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBoxHinweistext.Location = New System.Drawing.Point(87, 29)
        Me.RichTextBoxHinweistext.Name = "RichTextBoxHinweistext"
        Me.RichTextBoxHinweistext.Size = New System.Drawing.Size(357, 63)
        Me.RichTextBoxHinweistext.TabIndex = 37
        Me.RichTextBoxHinweistext.Text = ""
        '
        'LabelPreishinweis
        '
        Me.LabelPreishinweis.AutoSize = True
        Me.LabelPreishinweis.Location = New System.Drawing.Point(3, 5)
        Me.LabelPreishinweis.Name = "LabelPreishinweis"
        Me.LabelPreishinweis.Size = New System.Drawing.Size(65, 13)
        Me.LabelPreishinweis.TabIndex = 39
        Me.LabelPreishinweis.Text = "Preishinweis"
        Me.C1ThemeController1.SetTheme(Me.LabelPreishinweis, "(default)")
        '
        'LabelHinweistext
        '
        Me.LabelHinweistext.AutoSize = True
        Me.LabelHinweistext.Location = New System.Drawing.Point(3, 29)
        Me.LabelHinweistext.Name = "LabelHinweistext"
        Me.LabelHinweistext.Size = New System.Drawing.Size(61, 13)
        Me.LabelHinweistext.TabIndex = 35
        Me.LabelHinweistext.Text = "Hinweistext"
        Me.C1ThemeController1.SetTheme(Me.LabelHinweistext, "(default)")
        '
        'LabelKomplexbeschreibung
        '
        Me.LabelKomplexbeschreibung.Location = New System.Drawing.Point(3, 96)
        Me.LabelKomplexbeschreibung.Name = "LabelKomplexbeschreibung"
        Me.LabelKomplexbeschreibung.Size = New System.Drawing.Size(80, 36)
        Me.LabelKomplexbeschreibung.TabIndex = 36
        Me.LabelKomplexbeschreibung.Text = "Komplex- beschreibung"
        Me.C1ThemeController1.SetTheme(Me.LabelKomplexbeschreibung, "(default)")
        '
        'TabPageSubDetail
        '
        Me.TabPageSubDetail.Controls.Add(Me.TextBoxPreishinweisSub)
        Me.TabPageSubDetail.Controls.Add(Me.RichTextBoxKomplexbeschreibungSub)
        Me.TabPageSubDetail.Controls.Add(Me.RichTextBoxHinweistextSub)
        Me.TabPageSubDetail.Controls.Add(Me.LabelPreishinweisSub)
        Me.TabPageSubDetail.Controls.Add(Me.LabelHinweistextSub)
        Me.TabPageSubDetail.Controls.Add(Me.LabelKomplexbeschreibungSub)
        Me.TabPageSubDetail.Location = New System.Drawing.Point(4, 4)
        Me.TabPageSubDetail.Name = "TabPageSubDetail"
        Me.TabPageSubDetail.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSubDetail.Size = New System.Drawing.Size(447, 168)
        Me.TabPageSubDetail.TabIndex = 4
        Me.TabPageSubDetail.Text = "Aktuelles Element"
        Me.C1ThemeController1.SetTheme(Me.TabPageSubDetail, "(default)")
        Me.TabPageSubDetail.UseVisualStyleBackColor = True
        '
        'TextBoxPreishinweisSub
        '
        Me.TextBoxPreishinweisSub.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPreishinweisSub.Location = New System.Drawing.Point(87, 5)
        Me.TextBoxPreishinweisSub.Name = "TextBoxPreishinweisSub"
        Me.TextBoxPreishinweisSub.Size = New System.Drawing.Size(357, 20)
        Me.TextBoxPreishinweisSub.TabIndex = 40
        Me.TextBoxPreishinweisSub.Text = ""
        '
        'RichTextBoxKomplexbeschreibungSub
        '
        Me.RichTextBoxKomplexbeschreibungSub.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxKomplexbeschreibungSub.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBoxKomplexbeschreibungSub.Location = New System.Drawing.Point(87, 96)
        Me.RichTextBoxKomplexbeschreibungSub.Name = "RichTextBoxKomplexbeschreibungSub"
        Me.RichTextBoxKomplexbeschreibungSub.Size = New System.Drawing.Size(357, 67)
        Me.RichTextBoxKomplexbeschreibungSub.TabIndex = 38
        Me.RichTextBoxKomplexbeschreibungSub.Text = ""
        '
        'RichTextBoxHinweistextSub
        '
        Me.RichTextBoxHinweistextSub.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxHinweistextSub.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBoxHinweistextSub.Location = New System.Drawing.Point(87, 29)
        Me.RichTextBoxHinweistextSub.Name = "RichTextBoxHinweistextSub"
        Me.RichTextBoxHinweistextSub.Size = New System.Drawing.Size(357, 63)
        Me.RichTextBoxHinweistextSub.TabIndex = 37
        Me.RichTextBoxHinweistextSub.Text = ""
        '
        'LabelPreishinweisSub
        '
        Me.LabelPreishinweisSub.AutoSize = True
        Me.LabelPreishinweisSub.Location = New System.Drawing.Point(3, 5)
        Me.LabelPreishinweisSub.Name = "LabelPreishinweisSub"
        Me.LabelPreishinweisSub.Size = New System.Drawing.Size(65, 13)
        Me.LabelPreishinweisSub.TabIndex = 39
        Me.LabelPreishinweisSub.Text = "Preishinweis"
        Me.C1ThemeController1.SetTheme(Me.LabelPreishinweisSub, "(default)")
        '
        'LabelHinweistextSub
        '
        Me.LabelHinweistextSub.AutoSize = True
        Me.LabelHinweistextSub.Location = New System.Drawing.Point(3, 29)
        Me.LabelHinweistextSub.Name = "LabelHinweistextSub"
        Me.LabelHinweistextSub.Size = New System.Drawing.Size(61, 13)
        Me.LabelHinweistextSub.TabIndex = 35
        Me.LabelHinweistextSub.Text = "Hinweistext"
        Me.C1ThemeController1.SetTheme(Me.LabelHinweistextSub, "(default)")
        '
        'LabelKomplexbeschreibungSub
        '
        Me.LabelKomplexbeschreibungSub.Location = New System.Drawing.Point(3, 96)
        Me.LabelKomplexbeschreibungSub.Name = "LabelKomplexbeschreibungSub"
        Me.LabelKomplexbeschreibungSub.Size = New System.Drawing.Size(80, 36)
        Me.LabelKomplexbeschreibungSub.TabIndex = 36
        Me.LabelKomplexbeschreibungSub.Text = "Komplex- beschreibung"
        Me.C1ThemeController1.SetTheme(Me.LabelKomplexbeschreibungSub, "(default)")
        '
        'TabPagePositionLangtext
        '
        Me.TabPagePositionLangtext.Controls.Add(Me.LabelStammSelektion)
        Me.TabPagePositionLangtext.Controls.Add(Me.Label2)
        Me.TabPagePositionLangtext.Controls.Add(Me.LabelStamm)
        Me.TabPagePositionLangtext.Controls.Add(Me.Label1)
        Me.TabPagePositionLangtext.Controls.Add(Me.Axbp_HE1)
        Me.TabPagePositionLangtext.Location = New System.Drawing.Point(4, 4)
        Me.TabPagePositionLangtext.Name = "TabPagePositionLangtext"
        Me.TabPagePositionLangtext.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePositionLangtext.Size = New System.Drawing.Size(447, 168)
        Me.TabPagePositionLangtext.TabIndex = 1
        Me.TabPagePositionLangtext.Text = "Langtext"
        Me.C1ThemeController1.SetTheme(Me.TabPagePositionLangtext, "(default)")
        Me.TabPagePositionLangtext.UseVisualStyleBackColor = True
        '
        'LabelStammSelektion
        '
        Me.LabelStammSelektion.AutoSize = True
        Me.LabelStammSelektion.Location = New System.Drawing.Point(244, 5)
        Me.LabelStammSelektion.Name = "LabelStammSelektion"
        Me.LabelStammSelektion.Size = New System.Drawing.Size(0, 13)
        Me.LabelStammSelektion.TabIndex = 4
        Me.C1ThemeController1.SetTheme(Me.LabelStammSelektion, "(default)")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(149, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Stamm-Selektion:"
        Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
        '
        'LabelStamm
        '
        Me.LabelStamm.AutoSize = True
        Me.LabelStamm.Location = New System.Drawing.Point(82, 5)
        Me.LabelStamm.Name = "LabelStamm"
        Me.LabelStamm.Size = New System.Drawing.Size(0, 13)
        Me.LabelStamm.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.LabelStamm, "(default)")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Stammquelle:"
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'Axbp_HE1
        '
        Me.Axbp_HE1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HE1.Enabled = True
        Me.Axbp_HE1.Location = New System.Drawing.Point(3, 21)
        Me.Axbp_HE1.Name = "Axbp_HE1"
        Me.Axbp_HE1.OcxState = CType(resources.GetObject("Axbp_HE1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HE1.Size = New System.Drawing.Size(609, 189)
        Me.Axbp_HE1.TabIndex = 0
        '
        'TabPageSkizze
        '
        Me.TabPageSkizze.Controls.Add(Me.ButtonSkizzenPfad)
        Me.TabPageSkizze.Controls.Add(Me.TextBoxSkizzenPfad)
        Me.TabPageSkizze.Controls.Add(Me.Label3)
        Me.TabPageSkizze.Controls.Add(Me.PictureBox1)
        Me.TabPageSkizze.Location = New System.Drawing.Point(4, 4)
        Me.TabPageSkizze.Name = "TabPageSkizze"
        Me.TabPageSkizze.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSkizze.Size = New System.Drawing.Size(447, 168)
        Me.TabPageSkizze.TabIndex = 3
        Me.TabPageSkizze.Text = "Skizze"
        Me.C1ThemeController1.SetTheme(Me.TabPageSkizze, "(default)")
        Me.TabPageSkizze.UseVisualStyleBackColor = True
        '
        'ButtonSkizzenPfad
        '
        Me.ButtonSkizzenPfad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSkizzenPfad.Image = CType(resources.GetObject("ButtonSkizzenPfad.Image"), System.Drawing.Image)
        Me.ButtonSkizzenPfad.Location = New System.Drawing.Point(421, 2)
        Me.ButtonSkizzenPfad.Name = "ButtonSkizzenPfad"
        Me.ButtonSkizzenPfad.Size = New System.Drawing.Size(24, 21)
        Me.ButtonSkizzenPfad.TabIndex = 31
        Me.C1ThemeController1.SetTheme(Me.ButtonSkizzenPfad, "(default)")
        Me.ButtonSkizzenPfad.UseVisualStyleBackColor = True
        '
        'TextBoxSkizzenPfad
        '
        Me.TextBoxSkizzenPfad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSkizzenPfad.Location = New System.Drawing.Point(85, 2)
        Me.TextBoxSkizzenPfad.Name = "TextBoxSkizzenPfad"
        Me.TextBoxSkizzenPfad.ReadOnly = True
        Me.TextBoxSkizzenPfad.Size = New System.Drawing.Size(333, 20)
        Me.TextBoxSkizzenPfad.TabIndex = 3
        Me.C1ThemeController1.SetTheme(Me.TextBoxSkizzenPfad, "(default)")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Dateiname:"
        Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
        '
        'BechFlexTree
        '
        Me.BechFlexTree.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.BechFlexTree.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.BechFlexTree.SolteVikconfigDB = Nothing
        Me.BechFlexTree.SolteViksaveProfileChanges = True
        Me.BechFlexTree.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.BechFlexTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BechFlexTree.DragMode = C1.Win.C1FlexGrid.DragModeEnum.Automatic
        Me.BechFlexTree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BechFlexTree.Images = Nothing
        Me.BechFlexTree.Location = New System.Drawing.Point(3, 3)
        Me.BechFlexTree.Name = "BechFlexTree"
        Me.BechFlexTree.Rows.DefaultSize = 19
        Me.BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.BechFlexTree.ShowCursor = True
        Me.BechFlexTree.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.BechFlexTree.Size = New System.Drawing.Size(683, 408)
        Me.BechFlexTree.StyleInfo = resources.GetString("BechFlexTree.StyleInfo")
        Me.BechFlexTree.TabIndex = 0
        '
        'BechFlexDetail
        '
        Me.BechFlexDetail.SolteVikconfigDB = Nothing
        Me.BechFlexDetail.SolteViksaveProfileChanges = True
        Me.BechFlexDetail.ColumnInfo = resources.GetString("BechFlexDetail.ColumnInfo")
        Me.BechFlexDetail.ContextMenuStrip = Me.ContextMenuStripDetail
        Me.BechFlexDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BechFlexDetail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BechFlexDetail.Images = Nothing
        Me.BechFlexDetail.Location = New System.Drawing.Point(0, 0)
        Me.BechFlexDetail.Name = "BechFlexDetail"
        Me.BechFlexDetail.Rows.DefaultSize = 19
        Me.BechFlexDetail.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.BechFlexDetail.ShowCursor = True
        Me.BechFlexDetail.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.BechFlexDetail.Size = New System.Drawing.Size(455, 209)
        Me.BechFlexDetail.StyleInfo = resources.GetString("BechFlexDetail.StyleInfo")
        Me.BechFlexDetail.TabIndex = 6
        Me.BechFlexDetail.Tree.Column = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(441, 140)
        Me.PictureBox1.SkizzenDatei = Nothing
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'FormElementKatalog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(697, 656)
        Me.Controls.Add(Me.SplitContainerLayout)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormElementKatalog"
        Me.Text = "QuanoLin"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        Me.ContextMenuStripTree.ResumeLayout(False)
        Me.ContextMenuStripDetail.ResumeLayout(False)
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLayout.Panel1.ResumeLayout(False)
        Me.SplitContainerLayout.Panel1.PerformLayout()
        Me.SplitContainerLayout.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLayout.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControlAnsicht.ResumeLayout(False)
        Me.TabPageHierarchie.ResumeLayout(False)
        Me.TabPageDetail.ResumeLayout(False)
        Me.SplitContainerHorizontal.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerHorizontal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerHorizontal.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControlDetail.ResumeLayout(False)
        Me.TabPageDetailElement.ResumeLayout(False)
        Me.TabPageDetailElement.PerformLayout()
        Me.TabPageSubDetail.ResumeLayout(False)
        Me.TabPageSubDetail.PerformLayout()
        Me.TabPagePositionLangtext.ResumeLayout(False)
        Me.TabPagePositionLangtext.PerformLayout()
        CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageSkizze.ResumeLayout(False)
        Me.TabPageSkizze.PerformLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BechFlexTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BechFlexDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
