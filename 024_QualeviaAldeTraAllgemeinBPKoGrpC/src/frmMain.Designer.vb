<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.cboKoGrpName = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnWeiter = New System.Windows.Forms.Button()
        Me.nudKoStrukTiefe = New System.Windows.Forms.NumericUpDown()
        Me.lblKoStrukTiefe = New System.Windows.Forms.Label()
        Me.txtKoGrpBez = New System.Windows.Forms.TextBox()
        Me.lblKoGrpBez = New System.Windows.Forms.Label()
        Me.lblKoGrpName = New System.Windows.Forms.Label()
        Me.GroupBoxGrunddaten = New System.Windows.Forms.GroupBox()
        Me.txtKoGrpSeparator = New System.Windows.Forms.TextBox()
        Me.lblKoGrpSeparator = New System.Windows.Forms.Label()
        Me.btnExcel1 = New System.Windows.Forms.Button()
        Me.chbSystemKGsAnzeigen = New System.Windows.Forms.CheckBox()
        Me.btnLoeschen = New System.Windows.Forms.Button()
        Me.GroupBoxKopierQuelle = New System.Windows.Forms.GroupBox()
        Me.lblOder = New System.Windows.Forms.Label()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.lblBisStufeWert = New System.Windows.Forms.Label()
        Me.lblBisStufe = New System.Windows.Forms.Label()
        Me.lblKGAuswahlHier1 = New System.Windows.Forms.Label()
        Me.btnErweiterteAuswahl = New System.Windows.Forms.Button()
        Me.lblKopierFortschritt = New System.Windows.Forms.Label()
        Me.ProgressBarCopy = New System.Windows.Forms.ProgressBar()
        Me.btnZurueck1 = New System.Windows.Forms.Button()
        Me.btnCancel2 = New System.Windows.Forms.Button()
        Me.btnWeiter2 = New System.Windows.Forms.Button()
        Me.cboKoGrpQuelle = New System.Windows.Forms.ComboBox()
        Me.lblKostengruppenQuelle = New System.Windows.Forms.Label()
        Me.GroupBoxBearbeiteDetails = New System.Windows.Forms.GroupBox()
        Me.btnUebernehmen = New System.Windows.Forms.Button()
        Me.PanelMenu = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSDDBGridAnsicht = New System.Windows.Forms.ToolStripDropDownButton()
        Me.BaumansichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListenansichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSBAnsichtBaumListe = New System.Windows.Forms.ToolStripButton()
        Me.TSDDBHierarchie = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSMI_X = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBZeileReinVor = New System.Windows.Forms.ToolStripButton()
        Me.TSBZeileReinNach = New System.Windows.Forms.ToolStripButton()
        Me.TSBZeileReinAmEnde = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBLegende = New System.Windows.Forms.ToolStripButton()
        Me.btnZurueck2 = New System.Windows.Forms.Button()
        Me.C1FlexGridDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ContextMenuStripFlex = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeerzeilenAmEndeAnfuegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MarkForDeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkForNOTDeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCancel3 = New System.Windows.Forms.Button()
        Me.btnFertigstellen = New System.Windows.Forms.Button()
        Me.imlFlex = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.nudKoStrukTiefe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxGrunddaten.SuspendLayout()
        Me.GroupBoxKopierQuelle.SuspendLayout()
        Me.GroupBoxBearbeiteDetails.SuspendLayout()
        Me.PanelMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.C1FlexGridDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripFlex.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboKoGrpName
        '
        Me.cboKoGrpName.FormattingEnabled = True
        Me.cboKoGrpName.Location = New System.Drawing.Point(139, 22)
        Me.cboKoGrpName.MaxLength = 20
        Me.cboKoGrpName.Name = "cboKoGrpName"
        Me.cboKoGrpName.Size = New System.Drawing.Size(197, 21)
        Me.cboKoGrpName.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(450, 139)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 26)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnWeiter
        '
        Me.btnWeiter.Location = New System.Drawing.Point(342, 139)
        Me.btnWeiter.Name = "btnWeiter"
        Me.btnWeiter.Size = New System.Drawing.Size(102, 26)
        Me.btnWeiter.TabIndex = 6
        Me.btnWeiter.Text = "Weiter >>>"
        Me.btnWeiter.UseVisualStyleBackColor = True
        '
        'nudKoStrukTiefe
        '
        Me.nudKoStrukTiefe.Location = New System.Drawing.Point(500, 77)
        Me.nudKoStrukTiefe.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudKoStrukTiefe.Name = "nudKoStrukTiefe"
        Me.nudKoStrukTiefe.Size = New System.Drawing.Size(51, 20)
        Me.nudKoStrukTiefe.TabIndex = 4
        Me.nudKoStrukTiefe.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblKoStrukTiefe
        '
        Me.lblKoStrukTiefe.AutoSize = True
        Me.lblKoStrukTiefe.Location = New System.Drawing.Point(28, 84)
        Me.lblKoStrukTiefe.Name = "lblKoStrukTiefe"
        Me.lblKoStrukTiefe.Size = New System.Drawing.Size(350, 13)
        Me.lblKoStrukTiefe.TabIndex = 13
        Me.lblKoStrukTiefe.Text = "Strukturtiefe bis zu der die Kostenzeilennummern analysiert werden sollen"
        '
        'txtKoGrpBez
        '
        Me.txtKoGrpBez.Location = New System.Drawing.Point(139, 47)
        Me.txtKoGrpBez.Name = "txtKoGrpBez"
        Me.txtKoGrpBez.Size = New System.Drawing.Size(413, 20)
        Me.txtKoGrpBez.TabIndex = 3
        '
        'lblKoGrpBez
        '
        Me.lblKoGrpBez.AutoSize = True
        Me.lblKoGrpBez.Location = New System.Drawing.Point(28, 50)
        Me.lblKoGrpBez.Name = "lblKoGrpBez"
        Me.lblKoGrpBez.Size = New System.Drawing.Size(69, 13)
        Me.lblKoGrpBez.TabIndex = 11
        Me.lblKoGrpBez.Text = "Bezeichnung"
        '
        'lblKoGrpName
        '
        Me.lblKoGrpName.AutoSize = True
        Me.lblKoGrpName.Location = New System.Drawing.Point(28, 26)
        Me.lblKoGrpName.Name = "lblKoGrpName"
        Me.lblKoGrpName.Size = New System.Drawing.Size(105, 13)
        Me.lblKoGrpName.TabIndex = 10
        Me.lblKoGrpName.Text = "Kostengruppenname"
        '
        'GroupBoxGrunddaten
        '
        Me.GroupBoxGrunddaten.Controls.Add(Me.txtKoGrpSeparator)
        Me.GroupBoxGrunddaten.Controls.Add(Me.lblKoGrpSeparator)
        Me.GroupBoxGrunddaten.Controls.Add(Me.btnExcel1)
        Me.GroupBoxGrunddaten.Controls.Add(Me.chbSystemKGsAnzeigen)
        Me.GroupBoxGrunddaten.Controls.Add(Me.btnLoeschen)
        Me.GroupBoxGrunddaten.Controls.Add(Me.txtKoGrpBez)
        Me.GroupBoxGrunddaten.Controls.Add(Me.cboKoGrpName)
        Me.GroupBoxGrunddaten.Controls.Add(Me.lblKoGrpName)
        Me.GroupBoxGrunddaten.Controls.Add(Me.btnCancel)
        Me.GroupBoxGrunddaten.Controls.Add(Me.lblKoGrpBez)
        Me.GroupBoxGrunddaten.Controls.Add(Me.btnWeiter)
        Me.GroupBoxGrunddaten.Controls.Add(Me.lblKoStrukTiefe)
        Me.GroupBoxGrunddaten.Controls.Add(Me.nudKoStrukTiefe)
        Me.GroupBoxGrunddaten.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxGrunddaten.Name = "GroupBoxGrunddaten"
        Me.GroupBoxGrunddaten.Size = New System.Drawing.Size(570, 181)
        Me.GroupBoxGrunddaten.TabIndex = 18
        Me.GroupBoxGrunddaten.TabStop = False
        Me.GroupBoxGrunddaten.Text = "Grunddaten"
        '
        'txtKoGrpSeparator
        '
        Me.txtKoGrpSeparator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKoGrpSeparator.Location = New System.Drawing.Point(500, 103)
        Me.txtKoGrpSeparator.Name = "txtKoGrpSeparator"
        Me.txtKoGrpSeparator.Size = New System.Drawing.Size(33, 20)
        Me.txtKoGrpSeparator.TabIndex = 20
        '
        'lblKoGrpSeparator
        '
        Me.lblKoGrpSeparator.AutoSize = True
        Me.lblKoGrpSeparator.Location = New System.Drawing.Point(245, 110)
        Me.lblKoGrpSeparator.Name = "lblKoGrpSeparator"
        Me.lblKoGrpSeparator.Size = New System.Drawing.Size(244, 13)
        Me.lblKoGrpSeparator.TabIndex = 19
        Me.lblKoGrpSeparator.Text = "Trennzeichen zwischen den Kostengruppenstufen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblKoGrpSeparator.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnExcel1
        '
        Me.btnExcel1.Location = New System.Drawing.Point(248, 141)
        Me.btnExcel1.Name = "btnExcel1"
        Me.btnExcel1.Size = New System.Drawing.Size(88, 22)
        Me.btnExcel1.TabIndex = 5
        Me.btnExcel1.Text = "Import EXCEL"
        Me.btnExcel1.UseVisualStyleBackColor = True
        '
        'chbSystemKGsAnzeigen
        '
        Me.chbSystemKGsAnzeigen.AutoSize = True
        Me.chbSystemKGsAnzeigen.Location = New System.Drawing.Point(347, 24)
        Me.chbSystemKGsAnzeigen.Name = "chbSystemKGsAnzeigen"
        Me.chbSystemKGsAnzeigen.Size = New System.Drawing.Size(205, 17)
        Me.chbSystemKGsAnzeigen.TabIndex = 2
        Me.chbSystemKGsAnzeigen.Text = "System-KGs zum Bearbeiten anzeigen"
        Me.chbSystemKGsAnzeigen.UseVisualStyleBackColor = True
        '
        'btnLoeschen
        '
        Me.btnLoeschen.Location = New System.Drawing.Point(31, 139)
        Me.btnLoeschen.Name = "btnLoeschen"
        Me.btnLoeschen.Size = New System.Drawing.Size(105, 26)
        Me.btnLoeschen.TabIndex = 18
        Me.btnLoeschen.TabStop = False
        Me.btnLoeschen.Text = "Löschen"
        Me.btnLoeschen.UseVisualStyleBackColor = True
        '
        'GroupBoxKopierQuelle
        '
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblOder)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.btnExcel)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblBisStufeWert)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblBisStufe)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblKGAuswahlHier1)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.btnErweiterteAuswahl)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblKopierFortschritt)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.ProgressBarCopy)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.btnZurueck1)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.btnCancel2)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.btnWeiter2)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.cboKoGrpQuelle)
        Me.GroupBoxKopierQuelle.Controls.Add(Me.lblKostengruppenQuelle)
        Me.GroupBoxKopierQuelle.Location = New System.Drawing.Point(12, 199)
        Me.GroupBoxKopierQuelle.Name = "GroupBoxKopierQuelle"
        Me.GroupBoxKopierQuelle.Size = New System.Drawing.Size(570, 167)
        Me.GroupBoxKopierQuelle.TabIndex = 19
        Me.GroupBoxKopierQuelle.TabStop = False
        Me.GroupBoxKopierQuelle.Text = "Vorhandene Kostengruppe in neue kopieren"
        Me.GroupBoxKopierQuelle.Visible = False
        '
        'lblOder
        '
        Me.lblOder.AutoSize = True
        Me.lblOder.Location = New System.Drawing.Point(427, 26)
        Me.lblOder.Name = "lblOder"
        Me.lblOder.Size = New System.Drawing.Size(28, 13)
        Me.lblOder.TabIndex = 30
        Me.lblOder.Text = "oder"
        '
        'btnExcel
        '
        Me.btnExcel.Location = New System.Drawing.Point(464, 21)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(88, 22)
        Me.btnExcel.TabIndex = 9
        Me.btnExcel.Text = "Import EXCEL"
        Me.btnExcel.UseVisualStyleBackColor = True
        '
        'lblBisStufeWert
        '
        Me.lblBisStufeWert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBisStufeWert.Location = New System.Drawing.Point(515, 53)
        Me.lblBisStufeWert.Name = "lblBisStufeWert"
        Me.lblBisStufeWert.Size = New System.Drawing.Size(36, 22)
        Me.lblBisStufeWert.TabIndex = 28
        Me.lblBisStufeWert.Text = "999"
        '
        'lblBisStufe
        '
        Me.lblBisStufe.AutoSize = True
        Me.lblBisStufe.Location = New System.Drawing.Point(461, 56)
        Me.lblBisStufe.Name = "lblBisStufe"
        Me.lblBisStufe.Size = New System.Drawing.Size(48, 13)
        Me.lblBisStufe.TabIndex = 27
        Me.lblBisStufe.Text = "bis Stufe"
        '
        'lblKGAuswahlHier1
        '
        Me.lblKGAuswahlHier1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKGAuswahlHier1.Location = New System.Drawing.Point(160, 53)
        Me.lblKGAuswahlHier1.Name = "lblKGAuswahlHier1"
        Me.lblKGAuswahlHier1.Size = New System.Drawing.Size(295, 22)
        Me.lblKGAuswahlHier1.TabIndex = 26
        Me.lblKGAuswahlHier1.Text = "ALLE"
        '
        'btnErweiterteAuswahl
        '
        Me.btnErweiterteAuswahl.Location = New System.Drawing.Point(31, 49)
        Me.btnErweiterteAuswahl.Name = "btnErweiterteAuswahl"
        Me.btnErweiterteAuswahl.Size = New System.Drawing.Size(117, 26)
        Me.btnErweiterteAuswahl.TabIndex = 10
        Me.btnErweiterteAuswahl.Text = "KG Auswahl ..."
        Me.btnErweiterteAuswahl.UseVisualStyleBackColor = True
        '
        'lblKopierFortschritt
        '
        Me.lblKopierFortschritt.AutoSize = True
        Me.lblKopierFortschritt.Location = New System.Drawing.Point(28, 89)
        Me.lblKopierFortschritt.Name = "lblKopierFortschritt"
        Me.lblKopierFortschritt.Size = New System.Drawing.Size(80, 13)
        Me.lblKopierFortschritt.TabIndex = 24
        Me.lblKopierFortschritt.Text = "Kopierfortschritt"
        '
        'ProgressBarCopy
        '
        Me.ProgressBarCopy.Location = New System.Drawing.Point(160, 91)
        Me.ProgressBarCopy.Name = "ProgressBarCopy"
        Me.ProgressBarCopy.Size = New System.Drawing.Size(391, 11)
        Me.ProgressBarCopy.Step = 1
        Me.ProgressBarCopy.TabIndex = 23
        '
        'btnZurueck1
        '
        Me.btnZurueck1.Location = New System.Drawing.Point(342, 125)
        Me.btnZurueck1.Name = "btnZurueck1"
        Me.btnZurueck1.Size = New System.Drawing.Size(102, 26)
        Me.btnZurueck1.TabIndex = 11
        Me.btnZurueck1.Text = "<<< Zurück"
        Me.btnZurueck1.UseVisualStyleBackColor = True
        '
        'btnCancel2
        '
        Me.btnCancel2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel2.Location = New System.Drawing.Point(450, 108)
        Me.btnCancel2.Name = "btnCancel2"
        Me.btnCancel2.Size = New System.Drawing.Size(102, 26)
        Me.btnCancel2.TabIndex = 13
        Me.btnCancel2.Text = "&Abbrechen"
        Me.btnCancel2.UseVisualStyleBackColor = True
        Me.btnCancel2.Visible = False
        '
        'btnWeiter2
        '
        Me.btnWeiter2.Location = New System.Drawing.Point(450, 125)
        Me.btnWeiter2.Name = "btnWeiter2"
        Me.btnWeiter2.Size = New System.Drawing.Size(102, 26)
        Me.btnWeiter2.TabIndex = 12
        Me.btnWeiter2.Text = "Weiter >>>"
        Me.btnWeiter2.UseVisualStyleBackColor = True
        '
        'cboKoGrpQuelle
        '
        Me.cboKoGrpQuelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKoGrpQuelle.FormattingEnabled = True
        Me.cboKoGrpQuelle.ItemHeight = 13
        Me.cboKoGrpQuelle.Location = New System.Drawing.Point(160, 23)
        Me.cboKoGrpQuelle.MaxLength = 20
        Me.cboKoGrpQuelle.Name = "cboKoGrpQuelle"
        Me.cboKoGrpQuelle.Size = New System.Drawing.Size(261, 21)
        Me.cboKoGrpQuelle.TabIndex = 19
        '
        'lblKostengruppenQuelle
        '
        Me.lblKostengruppenQuelle.AutoSize = True
        Me.lblKostengruppenQuelle.Location = New System.Drawing.Point(28, 26)
        Me.lblKostengruppenQuelle.Name = "lblKostengruppenQuelle"
        Me.lblKostengruppenQuelle.Size = New System.Drawing.Size(107, 13)
        Me.lblKostengruppenQuelle.TabIndex = 18
        Me.lblKostengruppenQuelle.Text = "Kostengruppenquelle"
        '
        'GroupBoxBearbeiteDetails
        '
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.btnUebernehmen)
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.PanelMenu)
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.btnZurueck2)
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.C1FlexGridDetail)
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.btnCancel3)
        Me.GroupBoxBearbeiteDetails.Controls.Add(Me.btnFertigstellen)
        Me.GroupBoxBearbeiteDetails.Location = New System.Drawing.Point(12, 383)
        Me.GroupBoxBearbeiteDetails.Name = "GroupBoxBearbeiteDetails"
        Me.GroupBoxBearbeiteDetails.Size = New System.Drawing.Size(568, 339)
        Me.GroupBoxBearbeiteDetails.TabIndex = 22
        Me.GroupBoxBearbeiteDetails.TabStop = False
        Me.GroupBoxBearbeiteDetails.Text = "Kostengruppen bearbeiten"
        Me.GroupBoxBearbeiteDetails.Visible = False
        '
        'btnUebernehmen
        '
        Me.btnUebernehmen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUebernehmen.Location = New System.Drawing.Point(234, 297)
        Me.btnUebernehmen.Name = "btnUebernehmen"
        Me.btnUebernehmen.Size = New System.Drawing.Size(102, 26)
        Me.btnUebernehmen.TabIndex = 16
        Me.btnUebernehmen.Text = "Übernehmen"
        Me.btnUebernehmen.UseVisualStyleBackColor = True
        '
        'PanelMenu
        '
        Me.PanelMenu.Controls.Add(Me.ToolStrip1)
        Me.PanelMenu.Location = New System.Drawing.Point(17, 19)
        Me.PanelMenu.Name = "PanelMenu"
        Me.PanelMenu.Size = New System.Drawing.Size(535, 37)
        Me.PanelMenu.TabIndex = 25
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSDDBGridAnsicht, Me.TSBAnsichtBaumListe, Me.TSDDBHierarchie, Me.ToolStripSeparator2, Me.TSBZeileReinVor, Me.TSBZeileReinNach, Me.TSBZeileReinAmEnde, Me.ToolStripSeparator3, Me.TSBLegende})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(535, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSDDBGridAnsicht
        '
        Me.TSDDBGridAnsicht.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBGridAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaumansichtToolStripMenuItem, Me.ListenansichtToolStripMenuItem})
        Me.TSDDBGridAnsicht.Image = CType(resources.GetObject("TSDDBGridAnsicht.Image"), System.Drawing.Image)
        Me.TSDDBGridAnsicht.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBGridAnsicht.Name = "TSDDBGridAnsicht"
        Me.TSDDBGridAnsicht.Size = New System.Drawing.Size(29, 22)
        Me.TSDDBGridAnsicht.Text = "KG Ansicht"
        Me.TSDDBGridAnsicht.ToolTipText = "KG Ansicht (Baum / Liste)"
        Me.TSDDBGridAnsicht.Visible = False
        '
        'BaumansichtToolStripMenuItem
        '
        Me.BaumansichtToolStripMenuItem.Name = "BaumansichtToolStripMenuItem"
        Me.BaumansichtToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.BaumansichtToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.BaumansichtToolStripMenuItem.Text = "Baumansicht"
        '
        'ListenansichtToolStripMenuItem
        '
        Me.ListenansichtToolStripMenuItem.Name = "ListenansichtToolStripMenuItem"
        Me.ListenansichtToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.ListenansichtToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.ListenansichtToolStripMenuItem.Text = "Listenansicht"
        '
        'TSBAnsichtBaumListe
        '
        Me.TSBAnsichtBaumListe.CheckOnClick = True
        Me.TSBAnsichtBaumListe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBAnsichtBaumListe.Image = CType(resources.GetObject("TSBAnsichtBaumListe.Image"), System.Drawing.Image)
        Me.TSBAnsichtBaumListe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBAnsichtBaumListe.Name = "TSBAnsichtBaumListe"
        Me.TSBAnsichtBaumListe.Size = New System.Drawing.Size(23, 22)
        Me.TSBAnsichtBaumListe.Text = "Baum-/Listenansicht"
        Me.TSBAnsichtBaumListe.ToolTipText = "KG Ansicht (Baum / Liste)"
        '
        'TSDDBHierarchie
        '
        Me.TSDDBHierarchie.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDDBHierarchie.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_X})
        Me.TSDDBHierarchie.Image = CType(resources.GetObject("TSDDBHierarchie.Image"), System.Drawing.Image)
        Me.TSDDBHierarchie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDDBHierarchie.Name = "TSDDBHierarchie"
        Me.TSDDBHierarchie.Size = New System.Drawing.Size(29, 22)
        Me.TSDDBHierarchie.Text = "Hirarchien auf-/zuklappen"
        '
        'TSMI_X
        '
        Me.TSMI_X.Name = "TSMI_X"
        Me.TSMI_X.Size = New System.Drawing.Size(195, 22)
        Me.TSMI_X.Text = "wird dynamisch gefüllt"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSBZeileReinVor
        '
        Me.TSBZeileReinVor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBZeileReinVor.Image = CType(resources.GetObject("TSBZeileReinVor.Image"), System.Drawing.Image)
        Me.TSBZeileReinVor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBZeileReinVor.Name = "TSBZeileReinVor"
        Me.TSBZeileReinVor.Size = New System.Drawing.Size(23, 22)
        Me.TSBZeileReinVor.Text = "Zeile einfügen VOR Aktueller Zeile"
        Me.TSBZeileReinVor.ToolTipText = "Zeile einfügen VOR Aktueller Zeile"
        '
        'TSBZeileReinNach
        '
        Me.TSBZeileReinNach.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBZeileReinNach.Image = CType(resources.GetObject("TSBZeileReinNach.Image"), System.Drawing.Image)
        Me.TSBZeileReinNach.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBZeileReinNach.Name = "TSBZeileReinNach"
        Me.TSBZeileReinNach.Size = New System.Drawing.Size(23, 22)
        Me.TSBZeileReinNach.Text = "Zeile einfügen NACH Aktueller Zeile"
        Me.TSBZeileReinNach.ToolTipText = "Zeile einfügen NACH Aktueller Zeile"
        '
        'TSBZeileReinAmEnde
        '
        Me.TSBZeileReinAmEnde.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBZeileReinAmEnde.Image = CType(resources.GetObject("TSBZeileReinAmEnde.Image"), System.Drawing.Image)
        Me.TSBZeileReinAmEnde.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBZeileReinAmEnde.Name = "TSBZeileReinAmEnde"
        Me.TSBZeileReinAmEnde.Size = New System.Drawing.Size(23, 22)
        Me.TSBZeileReinAmEnde.Text = "Zeilen anhängen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TSBLegende
        '
        Me.TSBLegende.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSBLegende.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBLegende.Name = "TSBLegende"
        Me.TSBLegende.Size = New System.Drawing.Size(56, 22)
        Me.TSBLegende.Text = "Legende"
        '
        'btnZurueck2
        '
        Me.btnZurueck2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZurueck2.Location = New System.Drawing.Point(126, 297)
        Me.btnZurueck2.Name = "btnZurueck2"
        Me.btnZurueck2.Size = New System.Drawing.Size(102, 26)
        Me.btnZurueck2.TabIndex = 15
        Me.btnZurueck2.Text = "<<< Zurück"
        Me.btnZurueck2.UseVisualStyleBackColor = True
        '
        'C1FlexGridDetail
        '
        Me.C1FlexGridDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1FlexGridDetail.AutoClipboard = True
        Me.C1FlexGridDetail.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridDetail.ContextMenuStrip = Me.ContextMenuStripFlex
        Me.C1FlexGridDetail.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.C1FlexGridDetail.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.C1FlexGridDetail.Location = New System.Drawing.Point(18, 62)
        Me.C1FlexGridDetail.Name = "C1FlexGridDetail"
        Me.C1FlexGridDetail.Rows.DefaultSize = 17
        Me.C1FlexGridDetail.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.C1FlexGridDetail.Size = New System.Drawing.Size(534, 220)
        Me.C1FlexGridDetail.TabIndex = 14
        '
        'ContextMenuStripFlex
        '
        Me.ContextMenuStripFlex.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem, Me.NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem, Me.LeerzeilenAmEndeAnfuegenToolStripMenuItem, Me.ToolStripSeparator1, Me.MarkForDeleteToolStripMenuItem, Me.MarkForNOTDeleteToolStripMenuItem})
        Me.ContextMenuStripFlex.Name = "ContextMenuStrip1"
        Me.ContextMenuStripFlex.Size = New System.Drawing.Size(301, 120)
        '
        'NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem
        '
        Me.NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem.Name = "NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem"
        Me.NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem.Text = "Neue Zeile vor aktueller Zeile einfügen"
        '
        'NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem
        '
        Me.NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem.Name = "NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem"
        Me.NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem.Text = "Neue Zeile nach aktueller Zeile einfügen"
        '
        'LeerzeilenAmEndeAnfuegenToolStripMenuItem
        '
        Me.LeerzeilenAmEndeAnfuegenToolStripMenuItem.Name = "LeerzeilenAmEndeAnfuegenToolStripMenuItem"
        Me.LeerzeilenAmEndeAnfuegenToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.LeerzeilenAmEndeAnfuegenToolStripMenuItem.Text = "Leerzeilen am Ende anfügen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(297, 6)
        '
        'MarkForDeleteToolStripMenuItem
        '
        Me.MarkForDeleteToolStripMenuItem.Name = "MarkForDeleteToolStripMenuItem"
        Me.MarkForDeleteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Delete), System.Windows.Forms.Keys)
        Me.MarkForDeleteToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.MarkForDeleteToolStripMenuItem.Text = "Zeilen löschen"
        '
        'MarkForNOTDeleteToolStripMenuItem
        '
        Me.MarkForNOTDeleteToolStripMenuItem.Name = "MarkForNOTDeleteToolStripMenuItem"
        Me.MarkForNOTDeleteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Delete), System.Windows.Forms.Keys)
        Me.MarkForNOTDeleteToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.MarkForNOTDeleteToolStripMenuItem.Text = "Zeilen NICHT löschen"
        '
        'btnCancel3
        '
        Me.btnCancel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel3.Location = New System.Drawing.Point(450, 297)
        Me.btnCancel3.Name = "btnCancel3"
        Me.btnCancel3.Size = New System.Drawing.Size(102, 26)
        Me.btnCancel3.TabIndex = 18
        Me.btnCancel3.Text = "&Abbrechen"
        Me.btnCancel3.UseVisualStyleBackColor = True
        Me.btnCancel3.Visible = False
        '
        'btnFertigstellen
        '
        Me.btnFertigstellen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFertigstellen.Location = New System.Drawing.Point(342, 297)
        Me.btnFertigstellen.Name = "btnFertigstellen"
        Me.btnFertigstellen.Size = New System.Drawing.Size(102, 26)
        Me.btnFertigstellen.TabIndex = 17
        Me.btnFertigstellen.Text = "Fertigstellen"
        Me.btnFertigstellen.UseVisualStyleBackColor = True
        '
        'imlFlex
        '
        Me.imlFlex.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlFlex.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlFlex.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(594, 732)
        Me.Controls.Add(Me.GroupBoxKopierQuelle)
        Me.Controls.Add(Me.GroupBoxGrunddaten)
        Me.Controls.Add(Me.GroupBoxBearbeiteDetails)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Kostengruppe bzw. Leistungsbereich anlegen / bearbeiten / löschen"
        CType(Me.nudKoStrukTiefe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxGrunddaten.ResumeLayout(False)
        Me.GroupBoxGrunddaten.PerformLayout()
        Me.GroupBoxKopierQuelle.ResumeLayout(False)
        Me.GroupBoxKopierQuelle.PerformLayout()
        Me.GroupBoxBearbeiteDetails.ResumeLayout(False)
        Me.PanelMenu.ResumeLayout(False)
        Me.PanelMenu.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.C1FlexGridDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripFlex.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboKoGrpName As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnWeiter As System.Windows.Forms.Button
    Friend WithEvents nudKoStrukTiefe As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblKoStrukTiefe As System.Windows.Forms.Label
    Friend WithEvents txtKoGrpBez As System.Windows.Forms.TextBox
    Friend WithEvents lblKoGrpBez As System.Windows.Forms.Label
    Friend WithEvents lblKoGrpName As System.Windows.Forms.Label
    Friend WithEvents GroupBoxGrunddaten As System.Windows.Forms.GroupBox
    Friend WithEvents btnLoeschen As System.Windows.Forms.Button
    Friend WithEvents GroupBoxKopierQuelle As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel2 As System.Windows.Forms.Button
    Friend WithEvents btnWeiter2 As System.Windows.Forms.Button
    Friend WithEvents cboKoGrpQuelle As System.Windows.Forms.ComboBox
    Friend WithEvents lblKostengruppenQuelle As System.Windows.Forms.Label
    Friend WithEvents btnZurueck1 As System.Windows.Forms.Button
    Friend WithEvents ProgressBarCopy As System.Windows.Forms.ProgressBar
    Friend WithEvents lblKopierFortschritt As System.Windows.Forms.Label
    Friend WithEvents GroupBoxBearbeiteDetails As System.Windows.Forms.GroupBox
    Friend WithEvents PanelMenu As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSDDBGridAnsicht As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents BaumansichtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListenansichtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSDDBHierarchie As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSMI_X As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnZurueck2 As System.Windows.Forms.Button
    Friend WithEvents btnCancel3 As System.Windows.Forms.Button
    Friend WithEvents btnFertigstellen As System.Windows.Forms.Button
    Friend WithEvents btnErweiterteAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblBisStufeWert As System.Windows.Forms.Label
    Friend WithEvents lblBisStufe As System.Windows.Forms.Label
    Friend WithEvents lblKGAuswahlHier1 As System.Windows.Forms.Label
    Friend WithEvents imlFlex As System.Windows.Forms.ImageList
    Friend WithEvents chbSystemKGsAnzeigen As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStripFlex As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MarkForDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkForNOTDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnUebernehmen As System.Windows.Forms.Button
    Friend WithEvents LeerzeilenAmEndeAnfuegenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents lblOder As Label
    Friend WithEvents TSBAnsichtBaumListe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSBZeileReinVor As ToolStripButton
    Friend WithEvents TSBZeileReinNach As ToolStripButton
    Friend WithEvents TSBZeileReinAmEnde As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSBLegende As ToolStripButton
    Friend WithEvents btnExcel1 As System.Windows.Forms.Button
    Friend WithEvents lblKoGrpSeparator As System.Windows.Forms.Label
    Private WithEvents C1FlexGridDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtKoGrpSeparator As System.Windows.Forms.TextBox
End Class
