Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.TSMIDummyNeuToolbar.Text = "Wird dynamisch von Projekt-Menue umgehaengt"
        '
        'SpeichernToolStripButton
        '
        Me.SpeichernToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SpeichernToolStripButton.Image = CType(resources.GetObject("SpeichernToolStripButton.Image"), System.Drawing.Image)
        Me.SpeichernToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SpeichernToolStripButton.Name = "SpeichernToolStripButton"
        Me.SpeichernToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SpeichernToolStripButton.Text = "&Speichern"
        Me.SpeichernToolStripButton.ToolTipText = "Speichern Projekt"
        '
        'TSBDelete
        '
        Me.TSBDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDelete.Image = CType(resources.GetObject("TSBDelete.Image"), System.Drawing.Image)
        Me.TSBDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDelete.Name = "TSBDelete"
        Me.TSBDelete.Size = New System.Drawing.Size(23, 22)
        Me.TSBDelete.Text = "Löschen"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'TSBDrucken
        '
        Me.TSBDrucken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDrucken.Image = CType(resources.GetObject("TSBDrucken.Image"), System.Drawing.Image)
        Me.TSBDrucken.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDrucken.Name = "TSBDrucken"
        Me.TSBDrucken.Size = New System.Drawing.Size(23, 22)
        Me.TSBDrucken.Text = "&Drucken"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'AusschneidenToolStripButton
        '
        Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
        Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
        Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
        '
        'KopierenToolStripButton
        '
        Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
        Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
        Me.KopierenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.KopierenToolStripButton.Text = "&Kopieren"
        '
        'EinfuegenToolStripButton
        '
        Me.EinfuegenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EinfuegenToolStripButton.Image = CType(resources.GetObject("EinfuegenToolStripButton.Image"), System.Drawing.Image)
        Me.EinfuegenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EinfuegenToolStripButton.Name = "EinfuegenToolStripButton"
        Me.EinfuegenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.EinfuegenToolStripButton.Text = "&Einfügen"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'TSDDBCollapseGridDetail
        '
        Me.TSDDBCollapseGridDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIProjektebene, Me.TSMILosebene, Me.TSMIBauteilebene, Me.TSMIKostengruppenebene, Me.ToolStripSeparator23, Me.TSMIAllesMitSchaetzwerten})
        Me.TSDDBCollapseGridDetail.Image = CType(resources.GetObject("TSDDBCollapseGridDetail.Image"), System.Drawing.Image)
        Me.TSDDBCollapseGridDetail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBCollapseGridDetail.Name = "TSDDBCollapseGridDetail"
        Me.TSDDBCollapseGridDetail.Size = New System.Drawing.Size(30, 22)
        Me.TSDDBCollapseGridDetail.ToolTipText = "Aufklappen von Hierarchien in der Tabelle"
        '
        'TSMIProjektebene
        '
        Me.TSMIProjektebene.Name = "TSMIProjektebene"
        Me.TSMIProjektebene.Size = New System.Drawing.Size(193, 22)
        Me.TSMIProjektebene.Text = "Projektebene"
        '
        'TSMILosebene
        '
        Me.TSMILosebene.Name = "TSMILosebene"
        Me.TSMILosebene.Size = New System.Drawing.Size(193, 22)
        Me.TSMILosebene.Text = "Losebene"
        '
        'TSMIBauteilebene
        '
        Me.TSMIBauteilebene.Name = "TSMIBauteilebene"
        Me.TSMIBauteilebene.Size = New System.Drawing.Size(193, 22)
        Me.TSMIBauteilebene.Text = "Bauteilebene"
        '
        'TSMIKostengruppenebene
        '
        Me.TSMIKostengruppenebene.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIHierachie1})
        Me.TSMIKostengruppenebene.Name = "TSMIKostengruppenebene"
        Me.TSMIKostengruppenebene.Size = New System.Drawing.Size(193, 22)
        Me.TSMIKostengruppenebene.Text = "Kostengruppenebene"
        '
        'TSMIHierachie1
        '
        Me.TSMIHierachie1.Name = "TSMIHierachie1"
        Me.TSMIHierachie1.Size = New System.Drawing.Size(197, 22)
        Me.TSMIHierachie1.Text = "Wird dynamisch gefüllt"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(190, 6)
        '
        'TSMIAllesMitSchaetzwerten
        '
        Me.TSMIAllesMitSchaetzwerten.Name = "TSMIAllesMitSchaetzwerten"
        Me.TSMIAllesMitSchaetzwerten.Size = New System.Drawing.Size(193, 22)
        Me.TSMIAllesMitSchaetzwerten.Text = "Alles mit Schätzwerten"
        '
        'TSDDBCollapseGridVgl
        '
        Me.TSDDBCollapseGridVgl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBCollapseGridVgl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIProjektebeneVgl, Me.TSMIKostengruppenebeneVgl})
        Me.TSDDBCollapseGridVgl.Image = CType(resources.GetObject("TSDDBCollapseGridVgl.Image"), System.Drawing.Image)
        Me.TSDDBCollapseGridVgl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBCollapseGridVgl.Name = "TSDDBCollapseGridVgl"
        Me.TSDDBCollapseGridVgl.Size = New System.Drawing.Size(30, 22)
        Me.TSDDBCollapseGridVgl.ToolTipText = "Aufklappen von Hierarchien in der Tabelle"
        '
        'TSMIProjektebeneVgl
        '
        Me.TSMIProjektebeneVgl.Name = "TSMIProjektebeneVgl"
        Me.TSMIProjektebeneVgl.Size = New System.Drawing.Size(187, 22)
        Me.TSMIProjektebeneVgl.Text = "Projektebene"
        '
        'TSMIKostengruppenebeneVgl
        '
        Me.TSMIKostengruppenebeneVgl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5})
        Me.TSMIKostengruppenebeneVgl.Name = "TSMIKostengruppenebeneVgl"
        Me.TSMIKostengruppenebeneVgl.Size = New System.Drawing.Size(187, 22)
        Me.TSMIKostengruppenebeneVgl.Text = "Kostengruppenebene"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(197, 22)
        Me.ToolStripMenuItem5.Text = "Wird dynamisch gefüllt"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'TSLPositioniere
        '
        Me.TSLPositioniere.Name = "TSLPositioniere"
        Me.TSLPositioniere.Size = New System.Drawing.Size(84, 22)
        Me.TSLPositioniere.Text = "positioniere zu"
        '
        'TSCBMoveTo
        '
        Me.TSCBMoveTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSCBMoveTo.MaxDropDownItems = 10
        Me.TSCBMoveTo.Name = "TSCBMoveTo"
        Me.TSCBMoveTo.Size = New System.Drawing.Size(150, 25)
        '
        'TSBMoveFirst
        '
        Me.TSBMoveFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveFirst.Image = CType(resources.GetObject("TSBMoveFirst.Image"), System.Drawing.Image)
        Me.TSBMoveFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveFirst.Name = "TSBMoveFirst"
        Me.TSBMoveFirst.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveFirst.Text = "ToolStripButton1"
        Me.TSBMoveFirst.ToolTipText = "Erste"
        '
        'TSBMovePrev
        '
        Me.TSBMovePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMovePrev.Image = CType(resources.GetObject("TSBMovePrev.Image"), System.Drawing.Image)
        Me.TSBMovePrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMovePrev.Name = "TSBMovePrev"
        Me.TSBMovePrev.Size = New System.Drawing.Size(23, 22)
        Me.TSBMovePrev.Text = "ToolStripButton1"
        Me.TSBMovePrev.ToolTipText = "Vorhergehende"
        '
        'TSBMoveNext
        '
        Me.TSBMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveNext.Image = CType(resources.GetObject("TSBMoveNext.Image"), System.Drawing.Image)
        Me.TSBMoveNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveNext.Name = "TSBMoveNext"
        Me.TSBMoveNext.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveNext.Text = "ToolStripButton1"
        Me.TSBMoveNext.ToolTipText = "Nächste"
        '
        'TSBMoveLast
        '
        Me.TSBMoveLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveLast.Image = CType(resources.GetObject("TSBMoveLast.Image"), System.Drawing.Image)
        Me.TSBMoveLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveLast.Name = "TSBMoveLast"
        Me.TSBMoveLast.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveLast.Text = "ToolStripButton1"
        Me.TSBMoveLast.ToolTipText = "Letzte"
        '
        'TSSAnsicht
        '
        Me.TSSAnsicht.Name = "TSSAnsicht"
        Me.TSSAnsicht.Size = New System.Drawing.Size(6, 25)
        '
        'TSDDBAnsicht
        '
        Me.TSDDBAnsicht.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIAnsicht1, Me.TSMIAnsicht2, Me.TSMIAnsicht3, Me.TSMIAnsicht4, Me.TSMIAnsicht5})
        Me.TSDDBAnsicht.Image = CType(resources.GetObject("TSDDBAnsicht.Image"), System.Drawing.Image)
        Me.TSDDBAnsicht.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBAnsicht.Name = "TSDDBAnsicht"
        Me.TSDDBAnsicht.Size = New System.Drawing.Size(30, 22)
        Me.TSDDBAnsicht.Text = "ToolStripDropDownButton1"
        Me.TSDDBAnsicht.ToolTipText = "Ansichten 1..5"
        '
        'TSMIAnsicht1
        '
        Me.TSMIAnsicht1.Name = "TSMIAnsicht1"
        Me.TSMIAnsicht1.Size = New System.Drawing.Size(123, 22)
        Me.TSMIAnsicht1.Text = "Ansicht 1"
        '
        'TSMIAnsicht2
        '
        Me.TSMIAnsicht2.Name = "TSMIAnsicht2"
        Me.TSMIAnsicht2.Size = New System.Drawing.Size(123, 22)
        Me.TSMIAnsicht2.Text = "Ansicht 2"
        '
        'TSMIAnsicht3
        '
        Me.TSMIAnsicht3.Name = "TSMIAnsicht3"
        Me.TSMIAnsicht3.Size = New System.Drawing.Size(123, 22)
        Me.TSMIAnsicht3.Text = "Ansicht 3"
        '
        'TSMIAnsicht4
        '
        Me.TSMIAnsicht4.Name = "TSMIAnsicht4"
        Me.TSMIAnsicht4.Size = New System.Drawing.Size(123, 22)
        Me.TSMIAnsicht4.Text = "Ansicht 4"
        '
        'TSMIAnsicht5
        '
        Me.TSMIAnsicht5.Name = "TSMIAnsicht5"
        Me.TSMIAnsicht5.Size = New System.Drawing.Size(123, 22)
        Me.TSMIAnsicht5.Text = "Ansicht 5"
        '
        'HilfeToolStripButton
        '
        Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HilfeToolStripButton.Image = CType(resources.GetObject("HilfeToolStripButton.Image"), System.Drawing.Image)
        Me.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
        Me.HilfeToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.HilfeToolStripButton.Text = "Hi&lfe"
        Me.HilfeToolStripButton.Visible = False
        '
        'StatusBar
        '
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PBFortschritt, Me.LBAktDetailAnzeige, Me.LBBruttoNetto, Me.LBAktiveSchaetzung, Me.LBPhaseSchaetzung, Me.LBLesestatus, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 679)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(1036, 27)
        Me.StatusBar.TabIndex = 4
        Me.StatusBar.Text = "StatusStrip1"
        Me.C1ThemeController1.SetTheme(Me.StatusBar, "(default)")
        '
        'PBFortschritt
        '
        Me.PBFortschritt.Name = "PBFortschritt"
        Me.PBFortschritt.Size = New System.Drawing.Size(100, 21)
        Me.PBFortschritt.Step = 1
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 23)
        Me.LBAktDetailAnzeige.Text = "LBAktDetailAnz"
        Me.LBAktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBBruttoNetto
        '
        Me.LBBruttoNetto.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBBruttoNetto.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LBBruttoNetto.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBBruttoNetto.Name = "LBBruttoNetto"
        Me.LBBruttoNetto.Size = New System.Drawing.Size(79, 23)
        Me.LBBruttoNetto.Text = "LBBruttoNetto"
        Me.LBBruttoNetto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBAktiveSchaetzung
        '
        Me.LBAktiveSchaetzung.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBAktiveSchaetzung.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktiveSchaetzung.Name = "LBAktiveSchaetzung"
        Me.LBAktiveSchaetzung.Size = New System.Drawing.Size(118, 23)
        Me.LBAktiveSchaetzung.Text = "LBAktiveSchaetzung"
        Me.LBAktiveSchaetzung.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBPhaseSchaetzung
        '
        Me.LBPhaseSchaetzung.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBPhaseSchaetzung.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBPhaseSchaetzung.Name = "LBPhaseSchaetzung"
        Me.LBPhaseSchaetzung.Size = New System.Drawing.Size(116, 23)
        Me.LBPhaseSchaetzung.Text = "LBPhaseSchaetzung"
        Me.LBPhaseSchaetzung.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBLesestatus
        '
        Me.LBLesestatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBLesestatus.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBLesestatus.Name = "LBLesestatus"
        Me.LBLesestatus.Size = New System.Drawing.Size(109, 23)
        Me.LBLesestatus.Text = "*** LESESTATUS ***"
        '
        'LBPosition
        '
        Me.LBPosition.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LBPosition.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBPosition.Name = "LBPosition"
        Me.LBPosition.Size = New System.Drawing.Size(90, 23)
        Me.LBPosition.Text = "*** Position ***"
        '
        'SplitConMain
        '
        Me.SplitConMain.Location = New System.Drawing.Point(0, 211)
        Me.SplitConMain.Name = "SplitConMain"
        Me.SplitConMain.Panel1.Controls.Add(Me.PanelNavBar)
        Me.SplitConMain.Panel2.Controls.Add(Me.SplitConRight)
        Me.SplitConMain.Size = New System.Drawing.Size(1024, 437)
        Me.SplitConMain.SplitterDistance = 101
        Me.SplitConMain.TabIndex = 6
        Me.C1ThemeController1.SetTheme(Me.SplitConMain, "(default)")
        '
        'PanelNavBar
        '
        Me.PanelNavBar.Controls.Add(Me.Button3)
        Me.PanelNavBar.Controls.Add(Me.Button2)
        Me.PanelNavBar.Controls.Add(Me.Button1)
        Me.PanelNavBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNavBar.Location = New System.Drawing.Point(0, 0)
        Me.PanelNavBar.Name = "PanelNavBar"
        Me.PanelNavBar.Size = New System.Drawing.Size(101, 437)
        Me.PanelNavBar.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.PanelNavBar, "(default)")
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(17, 323)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(52, 22)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "AstCopy"
        Me.C1ThemeController1.SetTheme(Me.Button3, "(default)")
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(17, 293)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(52, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Button2"
        Me.C1ThemeController1.SetTheme(Me.Button2, "(default)")
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(17, 265)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(52, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.C1ThemeController1.SetTheme(Me.Button1, "(default)")
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'SplitConRight
        '
        Me.SplitConRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitConRight.Location = New System.Drawing.Point(0, 0)
        Me.SplitConRight.Name = "SplitConRight"
        '
        'SplitConRight.Panel1
        '
        Me.SplitConRight.Panel1.Controls.Add(Me.PanelTree)
        '
        'SplitConRight.Panel2
        '
        Me.SplitConRight.Panel2.Controls.Add(Me.PanelKoVgl)
        Me.SplitConRight.Panel2.Controls.Add(Me.PanelKo)
        Me.SplitConRight.Panel2.Controls.Add(Me.PanelPro)
        Me.SplitConRight.Size = New System.Drawing.Size(919, 437)
        Me.SplitConRight.SplitterDistance = 172
        Me.SplitConRight.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.SplitConRight, "(default)")
        '
        'PanelTree
        '
        Me.PanelTree.AutoSize = True
        Me.PanelTree.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelTree.Controls.Add(Me.TabControlTrees)
        Me.PanelTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTree.Location = New System.Drawing.Point(0, 0)
        Me.PanelTree.Name = "PanelTree"
        Me.PanelTree.Size = New System.Drawing.Size(172, 437)
        Me.PanelTree.TabIndex = 0
        Me.PanelTree.TabStop = True
        Me.C1ThemeController1.SetTheme(Me.PanelTree, "(default)")
        '
        'TabControlTrees
        '
        Me.TabControlTrees.Controls.Add(Me.TabPageProjekte)
        Me.TabControlTrees.Controls.Add(Me.TabPageHierarchie)
        Me.TabControlTrees.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlTrees.Location = New System.Drawing.Point(0, 0)
        Me.TabControlTrees.Name = "TabControlTrees"
        Me.TabControlTrees.SelectedIndex = 0
        Me.TabControlTrees.Size = New System.Drawing.Size(172, 437)
        Me.TabControlTrees.TabIndex = 0
        '
        'TabPageProjekte
        '
        Me.TabPageProjekte.Controls.Add(Me.btnDelStrukturfilter)
        Me.TabPageProjekte.Controls.Add(Me.lblHutStrukturBez)
        Me.TabPageProjekte.Controls.Add(Me.btnCallProjektverwaltung)
        Me.TabPageProjekte.Controls.Add(Me.btnProFilter)
        Me.TabPageProjekte.Controls.Add(Me.cmbProFilter)
        Me.TabPageProjekte.Controls.Add(Me.tvProjekte)
        Me.TabPageProjekte.Location = New System.Drawing.Point(4, 22)
        Me.TabPageProjekte.Name = "TabPageProjekte"
        Me.TabPageProjekte.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageProjekte.Size = New System.Drawing.Size(164, 411)
        Me.TabPageProjekte.TabIndex = 0
        Me.TabPageProjekte.Text = "Projekte"
        Me.C1ThemeController1.SetTheme(Me.TabPageProjekte, "(default)")
        Me.TabPageProjekte.UseVisualStyleBackColor = True
        '
        'btnDelStrukturfilter
        '
        Me.btnDelStrukturfilter.ImageList = Me.imlBtnProFilter
        Me.btnDelStrukturfilter.Location = New System.Drawing.Point(133, 375)
        Me.btnDelStrukturfilter.Name = "btnDelStrukturfilter"
        Me.btnDelStrukturfilter.Size = New System.Drawing.Size(21, 20)
        Me.btnDelStrukturfilter.TabIndex = 15
        Me.C1ThemeController1.SetTheme(Me.btnDelStrukturfilter, "(default)")
        Me.ToolTipAllgemein.SetToolTip(Me.btnDelStrukturfilter, "Strukturfilter ausschalten")
        Me.btnDelStrukturfilter.UseVisualStyleBackColor = True
        '
        'imlBtnProFilter
        '
        Me.imlBtnProFilter.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlBtnProFilter.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlBtnProFilter.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblHutStrukturBez
        '
        Me.lblHutStrukturBez.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHutStrukturBez.Location = New System.Drawing.Point(3, 386)
        Me.lblHutStrukturBez.Name = "lblHutStrukturBez"
        Me.lblHutStrukturBez.Size = New System.Drawing.Size(127, 20)
        Me.lblHutStrukturBez.TabIndex = 14
        Me.lblHutStrukturBez.Text = "Label1"
        Me.lblHutStrukturBez.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.C1ThemeController1.SetTheme(Me.lblHutStrukturBez, "(default)")
        '
        'btnCallProjektverwaltung
        '
        Me.btnCallProjektverwaltung.ImageList = Me.imlBtnProFilter
        Me.btnCallProjektverwaltung.Location = New System.Drawing.Point(133, 386)
        Me.btnCallProjektverwaltung.Name = "btnCallProjektverwaltung"
        Me.btnCallProjektverwaltung.Size = New System.Drawing.Size(21, 20)
        Me.btnCallProjektverwaltung.TabIndex = 13
        Me.C1ThemeController1.SetTheme(Me.btnCallProjektverwaltung, "(default)")
        Me.ToolTipAllgemein.SetToolTip(Me.btnCallProjektverwaltung, "zurück zur Projektorganisation")
        Me.btnCallProjektverwaltung.UseVisualStyleBackColor = True
        '
        'btnProFilter
        '
        Me.btnProFilter.ImageList = Me.imlBtnProFilter
        Me.btnProFilter.Location = New System.Drawing.Point(133, 360)
        Me.btnProFilter.Name = "btnProFilter"
        Me.btnProFilter.Size = New System.Drawing.Size(21, 20)
        Me.btnProFilter.TabIndex = 11
        Me.C1ThemeController1.SetTheme(Me.btnProFilter, "(default)")
        Me.ToolTipAllgemein.SetToolTip(Me.btnProFilter, "Projektfilter")
        Me.btnProFilter.UseVisualStyleBackColor = True
        '
        'cmbProFilter
        '
        Me.cmbProFilter.FormattingEnabled = True
        Me.cmbProFilter.Location = New System.Drawing.Point(3, 361)
        Me.cmbProFilter.Name = "cmbProFilter"
        Me.cmbProFilter.Size = New System.Drawing.Size(127, 21)
        Me.cmbProFilter.TabIndex = 10
        Me.C1ThemeController1.SetTheme(Me.cmbProFilter, "(default)")
        '
        'tvProjekte
        '
        Me.tvProjekte.ContextMenuStrip = Me.ContextMenuTVProjekte
        Me.tvProjekte.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvProjekte.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvProjekte.ImageIndex = 0
        Me.tvProjekte.ImageList = Me.imlTvProjekte
        Me.tvProjekte.ItemHeight = 16
        Me.tvProjekte.LabelEdit = True
        Me.tvProjekte.Location = New System.Drawing.Point(3, 3)
        Me.tvProjekte.Name = "tvProjekte"
        Me.tvProjekte.SelectedImageIndex = 0
        Me.tvProjekte.Size = New System.Drawing.Size(158, 342)
        Me.tvProjekte.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.tvProjekte, "(default)")
        '
        'ContextMenuTVProjekte
        '
        Me.ContextMenuTVProjekte.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.ContextMenuTVProjekte.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuVergleichSchaetzungsauswahl, Me.ToolStripSeparator24, Me.popmnuLetzteSchaetzungKopieren, Me.popmnuSchaetzungKopieren, Me.ToolStripSeparator20, Me.popmnuNeuKostenschaetzung, Me.popmnuSchaetzungAKTIVSetzen, Me.popmnuPhaseZuordnen, Me.ToolStripSeparator37, Me.popmnuVergleichsprojekteHinzufuegen, Me.popmnuVergleichsprojekteEntfernen, Me.ToolStripSeparator25, Me.popmnuSchaetzungKopierenAktive, Me.popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt, Me.popmnuErstelleKorrespondingSchaetzungNachDIN27618, Me.popmnuErstelleKorrespondingSchaetzungNachDIN27606, Me.popmnuErstelleKorrespondingSchaetzungNachLB, Me.popmnuErstelleSchaetzungNachDIN27681, Me.ToolStripSeparator26, Me.popmnuSchaetzungLoeschen, Me.popmnuErstelleVergleichsprojekt, Me.ToolStripSeparator_neuNach, Me.popmnuNeuNachDIN276, Me.popmnuNeuNachLB, Me.popmnuNeuNachEigenerKG, Me.popmnuNeuNachElement})
        Me.ContextMenuTVProjekte.Name = "ContextMenuTVProjekte"
        Me.ContextMenuTVProjekte.Size = New System.Drawing.Size(324, 520)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuTVProjekte, "(default)")
        '
        'popmnuVergleichSchaetzungsauswahl
        '
        Me.popmnuVergleichSchaetzungsauswahl.Name = "popmnuVergleichSchaetzungsauswahl"
        Me.popmnuVergleichSchaetzungsauswahl.Size = New System.Drawing.Size(323, 24)
        Me.popmnuVergleichSchaetzungsauswahl.Text = "Schätzungsauswahl für Vergleichsansicht ..."
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuLetzteSchaetzungKopieren
        '
        Me.popmnuLetzteSchaetzungKopieren.Image = CType(resources.GetObject("popmnuLetzteSchaetzungKopieren.Image"), System.Drawing.Image)
        Me.popmnuLetzteSchaetzungKopieren.Name = "popmnuLetzteSchaetzungKopieren"
        Me.popmnuLetzteSchaetzungKopieren.Size = New System.Drawing.Size(323, 24)
        Me.popmnuLetzteSchaetzungKopieren.Text = "Letzte Schätzung kopieren"
        '
        'popmnuSchaetzungKopieren
        '
        Me.popmnuSchaetzungKopieren.Image = CType(resources.GetObject("popmnuSchaetzungKopieren.Image"), System.Drawing.Image)
        Me.popmnuSchaetzungKopieren.Name = "popmnuSchaetzungKopieren"
        Me.popmnuSchaetzungKopieren.Size = New System.Drawing.Size(323, 24)
        Me.popmnuSchaetzungKopieren.Text = "Schätzung kopieren ..."
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuNeuKostenschaetzung
        '
        Me.popmnuNeuKostenschaetzung.Name = "popmnuNeuKostenschaetzung"
        Me.popmnuNeuKostenschaetzung.Size = New System.Drawing.Size(323, 24)
        Me.popmnuNeuKostenschaetzung.Text = "Neue Schätzung ..."
        '
        'popmnuSchaetzungAKTIVSetzen
        '
        Me.popmnuSchaetzungAKTIVSetzen.Name = "popmnuSchaetzungAKTIVSetzen"
        Me.popmnuSchaetzungAKTIVSetzen.Size = New System.Drawing.Size(323, 24)
        Me.popmnuSchaetzungAKTIVSetzen.Text = "Schätzung AKTIV setzen"
        '
        'popmnuPhaseZuordnen
        '
        Me.popmnuPhaseZuordnen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popmnuWirdZurLaufzeitGefuellt})
        Me.popmnuPhaseZuordnen.Image = CType(resources.GetObject("popmnuPhaseZuordnen.Image"), System.Drawing.Image)
        Me.popmnuPhaseZuordnen.Name = "popmnuPhaseZuordnen"
        Me.popmnuPhaseZuordnen.Size = New System.Drawing.Size(323, 24)
        Me.popmnuPhaseZuordnen.Text = "Phase zuordnen"
        '
        'popmnuWirdZurLaufzeitGefuellt
        '
        Me.popmnuWirdZurLaufzeitGefuellt.Name = "popmnuWirdZurLaufzeitGefuellt"
        Me.popmnuWirdZurLaufzeitGefuellt.Size = New System.Drawing.Size(199, 22)
        Me.popmnuWirdZurLaufzeitGefuellt.Text = "Wird zur Laufzeit gefüllt"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuVergleichsprojekteHinzufuegen
        '
        Me.popmnuVergleichsprojekteHinzufuegen.Image = CType(resources.GetObject("popmnuVergleichsprojekteHinzufuegen.Image"), System.Drawing.Image)
        Me.popmnuVergleichsprojekteHinzufuegen.Name = "popmnuVergleichsprojekteHinzufuegen"
        Me.popmnuVergleichsprojekteHinzufuegen.Size = New System.Drawing.Size(323, 24)
        Me.popmnuVergleichsprojekteHinzufuegen.Text = "Vergleichsprojekte hinzufügen ..."
        '
        'popmnuVergleichsprojekteEntfernen
        '
        Me.popmnuVergleichsprojekteEntfernen.Image = CType(resources.GetObject("popmnuVergleichsprojekteEntfernen.Image"), System.Drawing.Image)
        Me.popmnuVergleichsprojekteEntfernen.Name = "popmnuVergleichsprojekteEntfernen"
        Me.popmnuVergleichsprojekteEntfernen.Size = New System.Drawing.Size(323, 24)
        Me.popmnuVergleichsprojekteEntfernen.Text = "Vergleichsprojekte entfernen ..."
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuSchaetzungKopierenAktive
        '
        Me.popmnuSchaetzungKopierenAktive.Name = "popmnuSchaetzungKopierenAktive"
        Me.popmnuSchaetzungKopierenAktive.Size = New System.Drawing.Size(323, 24)
        Me.popmnuSchaetzungKopierenAktive.Text = "Neue Schätzung / Werte kopieren ..."
        '
        'popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt
        '
        Me.popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Image = CType(resources.GetObject("popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Image"), System.Drawing.Image)
        Me.popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Name = "popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt"
        Me.popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Text = "Erstelle Schätzung nach Freier KG von Projekt ..."
        '
        'popmnuErstelleKorrespondingSchaetzungNachDIN27618
        '
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27618.Image = CType(resources.GetObject("popmnuErstelleKorrespondingSchaetzungNachDIN27618.Image"), System.Drawing.Image)
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27618.Name = "popmnuErstelleKorrespondingSchaetzungNachDIN27618"
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27618.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27618.Text = "Erstelle Schätzung nach DIN 276:2018 ..."
        '
        'popmnuErstelleKorrespondingSchaetzungNachDIN27606
        '
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27606.Image = CType(resources.GetObject("popmnuErstelleKorrespondingSchaetzungNachDIN27606.Image"), System.Drawing.Image)
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27606.Name = "popmnuErstelleKorrespondingSchaetzungNachDIN27606"
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27606.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleKorrespondingSchaetzungNachDIN27606.Text = "Erstelle Schätzung nach DIN 276:2008 ..."
        '
        'popmnuErstelleKorrespondingSchaetzungNachLB
        '
        Me.popmnuErstelleKorrespondingSchaetzungNachLB.Image = CType(resources.GetObject("popmnuErstelleKorrespondingSchaetzungNachLB.Image"), System.Drawing.Image)
        Me.popmnuErstelleKorrespondingSchaetzungNachLB.Name = "popmnuErstelleKorrespondingSchaetzungNachLB"
        Me.popmnuErstelleKorrespondingSchaetzungNachLB.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleKorrespondingSchaetzungNachLB.Text = "Erstelle Schätzung nach LB ..."
        '
        'popmnuErstelleSchaetzungNachDIN27681
        '
        Me.popmnuErstelleSchaetzungNachDIN27681.Image = CType(resources.GetObject("popmnuErstelleSchaetzungNachDIN27681.Image"), System.Drawing.Image)
        Me.popmnuErstelleSchaetzungNachDIN27681.Name = "popmnuErstelleSchaetzungNachDIN27681"
        Me.popmnuErstelleSchaetzungNachDIN27681.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleSchaetzungNachDIN27681.Text = "Erstelle Schätzung nach DIN 276:1981 ..."
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuSchaetzungLoeschen
        '
        Me.popmnuSchaetzungLoeschen.Image = CType(resources.GetObject("popmnuSchaetzungLoeschen.Image"), System.Drawing.Image)
        Me.popmnuSchaetzungLoeschen.Name = "popmnuSchaetzungLoeschen"
        Me.popmnuSchaetzungLoeschen.Size = New System.Drawing.Size(323, 24)
        Me.popmnuSchaetzungLoeschen.Text = "Schätzung Löschen ..."
        '
        'popmnuErstelleVergleichsprojekt
        '
        Me.popmnuErstelleVergleichsprojekt.Image = CType(resources.GetObject("popmnuErstelleVergleichsprojekt.Image"), System.Drawing.Image)
        Me.popmnuErstelleVergleichsprojekt.Name = "popmnuErstelleVergleichsprojekt"
        Me.popmnuErstelleVergleichsprojekt.Size = New System.Drawing.Size(323, 24)
        Me.popmnuErstelleVergleichsprojekt.Text = "Erstelle Vergleichsprojekt ..."
        '
        'ToolStripSeparator_neuNach
        '
        Me.ToolStripSeparator_neuNach.Name = "ToolStripSeparator_neuNach"
        Me.ToolStripSeparator_neuNach.Size = New System.Drawing.Size(320, 6)
        '
        'popmnuNeuNachDIN276
        '
        Me.popmnuNeuNachDIN276.Image = CType(resources.GetObject("popmnuNeuNachDIN276.Image"), System.Drawing.Image)
        Me.popmnuNeuNachDIN276.Name = "popmnuNeuNachDIN276"
        Me.popmnuNeuNachDIN276.Size = New System.Drawing.Size(323, 24)
        Me.popmnuNeuNachDIN276.Text = "neu nach DIN 276:2018 ..."
        Me.popmnuNeuNachDIN276.ToolTipText = "neue Schätzung/Planung nach KG DIN276/08"
        Me.popmnuNeuNachDIN276.Visible = False
        '
        'popmnuNeuNachLB
        '
        Me.popmnuNeuNachLB.Image = CType(resources.GetObject("popmnuNeuNachLB.Image"), System.Drawing.Image)
        Me.popmnuNeuNachLB.Name = "popmnuNeuNachLB"
        Me.popmnuNeuNachLB.Size = New System.Drawing.Size(323, 24)
        Me.popmnuNeuNachLB.Text = "neu nach LB ..."
        Me.popmnuNeuNachLB.ToolTipText = "neue Schätzung/Planung nach Leistungsbereichen"
        Me.popmnuNeuNachLB.Visible = False
        '
        'popmnuNeuNachEigenerKG
        '
        Me.popmnuNeuNachEigenerKG.Image = CType(resources.GetObject("popmnuNeuNachEigenerKG.Image"), System.Drawing.Image)
        Me.popmnuNeuNachEigenerKG.Name = "popmnuNeuNachEigenerKG"
        Me.popmnuNeuNachEigenerKG.Size = New System.Drawing.Size(323, 24)
        Me.popmnuNeuNachEigenerKG.Text = "neu nach eigener KG ..."
        Me.popmnuNeuNachEigenerKG.ToolTipText = "neue Schätzung/Planung nach eigener Kostengruppe"
        Me.popmnuNeuNachEigenerKG.Visible = False
        '
        'popmnuNeuNachElement
        '
        Me.popmnuNeuNachElement.Image = CType(resources.GetObject("popmnuNeuNachElement.Image"), System.Drawing.Image)
        Me.popmnuNeuNachElement.Name = "popmnuNeuNachElement"
        Me.popmnuNeuNachElement.Size = New System.Drawing.Size(323, 24)
        Me.popmnuNeuNachElement.Text = "neu nach Elementen ..."
        Me.popmnuNeuNachElement.ToolTipText = "neue Schätzung/Planung nach Kostenelementen"
        Me.popmnuNeuNachElement.Visible = False
        '
        'TabPageHierarchie
        '
        Me.TabPageHierarchie.Controls.Add(Me.tvHierarchie)
        Me.TabPageHierarchie.Location = New System.Drawing.Point(4, 22)
        Me.TabPageHierarchie.Name = "TabPageHierarchie"
        Me.TabPageHierarchie.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageHierarchie.Size = New System.Drawing.Size(164, 411)
        Me.TabPageHierarchie.TabIndex = 1
        Me.TabPageHierarchie.Text = "Hierarchie"
        Me.C1ThemeController1.SetTheme(Me.TabPageHierarchie, "(default)")
        Me.TabPageHierarchie.UseVisualStyleBackColor = True
        '
        'tvHierarchie
        '
        Me.tvHierarchie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvHierarchie.ImageIndex = 0
        Me.tvHierarchie.ImageList = Me.imlTvHierarchie
        Me.tvHierarchie.Location = New System.Drawing.Point(21, 19)
        Me.tvHierarchie.Name = "tvHierarchie"
        Me.tvHierarchie.SelectedImageIndex = 0
        Me.tvHierarchie.Size = New System.Drawing.Size(69, 108)
        Me.tvHierarchie.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.tvHierarchie, "(default)")
        '
        'imlTvHierarchie
        '
        Me.imlTvHierarchie.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlTvHierarchie.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlTvHierarchie.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'PanelKoVgl
        '
        Me.PanelKoVgl.Controls.Add(Me.lblUeberschriftGridVgl)
        Me.PanelKoVgl.Controls.Add(Me.lblVglSchaetzungMessage)
        Me.PanelKoVgl.Controls.Add(Me.C1FlexGridClassicVgl)
        Me.PanelKoVgl.Location = New System.Drawing.Point(24, 257)
        Me.PanelKoVgl.Name = "PanelKoVgl"
        Me.PanelKoVgl.Size = New System.Drawing.Size(216, 131)
        Me.PanelKoVgl.TabIndex = 10
        Me.C1ThemeController1.SetTheme(Me.PanelKoVgl, "(default)")
        '
        'lblUeberschriftGridVgl
        '
        Me.lblUeberschriftGridVgl.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(89, Byte), Integer))
        Me.lblUeberschriftGridVgl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUeberschriftGridVgl.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUeberschriftGridVgl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUeberschriftGridVgl.ForeColor = System.Drawing.Color.White
        Me.lblUeberschriftGridVgl.Location = New System.Drawing.Point(0, 0)
        Me.lblUeberschriftGridVgl.Name = "lblUeberschriftGridVgl"
        Me.lblUeberschriftGridVgl.Size = New System.Drawing.Size(216, 25)
        Me.lblUeberschriftGridVgl.TabIndex = 6
        Me.lblUeberschriftGridVgl.Text = "Vergleich der Schätzungen"
        Me.lblUeberschriftGridVgl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVglSchaetzungMessage
        '
        Me.lblVglSchaetzungMessage.AutoSize = True
        Me.lblVglSchaetzungMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVglSchaetzungMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVglSchaetzungMessage.Location = New System.Drawing.Point(48, 52)
        Me.lblVglSchaetzungMessage.Name = "lblVglSchaetzungMessage"
        Me.lblVglSchaetzungMessage.Size = New System.Drawing.Size(74, 26)
        Me.lblVglSchaetzungMessage.TabIndex = 5
        Me.lblVglSchaetzungMessage.Text = "Label1"
        Me.C1ThemeController1.SetTheme(Me.lblVglSchaetzungMessage, "(default)")
        '
        'C1FlexGridClassicVgl
        '
        Me.C1FlexGridClassicVgl.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.C1FlexGridClassicVgl.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicVgl.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGridClassicVgl.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.C1FlexGridClassicVgl.ForeColorSel = System.Drawing.SystemColors.ControlLightLight
        Me.C1FlexGridClassicVgl.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicVgl.Location = New System.Drawing.Point(34, 31)
        Me.C1FlexGridClassicVgl.Name = "C1FlexGridClassicVgl"
        Me.C1FlexGridClassicVgl.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicVgl.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicVgl.OutlineCol = -1
        Me.C1FlexGridClassicVgl.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexGridClassicVgl.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.C1FlexGridClassicVgl.Size = New System.Drawing.Size(132, 86)
        Me.C1FlexGridClassicVgl.StyleInfo = resources.GetString("C1FlexGridClassicVgl.StyleInfo")
        Me.C1FlexGridClassicVgl.TabIndex = 2
        Me.C1FlexGridClassicVgl.TreeColor = System.Drawing.Color.DarkGray
        '
        'PanelKo
        '
        Me.PanelKo.Controls.Add(Me.SplitConHorzMain)
        Me.PanelKo.Location = New System.Drawing.Point(252, 22)
        Me.PanelKo.Name = "PanelKo"
        Me.PanelKo.Size = New System.Drawing.Size(455, 348)
        Me.PanelKo.TabIndex = 9
        Me.C1ThemeController1.SetTheme(Me.PanelKo, "(default)")
        '
        'SplitConHorzMain
        '
        Me.SplitConHorzMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitConHorzMain.Location = New System.Drawing.Point(0, 0)
        Me.SplitConHorzMain.Name = "SplitConHorzMain"
        Me.SplitConHorzMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitConHorzMain.Panel1
        '
        Me.SplitConHorzMain.Panel1.Controls.Add(Me.lblUeberschriftGridNachDINNR)
        Me.SplitConHorzMain.Panel1.Controls.Add(Me.C1FlexGridClassicNachDINNR)
        Me.SplitConHorzMain.Panel1.Controls.Add(Me.LblKostenschaetzungName)
        '
        'SplitConHorzMain.Panel2
        '
        Me.SplitConHorzMain.Panel2.Controls.Add(Me.SplitConHorzUnten)
        Me.SplitConHorzMain.Size = New System.Drawing.Size(455, 348)
        Me.SplitConHorzMain.SplitterDistance = 117
        Me.SplitConHorzMain.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.SplitConHorzMain, "(default)")
        '
        'lblUeberschriftGridNachDINNR
        '
        Me.lblUeberschriftGridNachDINNR.AllowDrop = True
        Me.lblUeberschriftGridNachDINNR.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(89, Byte), Integer))
        Me.lblUeberschriftGridNachDINNR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUeberschriftGridNachDINNR.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUeberschriftGridNachDINNR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUeberschriftGridNachDINNR.ForeColor = System.Drawing.Color.White
        Me.lblUeberschriftGridNachDINNR.Location = New System.Drawing.Point(0, 0)
        Me.lblUeberschriftGridNachDINNR.Name = "lblUeberschriftGridNachDINNR"
        Me.lblUeberschriftGridNachDINNR.Size = New System.Drawing.Size(455, 25)
        Me.lblUeberschriftGridNachDINNR.TabIndex = 7
        Me.lblUeberschriftGridNachDINNR.Text = "Vergleich der Schätzungen"
        Me.lblUeberschriftGridNachDINNR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C1FlexGridClassicNachDINNR
        '
        Me.C1FlexGridClassicNachDINNR.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.C1FlexGridClassicNachDINNR.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicNachDINNR.ExtendLastCol = True
        Me.C1FlexGridClassicNachDINNR.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGridClassicNachDINNR.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.C1FlexGridClassicNachDINNR.ForeColorSel = System.Drawing.SystemColors.ControlLightLight
        Me.C1FlexGridClassicNachDINNR.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicNachDINNR.Location = New System.Drawing.Point(91, 47)
        Me.C1FlexGridClassicNachDINNR.Name = "C1FlexGridClassicNachDINNR"
        Me.C1FlexGridClassicNachDINNR.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicNachDINNR.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicNachDINNR.OutlineCol = -1
        Me.C1FlexGridClassicNachDINNR.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexGridClassicNachDINNR.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.C1FlexGridClassicNachDINNR.Size = New System.Drawing.Size(132, 51)
        Me.C1FlexGridClassicNachDINNR.StyleInfo = resources.GetString("C1FlexGridClassicNachDINNR.StyleInfo")
        Me.C1FlexGridClassicNachDINNR.TabIndex = 1
        Me.C1FlexGridClassicNachDINNR.TreeColor = System.Drawing.Color.DarkGray
        '
        'LblKostenschaetzungName
        '
        Me.LblKostenschaetzungName.AutoSize = True
        Me.LblKostenschaetzungName.Location = New System.Drawing.Point(6, 76)
        Me.LblKostenschaetzungName.Name = "LblKostenschaetzungName"
        Me.LblKostenschaetzungName.Size = New System.Drawing.Size(137, 13)
        Me.LblKostenschaetzungName.TabIndex = 0
        Me.LblKostenschaetzungName.Text = "LblKostenschaetzungName"
        Me.C1ThemeController1.SetTheme(Me.LblKostenschaetzungName, "(default)")
        '
        'SplitConHorzUnten
        '
        Me.SplitConHorzUnten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitConHorzUnten.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitConHorzUnten.Location = New System.Drawing.Point(0, 0)
        Me.SplitConHorzUnten.Name = "SplitConHorzUnten"
        Me.SplitConHorzUnten.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitConHorzUnten.Panel1
        '
        Me.SplitConHorzUnten.Panel1.Controls.Add(Me.lblUeberschriftGridDetail)
        Me.SplitConHorzUnten.Panel1.Controls.Add(Me.grpBoxINFOVglPros)
        Me.SplitConHorzUnten.Panel1.Controls.Add(Me.C1FlexGridClassicDetail)
        '
        'SplitConHorzUnten.Panel2
        '
        Me.SplitConHorzUnten.Panel2.Controls.Add(Me.lblUeberschriftGridBudgetBuffer)
        Me.SplitConHorzUnten.Panel2.Controls.Add(Me.C1FlexBudgetPuffer)
        Me.SplitConHorzUnten.Size = New System.Drawing.Size(455, 227)
        Me.SplitConHorzUnten.SplitterDistance = 145
        Me.SplitConHorzUnten.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.SplitConHorzUnten, "(default)")
        '
        'lblUeberschriftGridDetail
        '
        Me.lblUeberschriftGridDetail.AllowDrop = True
        Me.lblUeberschriftGridDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(89, Byte), Integer))
        Me.lblUeberschriftGridDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUeberschriftGridDetail.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUeberschriftGridDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUeberschriftGridDetail.ForeColor = System.Drawing.Color.White
        Me.lblUeberschriftGridDetail.Location = New System.Drawing.Point(0, 0)
        Me.lblUeberschriftGridDetail.Name = "lblUeberschriftGridDetail"
        Me.lblUeberschriftGridDetail.Size = New System.Drawing.Size(455, 25)
        Me.lblUeberschriftGridDetail.TabIndex = 7
        Me.lblUeberschriftGridDetail.Text = "Schätzungen eingeben"
        Me.lblUeberschriftGridDetail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpBoxINFOVglPros
        '
        Me.grpBoxINFOVglPros.Controls.Add(Me.C1FlexGridClassicVglProINFO)
        Me.grpBoxINFOVglPros.Controls.Add(Me.grpBoxPreisVglPros)
        Me.grpBoxINFOVglPros.Location = New System.Drawing.Point(126, 28)
        Me.grpBoxINFOVglPros.Name = "grpBoxINFOVglPros"
        Me.grpBoxINFOVglPros.Size = New System.Drawing.Size(322, 111)
        Me.grpBoxINFOVglPros.TabIndex = 2
        Me.grpBoxINFOVglPros.TabStop = False
        Me.grpBoxINFOVglPros.Text = "INFO Vergleichsprojekte"
        Me.C1ThemeController1.SetTheme(Me.grpBoxINFOVglPros, "(default)")
        '
        'C1FlexGridClassicVglProINFO
        '
        Me.C1FlexGridClassicVglProINFO.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicVglProINFO.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGridClassicVglProINFO.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.C1FlexGridClassicVglProINFO.ForeColorSel = System.Drawing.SystemColors.ControlLightLight
        Me.C1FlexGridClassicVglProINFO.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicVglProINFO.Location = New System.Drawing.Point(288, 19)
        Me.C1FlexGridClassicVglProINFO.Name = "C1FlexGridClassicVglProINFO"
        Me.C1FlexGridClassicVglProINFO.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicVglProINFO.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicVglProINFO.OutlineCol = -1
        Me.C1FlexGridClassicVglProINFO.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.C1FlexGridClassicVglProINFO.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.C1FlexGridClassicVglProINFO.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.C1FlexGridClassicVglProINFO.Size = New System.Drawing.Size(28, 98)
        Me.C1FlexGridClassicVglProINFO.StyleInfo = resources.GetString("C1FlexGridClassicVglProINFO.StyleInfo")
        Me.C1FlexGridClassicVglProINFO.TabIndex = 2
        Me.C1FlexGridClassicVglProINFO.TreeColor = System.Drawing.Color.DarkGray
        '
        'grpBoxPreisVglPros
        '
        Me.grpBoxPreisVglPros.Controls.Add(Me.chkAbCursorPositionUebernehemen)
        Me.grpBoxPreisVglPros.Controls.Add(Me.grpBoxInEPorSchaetzwert)
        Me.grpBoxPreisVglPros.Controls.Add(Me.rabMittelwertpreis)
        Me.grpBoxPreisVglPros.Controls.Add(Me.rabSpaltenpreis)
        Me.grpBoxPreisVglPros.Location = New System.Drawing.Point(10, 21)
        Me.grpBoxPreisVglPros.Name = "grpBoxPreisVglPros"
        Me.grpBoxPreisVglPros.Size = New System.Drawing.Size(335, 102)
        Me.grpBoxPreisVglPros.TabIndex = 0
        Me.grpBoxPreisVglPros.TabStop = False
        Me.C1ThemeController1.SetTheme(Me.grpBoxPreisVglPros, "(default)")
        '
        'chkAbCursorPositionUebernehemen
        '
        Me.chkAbCursorPositionUebernehemen.AutoSize = True
        Me.chkAbCursorPositionUebernehemen.Location = New System.Drawing.Point(120, 42)
        Me.chkAbCursorPositionUebernehemen.Name = "chkAbCursorPositionUebernehemen"
        Me.chkAbCursorPositionUebernehemen.Size = New System.Drawing.Size(169, 17)
        Me.chkAbCursorPositionUebernehemen.TabIndex = 2
        Me.chkAbCursorPositionUebernehemen.Text = "ab Cursorposition übernehmen"
        Me.C1ThemeController1.SetTheme(Me.chkAbCursorPositionUebernehemen, "(default)")
        Me.chkAbCursorPositionUebernehemen.UseVisualStyleBackColor = True
        '
        'grpBoxInEPorSchaetzwert
        '
        Me.grpBoxInEPorSchaetzwert.Controls.Add(Me.rabAlsSchaetzwertUebernehemen)
        Me.grpBoxInEPorSchaetzwert.Controls.Add(Me.rabAlsEPUebernehmen)
        Me.grpBoxInEPorSchaetzwert.Location = New System.Drawing.Point(115, 65)
        Me.grpBoxInEPorSchaetzwert.Name = "grpBoxInEPorSchaetzwert"
        Me.grpBoxInEPorSchaetzwert.Size = New System.Drawing.Size(167, 70)
        Me.grpBoxInEPorSchaetzwert.TabIndex = 1
        Me.grpBoxInEPorSchaetzwert.TabStop = False
        Me.C1ThemeController1.SetTheme(Me.grpBoxInEPorSchaetzwert, "(default)")
        Me.grpBoxInEPorSchaetzwert.Visible = False
        '
        'rabAlsSchaetzwertUebernehemen
        '
        Me.rabAlsSchaetzwertUebernehemen.AutoSize = True
        Me.rabAlsSchaetzwertUebernehemen.Checked = True
        Me.rabAlsSchaetzwertUebernehemen.Location = New System.Drawing.Point(6, 39)
        Me.rabAlsSchaetzwertUebernehemen.Name = "rabAlsSchaetzwertUebernehemen"
        Me.rabAlsSchaetzwertUebernehemen.Size = New System.Drawing.Size(152, 17)
        Me.rabAlsSchaetzwertUebernehemen.TabIndex = 1
        Me.rabAlsSchaetzwertUebernehemen.TabStop = True
        Me.rabAlsSchaetzwertUebernehemen.Text = "In Schätzwert übernehmen"
        Me.C1ThemeController1.SetTheme(Me.rabAlsSchaetzwertUebernehemen, "(default)")
        Me.rabAlsSchaetzwertUebernehemen.UseVisualStyleBackColor = True
        '
        'rabAlsEPUebernehmen
        '
        Me.rabAlsEPUebernehmen.AutoSize = True
        Me.rabAlsEPUebernehmen.Location = New System.Drawing.Point(6, 16)
        Me.rabAlsEPUebernehmen.Name = "rabAlsEPUebernehmen"
        Me.rabAlsEPUebernehmen.Size = New System.Drawing.Size(113, 17)
        Me.rabAlsEPUebernehmen.TabIndex = 0
        Me.rabAlsEPUebernehmen.Text = "In EP übernehmen"
        Me.C1ThemeController1.SetTheme(Me.rabAlsEPUebernehmen, "(default)")
        Me.rabAlsEPUebernehmen.UseVisualStyleBackColor = True
        '
        'rabMittelwertpreis
        '
        Me.rabMittelwertpreis.AutoSize = True
        Me.rabMittelwertpreis.Location = New System.Drawing.Point(15, 57)
        Me.rabMittelwertpreis.Name = "rabMittelwertpreis"
        Me.rabMittelwertpreis.Size = New System.Drawing.Size(92, 17)
        Me.rabMittelwertpreis.TabIndex = 1
        Me.rabMittelwertpreis.Text = "Mittelwertpreis"
        Me.C1ThemeController1.SetTheme(Me.rabMittelwertpreis, "(default)")
        Me.rabMittelwertpreis.UseVisualStyleBackColor = True
        '
        'rabSpaltenpreis
        '
        Me.rabSpaltenpreis.AutoSize = True
        Me.rabSpaltenpreis.Checked = True
        Me.rabSpaltenpreis.Location = New System.Drawing.Point(15, 26)
        Me.rabSpaltenpreis.Name = "rabSpaltenpreis"
        Me.rabSpaltenpreis.Size = New System.Drawing.Size(83, 17)
        Me.rabSpaltenpreis.TabIndex = 0
        Me.rabSpaltenpreis.TabStop = True
        Me.rabSpaltenpreis.Text = "Spaltenpreis"
        Me.C1ThemeController1.SetTheme(Me.rabSpaltenpreis, "(default)")
        Me.rabSpaltenpreis.UseVisualStyleBackColor = True
        '
        'C1FlexGridClassicDetail
        '
        Me.C1FlexGridClassicDetail.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
    End Sub

End Class
