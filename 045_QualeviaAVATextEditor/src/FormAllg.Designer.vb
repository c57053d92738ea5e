<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAllg
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAllg))
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSBOk = New System.Windows.Forms.ToolStripButton
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBNeu = New System.Windows.Forms.ToolStripButton
        Me.TSBEdit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBSearch = New System.Windows.Forms.ToolStripButton
        Me.ToolStripTextBoxSearch = New System.Windows.Forms.ToolStripTextBox
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.AktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel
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
        Me.FlexAuswahl = New Qualevia.AldeTra.Allgemein.SolteVik.SolteVik
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemNeu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBearbeiten = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemLöschen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(427, 306)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(523, 306)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete, Me.ToolStripSeparator3, Me.TSBSearch, Me.ToolStripTextBoxSearch})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(629, 25)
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
        Me.TSBEdit.Text = "&Bearbeiten"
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
        'TSBSearch
        '
        Me.TSBSearch.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSBSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBSearch.Image = CType(resources.GetObject("TSBSearch.Image"), System.Drawing.Image)
        Me.TSBSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBSearch.Name = "TSBSearch"
        Me.TSBSearch.Size = New System.Drawing.Size(23, 22)
        Me.TSBSearch.Text = "ToolStripButton1"
        Me.TSBSearch.ToolTipText = "Suchen"
        '
        'ToolStripTextBoxSearch
        '
        Me.ToolStripTextBoxSearch.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripTextBoxSearch.Name = "ToolStripTextBoxSearch"
        Me.ToolStripTextBoxSearch.Size = New System.Drawing.Size(100, 25)
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktDetailAnzeige})
        Me.StatusBar.Location = New System.Drawing.Point(0, 331)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(629, 23)
        Me.StatusBar.TabIndex = 5
        Me.StatusBar.Text = "StatusStrip1"
        '
        'AktDetailAnzeige
        '
        Me.AktDetailAnzeige.AutoSize = False
        Me.AktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.AktDetailAnzeige.Name = "AktDetailAnzeige"
        Me.AktDetailAnzeige.Size = New System.Drawing.Size(100, 19)
        Me.AktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDateiToolStripMenuItem, Me.mnuBearbeitenToolStripMenuItem, Me.mnuAnsichtToolStripMenuItem, Me.mnuDiensteToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(629, 24)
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
        Me.mnuDruckvorschauToolStripMenuItem.Visible = False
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
        Me.ToolStripSeparator6.Visible = False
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
        Me.mnuDiensteToolStripMenuItem.Visible = False
        '
        'mnuExportierenNachToolStripMenuItem
        '
        Me.mnuExportierenNachToolStripMenuItem.Name = "mnuExportierenNachToolStripMenuItem"
        Me.mnuExportierenNachToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.mnuExportierenNachToolStripMenuItem.Text = "Exportieren nach ..."
        '
        'FlexAuswahl
        '
        Me.FlexAuswahl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlexAuswahl.SolteVikconfigDB = Nothing
        Me.FlexAuswahl.SolteViksaveProfileChanges = True
        Me.FlexAuswahl.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexAuswahl.ContextMenuStrip = Me.ContextMenuStrip1
        Me.FlexAuswahl.ExtendLastCol = True
        Me.FlexAuswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FlexAuswahl.Location = New System.Drawing.Point(12, 52)
        Me.FlexAuswahl.Name = "FlexAuswahl"
        Me.FlexAuswahl.Rows.DefaultSize = 19
        Me.FlexAuswahl.ShowCursor = True
        Me.FlexAuswahl.Size = New System.Drawing.Size(605, 248)
        Me.FlexAuswahl.StyleInfo = resources.GetString("FlexAuswahl.StyleInfo")
        Me.FlexAuswahl.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemNeu, Me.ToolStripMenuItemBearbeiten, Me.ToolStripMenuItemLöschen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(131, 70)
        '
        'ToolStripMenuItemNeu
        '
        Me.ToolStripMenuItemNeu.Name = "ToolStripMenuItemNeu"
        Me.ToolStripMenuItemNeu.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemNeu.Text = "Neu"
        '
        'ToolStripMenuItemBearbeiten
        '
        Me.ToolStripMenuItemBearbeiten.Name = "ToolStripMenuItemBearbeiten"
        Me.ToolStripMenuItemBearbeiten.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemBearbeiten.Text = "Bearbeiten"
        '
        'ToolStripMenuItemLöschen
        '
        Me.ToolStripMenuItemLöschen.Name = "ToolStripMenuItemLöschen"
        Me.ToolStripMenuItemLöschen.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemLöschen.Text = "Löschen"
        '
        'FormAllg
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(629, 354)
        Me.Controls.Add(Me.FlexAuswahl)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FormAllg"
        Me.ShowIcon = False
        Me.Text = "Form1"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBNeu As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents AktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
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
    Friend WithEvents TSBOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemNeu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBearbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLöschen As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents FlexAuswahl As Qualevia.AldeTra.Allgemein.SolteVik.SolteVik
    Friend WithEvents TSBSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTextBoxSearch As System.Windows.Forms.ToolStripTextBox
End Class
