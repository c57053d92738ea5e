<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuswahl
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAuswahl))
        Me.FlexAuswahl = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSBOk = New System.Windows.Forms.ToolStripButton()
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBNeu = New System.Windows.Forms.ToolStripButton()
        Me.TSBEdit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSButtonAlle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorAlle = New System.Windows.Forms.ToolStripSeparator()
        Me.TSButton300und400 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator300und400 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLabelHierarchie = New System.Windows.Forms.ToolStripLabel()
        Me.TSTextBoxHierarchie = New System.Windows.Forms.ToolStripTextBox()
        Me.TSLabelBezugsKenngroesse = New System.Windows.Forms.ToolStripLabel()
        Me.TSComboBoxBezugsKenngroesse = New System.Windows.Forms.ToolStripComboBox()
        Me.TSBKGAnsicht = New System.Windows.Forms.ToolStripButton()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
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
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexAuswahl
        '
        Me.FlexAuswahl.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.FlexAuswahl.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexAuswahl.ExtendLastCol = True
        Me.FlexAuswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FlexAuswahl.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.FlexAuswahl.Location = New System.Drawing.Point(12, 62)
        Me.FlexAuswahl.Name = "FlexAuswahl"
        Me.FlexAuswahl.NodeClosedPicture = Nothing
        Me.FlexAuswahl.NodeOpenPicture = Nothing
        Me.FlexAuswahl.OutlineCol = -1
        Me.FlexAuswahl.Size = New System.Drawing.Size(485, 197)
        Me.FlexAuswahl.StyleInfo = resources.GetString("FlexAuswahl.StyleInfo")
        Me.FlexAuswahl.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.FlexAuswahl.TabIndex = 0
        Me.FlexAuswahl.TreeColor = System.Drawing.Color.DarkGray
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(12, 276)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        Me.btnOk.Visible = False
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(108, 276)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Ab&bruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        Me.btnAbbruch.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete, Me.ToolStripSeparator3, Me.TSButtonAlle, Me.ToolStripSeparatorAlle, Me.TSButton300und400, Me.ToolStripSeparator300und400, Me.TSLabelHierarchie, Me.TSTextBoxHierarchie, Me.TSLabelBezugsKenngroesse, Me.TSComboBoxBezugsKenngroesse, Me.TSBKGAnsicht})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(679, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBOk
        '
        Me.TSBOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOk.Image = CType(resources.GetObject("TSBOk.Image"), System.Drawing.Image)
        Me.TSBOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOk.Name = "TSBOk"
        Me.TSBOk.Size = New System.Drawing.Size(23, 22)
        Me.TSBOk.Text = "Ok"
        '
        'TSBCloseApp
        '
        Me.TSBCloseApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCloseApp.Image = CType(resources.GetObject("TSBCloseApp.Image"), System.Drawing.Image)
        Me.TSBCloseApp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCloseApp.Name = "TSBCloseApp"
        Me.TSBCloseApp.Size = New System.Drawing.Size(23, 22)
        Me.TSBCloseApp.Text = "TSBCloseApp"
        Me.TSBCloseApp.ToolTipText = "Anwendung beenden"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSBNeu
        '
        Me.TSBNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBNeu.Image = CType(resources.GetObject("TSBNeu.Image"), System.Drawing.Image)
        Me.TSBNeu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBNeu.Name = "TSBNeu"
        Me.TSBNeu.Size = New System.Drawing.Size(23, 22)
        Me.TSBNeu.Text = "&Neu"
        '
        'TSBEdit
        '
        Me.TSBEdit.CheckOnClick = True
        Me.TSBEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBEdit.Image = CType(resources.GetObject("TSBEdit.Image"), System.Drawing.Image)
        Me.TSBEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBEdit.Name = "TSBEdit"
        Me.TSBEdit.Size = New System.Drawing.Size(23, 22)
        Me.TSBEdit.Text = "&Editiermodus"
        Me.TSBEdit.ToolTipText = "Editiermodus "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBDelete
        '
        Me.TSBDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDelete.Image = CType(resources.GetObject("TSBDelete.Image"), System.Drawing.Image)
        Me.TSBDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDelete.Name = "TSBDelete"
        Me.TSBDelete.Size = New System.Drawing.Size(23, 22)
        Me.TSBDelete.Text = "&Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TSButtonAlle
        '
        Me.TSButtonAlle.CheckOnClick = True
        Me.TSButtonAlle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSButtonAlle.Image = CType(resources.GetObject("TSButtonAlle.Image"), System.Drawing.Image)
        Me.TSButtonAlle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonAlle.Name = "TSButtonAlle"
        Me.TSButtonAlle.Size = New System.Drawing.Size(37, 22)
        Me.TSButtonAlle.Text = "ALLE"
        Me.TSButtonAlle.ToolTipText = "ALLE markieren"
        Me.TSButtonAlle.Visible = False
        '
        'ToolStripSeparatorAlle
        '
        Me.ToolStripSeparatorAlle.Name = "ToolStripSeparatorAlle"
        Me.ToolStripSeparatorAlle.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparatorAlle.Visible = False
        '
        'TSButton300und400
        '
        Me.TSButton300und400.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSButton300und400.Image = CType(resources.GetObject("TSButton300und400.Image"), System.Drawing.Image)
        Me.TSButton300und400.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButton300und400.Name = "TSButton300und400"
        Me.TSButton300und400.Size = New System.Drawing.Size(61, 22)
        Me.TSButton300und400.Text = "300 + 400"
        Me.TSButton300und400.ToolTipText = "300 + 400 Gruppe markieren"
        Me.TSButton300und400.Visible = False
        '
        'ToolStripSeparator300und400
        '
        Me.ToolStripSeparator300und400.Name = "ToolStripSeparator300und400"
        Me.ToolStripSeparator300und400.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator300und400.Visible = False
        '
        'TSLabelHierarchie
        '
        Me.TSLabelHierarchie.Name = "TSLabelHierarchie"
        Me.TSLabelHierarchie.Size = New System.Drawing.Size(87, 22)
        Me.TSLabelHierarchie.Text = "Hierarchiestufe"
        Me.TSLabelHierarchie.Visible = False
        '
        'TSTextBoxHierarchie
        '
        Me.TSTextBoxHierarchie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TSTextBoxHierarchie.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.TSTextBoxHierarchie.Name = "TSTextBoxHierarchie"
        Me.TSTextBoxHierarchie.Size = New System.Drawing.Size(50, 25)
        Me.TSTextBoxHierarchie.Text = "0"
        Me.TSTextBoxHierarchie.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TSTextBoxHierarchie.Visible = False
        '
        'TSLabelBezugsKenngroesse
        '
        Me.TSLabelBezugsKenngroesse.Name = "TSLabelBezugsKenngroesse"
        Me.TSLabelBezugsKenngroesse.Size = New System.Drawing.Size(101, 22)
        Me.TSLabelBezugsKenngroesse.Text = "Bezugskenngröße"
        Me.TSLabelBezugsKenngroesse.Visible = False
        '
        'TSComboBoxBezugsKenngroesse
        '
        Me.TSComboBoxBezugsKenngroesse.Name = "TSComboBoxBezugsKenngroesse"
        Me.TSComboBoxBezugsKenngroesse.Size = New System.Drawing.Size(121, 25)
        Me.TSComboBoxBezugsKenngroesse.Visible = False
        '
        'TSBKGAnsicht
        '
        Me.TSBKGAnsicht.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBKGAnsicht.Image = CType(resources.GetObject("TSBKGAnsicht.Image"), System.Drawing.Image)
        Me.TSBKGAnsicht.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBKGAnsicht.Name = "TSBKGAnsicht"
        Me.TSBKGAnsicht.Size = New System.Drawing.Size(23, 22)
        Me.TSBKGAnsicht.Text = "ToolStripButton1"
        Me.TSBKGAnsicht.ToolTipText = "Ansichtswechsel"
        Me.TSBKGAnsicht.Visible = False
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 301)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(679, 23)
        Me.StatusBar.TabIndex = 5
        Me.StatusBar.Text = "StatusStrip1"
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
        Me.MenuStrip1.Size = New System.Drawing.Size(679, 24)
        Me.MenuStrip1.TabIndex = 6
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
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(162, 6)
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
        'frmAuswahl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 324)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.FlexAuswahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmAuswahl"
        Me.Text = "Form1"
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FlexAuswahl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBNeu As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLabelHierarchie As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSTextBoxHierarchie As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSButtonAlle As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButton300und400 As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents TSLabelBezugsKenngroesse As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSComboBoxBezugsKenngroesse As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparatorAlle As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator300und400 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBKGAnsicht As System.Windows.Forms.ToolStripButton

End Class
