Partial Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProjTree))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TreeAuswahl = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonTakeOk = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NeuToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonNeueHierarchie = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonNeueUnterhierarchie = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLoescheHierarchie = New System.Windows.Forms.ToolStripButton()
        Me.ÖffnenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SpeichernToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DruckenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AusschneidenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.KopierenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.EinfügenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.HilfeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSearch = New System.Windows.Forms.ToolStripButton()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblHutStrukturBez = New System.Windows.Forms.Label()
        Me.btnDelStrukturfilter = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmbProFilter = New System.Windows.Forms.ComboBox()
        Me.btnProFilter = New System.Windows.Forms.Button()
        Me.imlBtnProFilter = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkShowStruktur = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(453, 435)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(89, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(548, 435)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TreeAuswahl
        '
        Me.TreeAuswahl.ImageIndex = 0
        Me.TreeAuswahl.ImageList = Me.ImageList1
        Me.TreeAuswahl.Location = New System.Drawing.Point(450, 38)
        Me.TreeAuswahl.Name = "TreeAuswahl"
        Me.TreeAuswahl.SelectedImageIndex = 0
        Me.TreeAuswahl.ShowNodeToolTips = True
        Me.TreeAuswahl.Size = New System.Drawing.Size(273, 190)
        Me.TreeAuswahl.TabIndex = 7
        Me.TreeAuswahl.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "OpenFolder.png")
        Me.ImageList1.Images.SetKeyName(1, "ClosedFolder.png")
        Me.ImageList1.Images.SetKeyName(2, "FolderGesperrt.png")
        Me.ImageList1.Images.SetKeyName(3, "Buch_auf_blau-16x16.png")
        Me.ImageList1.Images.SetKeyName(4, "tree_pro_closed.bmp")
        Me.ImageList1.Images.SetKeyName(5, "buch_lv_auf.bmp")
        Me.ImageList1.Images.SetKeyName(6, "buch_lv_zu.bmp")
        Me.ImageList1.Images.SetKeyName(7, "buch_lvang_auf.bmp")
        Me.ImageList1.Images.SetKeyName(8, "buch_lvang_zu.gif")
        Me.ImageList1.Images.SetKeyName(9, "buch_lvrp_auf.bmp")
        Me.ImageList1.Images.SetKeyName(10, "buch_lvrp_zu.gif")
        Me.ImageList1.Images.SetKeyName(11, "buch_lvrpsz_auf.bmp")
        Me.ImageList1.Images.SetKeyName(12, "buch_lvrpsz_zu.gif")
        Me.ImageList1.Images.SetKeyName(13, "buch_lvnocalc_auf.bmp")
        Me.ImageList1.Images.SetKeyName(14, "buch_lvnocalc_zu.bmp")
        Me.ImageList1.Images.SetKeyName(15, "rahmen_proj.png")
        Me.ImageList1.Images.SetKeyName(16, "rahmen_vertrag.bmp")
        Me.ImageList1.Images.SetKeyName(17, "rahmen_lv.bmp")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonTakeOk, Me.ToolStripButtonClose, Me.ToolStripSeparator3, Me.NeuToolStripButton, Me.ToolStripSeparator2, Me.ToolStripButtonNeueHierarchie, Me.ToolStripButtonNeueUnterhierarchie, Me.ToolStripButtonLoescheHierarchie, Me.ÖffnenToolStripButton, Me.SpeichernToolStripButton, Me.DruckenToolStripButton, Me.toolStripSeparator6, Me.AusschneidenToolStripButton, Me.KopierenToolStripButton, Me.EinfügenToolStripButton, Me.toolStripSeparator7, Me.HilfeToolStripButton, Me.ToolStripSeparator1, Me.ToolStripButtonSearch})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(667, 54)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonTakeOk
        '
        Me.ToolStripButtonTakeOk.Image = CType(resources.GetObject("ToolStripButtonTakeOk.Image"), System.Drawing.Image)
        Me.ToolStripButtonTakeOk.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonTakeOk.Name = "ToolStripButtonTakeOk"
        Me.ToolStripButtonTakeOk.Size = New System.Drawing.Size(80, 51)
        Me.ToolStripButtonTakeOk.Text = "Übernehmen"
        Me.ToolStripButtonTakeOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonTakeOk.ToolTipText = "Übernehmen und Beenden"
        '
        'ToolStripButtonClose
        '
        Me.ToolStripButtonClose.Image = CType(resources.GetObject("ToolStripButtonClose.Image"), System.Drawing.Image)
        Me.ToolStripButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClose.Name = "ToolStripButtonClose"
        Me.ToolStripButtonClose.Size = New System.Drawing.Size(57, 51)
        Me.ToolStripButtonClose.Text = "Beenden"
        Me.ToolStripButtonClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonClose.ToolTipText = "Beenden"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 54)
        '
        'NeuToolStripButton
        '
        Me.NeuToolStripButton.Image = CType(resources.GetObject("NeuToolStripButton.Image"), System.Drawing.Image)
        Me.NeuToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NeuToolStripButton.Name = "NeuToolStripButton"
        Me.NeuToolStripButton.Size = New System.Drawing.Size(87, 51)
        Me.NeuToolStripButton.Text = "Neues Projekt "
        Me.NeuToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NeuToolStripButton.ToolTipText = "Neues Projekt"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 54)
        '
        'ToolStripButtonNeueHierarchie
        '
        Me.ToolStripButtonNeueHierarchie.Image = CType(resources.GetObject("ToolStripButtonNeueHierarchie.Image"), System.Drawing.Image)
        Me.ToolStripButtonNeueHierarchie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNeueHierarchie.Name = "ToolStripButtonNeueHierarchie"
        Me.ToolStripButtonNeueHierarchie.Size = New System.Drawing.Size(96, 51)
        Me.ToolStripButtonNeueHierarchie.Text = "Neue Hierarchie"
        Me.ToolStripButtonNeueHierarchie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonNeueHierarchie.ToolTipText = "Neue Hierarchie"
        '
        'ToolStripButtonNeueUnterhierarchie
        '
        Me.ToolStripButtonNeueUnterhierarchie.Image = CType(resources.GetObject("ToolStripButtonNeueUnterhierarchie.Image"), System.Drawing.Image)
        Me.ToolStripButtonNeueUnterhierarchie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNeueUnterhierarchie.Name = "ToolStripButtonNeueUnterhierarchie"
        Me.ToolStripButtonNeueUnterhierarchie.Size = New System.Drawing.Size(123, 51)
        Me.ToolStripButtonNeueUnterhierarchie.Text = "Neue Unterhierarchie"
        Me.ToolStripButtonNeueUnterhierarchie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonNeueUnterhierarchie.ToolTipText = "Neue Unterhierarchie"
        '
        'ToolStripButtonLoescheHierarchie
        '
        Me.ToolStripButtonLoescheHierarchie.Image = CType(resources.GetObject("ToolStripButtonLoescheHierarchie.Image"), System.Drawing.Image)
        Me.ToolStripButtonLoescheHierarchie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLoescheHierarchie.Name = "ToolStripButtonLoescheHierarchie"
        Me.ToolStripButtonLoescheHierarchie.Size = New System.Drawing.Size(105, 51)
        Me.ToolStripButtonLoescheHierarchie.Text = "Lösche Hierarchie"
        Me.ToolStripButtonLoescheHierarchie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonLoescheHierarchie.ToolTipText = "Lösche Hierarchie"
        '
        'ÖffnenToolStripButton
        '
        Me.ÖffnenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ÖffnenToolStripButton.Enabled = False
        Me.ÖffnenToolStripButton.Image = CType(resources.GetObject("ÖffnenToolStripButton.Image"), System.Drawing.Image)
        Me.ÖffnenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ÖffnenToolStripButton.Name = "ÖffnenToolStripButton"
        Me.ÖffnenToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.ÖffnenToolStripButton.Text = "Ö&ffnen"
        Me.ÖffnenToolStripButton.Visible = False
        '
        'SpeichernToolStripButton
        '
        Me.SpeichernToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SpeichernToolStripButton.Enabled = False
        Me.SpeichernToolStripButton.Image = CType(resources.GetObject("SpeichernToolStripButton.Image"), System.Drawing.Image)
        Me.SpeichernToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SpeichernToolStripButton.Name = "SpeichernToolStripButton"
        Me.SpeichernToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.SpeichernToolStripButton.Text = "&Speichern"
        Me.SpeichernToolStripButton.Visible = False
        '
        'DruckenToolStripButton
        '
        Me.DruckenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DruckenToolStripButton.Enabled = False
        Me.DruckenToolStripButton.Image = CType(resources.GetObject("DruckenToolStripButton.Image"), System.Drawing.Image)
        Me.DruckenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DruckenToolStripButton.Name = "DruckenToolStripButton"
        Me.DruckenToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.DruckenToolStripButton.Text = "&Drucken"
        Me.DruckenToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DruckenToolStripButton.Visible = False
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(6, 54)
        Me.toolStripSeparator6.Visible = False
        '
        'AusschneidenToolStripButton
        '
        Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AusschneidenToolStripButton.Enabled = False
        Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
        Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
        Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
        Me.AusschneidenToolStripButton.Visible = False
        '
        'KopierenToolStripButton
        '
        Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KopierenToolStripButton.Enabled = False
        Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
        Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
        Me.KopierenToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.KopierenToolStripButton.Text = "&Kopieren"
        Me.KopierenToolStripButton.Visible = False
        '
        'EinfügenToolStripButton
        '
        Me.EinfügenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EinfügenToolStripButton.Enabled = False
        Me.EinfügenToolStripButton.Image = CType(resources.GetObject("EinfügenToolStripButton.Image"), System.Drawing.Image)
        Me.EinfügenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EinfügenToolStripButton.Name = "EinfügenToolStripButton"
        Me.EinfügenToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.EinfügenToolStripButton.Text = "&Einfügen"
        Me.EinfügenToolStripButton.Visible = False
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 54)
        Me.toolStripSeparator7.Visible = False
        '
        'HilfeToolStripButton
        '
        Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HilfeToolStripButton.Enabled = False
        Me.HilfeToolStripButton.Image = CType(resources.GetObject("HilfeToolStripButton.Image"), System.Drawing.Image)
        Me.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
        Me.HilfeToolStripButton.Size = New System.Drawing.Size(36, 51)
        Me.HilfeToolStripButton.Text = "Hi&lfe"
        Me.HilfeToolStripButton.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'ToolStripButtonSearch
        '
        Me.ToolStripButtonSearch.Image = CType(resources.GetObject("ToolStripButtonSearch.Image"), System.Drawing.Image)
        Me.ToolStripButtonSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearch.Name = "ToolStripButtonSearch"
        Me.ToolStripButtonSearch.Size = New System.Drawing.Size(50, 51)
        Me.ToolStripButtonSearch.Text = "Suchen"
        Me.ToolStripButtonSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "tree_aks.bmp")
        Me.ImageList2.Images.SetKeyName(1, "tree_custom.bmp")
        Me.ImageList2.Images.SetKeyName(2, "tree_din06.bmp")
        Me.ImageList2.Images.SetKeyName(3, "tree_din81.bmp")
        Me.ImageList2.Images.SetKeyName(4, "tree_din93.bmp")
        Me.ImageList2.Images.SetKeyName(5, "tree_elemente.png")
        Me.ImageList2.Images.SetKeyName(6, "tree_lb.bmp")
        Me.ImageList2.Images.SetKeyName(7, "treeko1.bmp")
        Me.ImageList2.Images.SetKeyName(8, "treeko2.bmp")
        Me.ImageList2.Images.SetKeyName(9, "treeko3.bmp")
        Me.ImageList2.Images.SetKeyName(10, "treeko4.bmp")
        Me.ImageList2.Images.SetKeyName(11, "treeko5.bmp")
        Me.ImageList2.Images.SetKeyName(12, "treeko6.bmp")
        Me.ImageList2.Images.SetKeyName(13, "treeko7.bmp")
        Me.ImageList2.Images.SetKeyName(14, "treeko8.bmp")
        Me.ImageList2.Images.SetKeyName(15, "treeko9.bmp")
        Me.ImageList2.Images.SetKeyName(16, "treekoa.bmp")
        Me.ImageList2.Images.SetKeyName(17, "treekoph1.bmp")
        Me.ImageList2.Images.SetKeyName(18, "treekoph1a.bmp")
        Me.ImageList2.Images.SetKeyName(19, "treekoph1agewo.bmp")
        Me.ImageList2.Images.SetKeyName(20, "treekoph1gewo.bmp")
        Me.ImageList2.Images.SetKeyName(21, "treekoph2.bmp")
        Me.ImageList2.Images.SetKeyName(22, "treekoph2a.bmp")
        Me.ImageList2.Images.SetKeyName(23, "treekoph2agewo.bmp")
        Me.ImageList2.Images.SetKeyName(24, "treekoph2gewo.bmp")
        Me.ImageList2.Images.SetKeyName(25, "treekoph3.bmp")
        Me.ImageList2.Images.SetKeyName(26, "treekoph3a.bmp")
        Me.ImageList2.Images.SetKeyName(27, "treekoph3agewo.bmp")
        Me.ImageList2.Images.SetKeyName(28, "treekoph3gewo.bmp")
        Me.ImageList2.Images.SetKeyName(29, "treekov.bmp")
        Me.ImageList2.Images.SetKeyName(30, "treekox.bmp")
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 57)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(665, 369)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.lblHutStrukturBez)
        Me.Panel2.Controls.Add(Me.btnDelStrukturfilter)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(659, 21)
        Me.Panel2.TabIndex = 18
        '
        'lblHutStrukturBez
        '
        Me.lblHutStrukturBez.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHutStrukturBez.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHutStrukturBez.Location = New System.Drawing.Point(0, 0)
        Me.lblHutStrukturBez.Name = "lblHutStrukturBez"
        Me.lblHutStrukturBez.Size = New System.Drawing.Size(632, 21)
        Me.lblHutStrukturBez.TabIndex = 16
        Me.lblHutStrukturBez.Text = "Label1"
        Me.lblHutStrukturBez.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDelStrukturfilter
        '
        Me.btnDelStrukturfilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelStrukturfilter.Image = CType(resources.GetObject("btnDelStrukturfilter.Image"), System.Drawing.Image)
        Me.btnDelStrukturfilter.Location = New System.Drawing.Point(638, 0)
        Me.btnDelStrukturfilter.Name = "btnDelStrukturfilter"
        Me.btnDelStrukturfilter.Size = New System.Drawing.Size(21, 21)
        Me.btnDelStrukturfilter.TabIndex = 17
        Me.btnDelStrukturfilter.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmbProFilter)
        Me.Panel1.Controls.Add(Me.btnProFilter)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 345)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(659, 21)
        Me.Panel1.TabIndex = 14
        '
        'cmbProFilter
        '
        Me.cmbProFilter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbProFilter.FormattingEnabled = True
        Me.cmbProFilter.Location = New System.Drawing.Point(0, 0)
        Me.cmbProFilter.Name = "cmbProFilter"
        Me.cmbProFilter.Size = New System.Drawing.Size(632, 21)
        Me.cmbProFilter.TabIndex = 12
        '
        'btnProFilter
        '
        Me.btnProFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProFilter.ImageList = Me.imlBtnProFilter
        Me.btnProFilter.Location = New System.Drawing.Point(638, 0)
        Me.btnProFilter.Name = "btnProFilter"
        Me.btnProFilter.Size = New System.Drawing.Size(21, 21)
        Me.btnProFilter.TabIndex = 13
        Me.btnProFilter.UseVisualStyleBackColor = True
        '
        'imlBtnProFilter
        '
        Me.imlBtnProFilter.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlBtnProFilter.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlBtnProFilter.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.C1FlexGrid1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 30)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(659, 309)
        Me.Panel3.TabIndex = 19
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexGrid1.AllowEditing = False
        Me.C1FlexGrid1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.C1FlexGrid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FlexGrid1.ColumnInfo = "2,0,0,0,0,95,Columns:"
        Me.C1FlexGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexGrid1.ExtendLastCol = True
        Me.C1FlexGrid1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGrid1.Location = New System.Drawing.Point(0, 0)
        Me.C1FlexGrid1.Name = "C1FlexGrid1"
        Me.C1FlexGrid1.Rows.Count = 10
        Me.C1FlexGrid1.Rows.DefaultSize = 19
        Me.C1FlexGrid1.Rows.Fixed = 0
        Me.C1FlexGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexGrid1.ShowCursor = True
        Me.C1FlexGrid1.Size = New System.Drawing.Size(659, 309)
        Me.C1FlexGrid1.TabIndex = 11
        Me.C1FlexGrid1.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf Or C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar
        '
        'chkShowStruktur
        '
        Me.chkShowStruktur.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowStruktur.AutoSize = True
        Me.chkShowStruktur.Location = New System.Drawing.Point(12, 439)
        Me.chkShowStruktur.Name = "chkShowStruktur"
        Me.chkShowStruktur.Size = New System.Drawing.Size(155, 17)
        Me.chkShowStruktur.TabIndex = 12
        Me.chkShowStruktur.Text = "Strukturhierarchie anzeigen"
        Me.chkShowStruktur.UseVisualStyleBackColor = True
        '
        'frmProjTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 468)
        Me.Controls.Add(Me.chkShowStruktur)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TreeAuswahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmProjTree"
        Me.Text = "Form1"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
