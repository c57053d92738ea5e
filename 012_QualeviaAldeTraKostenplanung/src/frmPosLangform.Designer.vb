<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPosLangform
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPosLangform))
        Me.txtPosNr = New System.Windows.Forms.TextBox()
        Me.lblPosNr = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageWerte = New System.Windows.Forms.TabPage()
        Me.btnDIN18 = New System.Windows.Forms.Button()
        Me.txtDIN18 = New System.Windows.Forms.TextBox()
        Me.lblDIN18 = New System.Windows.Forms.Label()
        Me.txtLBQuelle = New System.Windows.Forms.TextBox()
        Me.lblLBQuelle = New System.Windows.Forms.Label()
        Me.txtStammtextSelektionsNummer = New System.Windows.Forms.TextBox()
        Me.lblStammtextSelektionsNummer = New System.Windows.Forms.Label()
        Me.txtStammtextSchluessel = New System.Windows.Forms.TextBox()
        Me.lblStammtextSchluessel = New System.Windows.Forms.Label()
        Me.btnDINFreiNr = New System.Windows.Forms.Button()
        Me.txtDINFreiNr = New System.Windows.Forms.TextBox()
        Me.lblDINFreiNr = New System.Windows.Forms.Label()
        Me.btnAKSNr = New System.Windows.Forms.Button()
        Me.txtAKSNr = New System.Windows.Forms.TextBox()
        Me.lblAKSNr = New System.Windows.Forms.Label()
        Me.btnDIN06 = New System.Windows.Forms.Button()
        Me.txtDIN06 = New System.Windows.Forms.TextBox()
        Me.lblDIN06 = New System.Windows.Forms.Label()
        Me.btnDIN93 = New System.Windows.Forms.Button()
        Me.txtDIN93 = New System.Windows.Forms.TextBox()
        Me.lblDIN93 = New System.Windows.Forms.Label()
        Me.btnDIN81 = New System.Windows.Forms.Button()
        Me.txtDIN81 = New System.Windows.Forms.TextBox()
        Me.lblDIN81 = New System.Windows.Forms.Label()
        Me.btnLBNr = New System.Windows.Forms.Button()
        Me.txtLBNr = New System.Windows.Forms.TextBox()
        Me.lblLBNr = New System.Windows.Forms.Label()
        Me.txtPreis = New System.Windows.Forms.TextBox()
        Me.lblPreis = New System.Windows.Forms.Label()
        Me.btnMenge = New System.Windows.Forms.Button()
        Me.chkMengeKZ = New System.Windows.Forms.CheckBox()
        Me.txtMenge = New System.Windows.Forms.TextBox()
        Me.lblMenge = New System.Windows.Forms.Label()
        Me.btnDimension = New System.Windows.Forms.Button()
        Me.txtDimension = New System.Windows.Forms.TextBox()
        Me.lblDimension = New System.Windows.Forms.Label()
        Me.GroupBoxTexte = New System.Windows.Forms.GroupBox()
        Me.btnKTausLT = New System.Windows.Forms.Button()
        Me.btnSTLB = New System.Windows.Forms.Button()
        Me.btnSTLBBau = New System.Windows.Forms.Button()
        Me.Axbp_HE1 = New AxbpHE.Axbp_HE()
        Me.txtTextQuellenHistory = New System.Windows.Forms.TextBox()
        Me.lblLangtext = New System.Windows.Forms.Label()
        Me.txtKurztext = New System.Windows.Forms.TextBox()
        Me.lblKurztext = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.TSBOkUpd = New System.Windows.Forms.ToolStripButton()
        Me.TSBOkNew = New System.Windows.Forms.ToolStripButton()
        Me.TSBOkCloseUpd = New System.Windows.Forms.ToolStripButton()
        Me.TSBOkCloseNew = New System.Windows.Forms.ToolStripButton()
        Me.TSBClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.AusschneidenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.KopierenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.EinfügenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLGeheZuPosition = New System.Windows.Forms.ToolStripLabel()
        Me.TSBMovePrev = New System.Windows.Forms.ToolStripButton()
        Me.TSBMoveNext = New System.Windows.Forms.ToolStripButton()
        Me.chkShowTextQuellenHistoryXML = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.LBGeheZuPosition = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBMovePrev = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBMoveNext = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBSep1_Blanks = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControl1.SuspendLayout()
        Me.TabPageWerte.SuspendLayout()
        Me.GroupBoxTexte.SuspendLayout()
        CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPosNr
        '
        Me.txtPosNr.Enabled = False
        Me.txtPosNr.Location = New System.Drawing.Point(58, 41)
        Me.txtPosNr.Name = "txtPosNr"
        Me.txtPosNr.Size = New System.Drawing.Size(103, 20)
        Me.txtPosNr.TabIndex = 1
        '
        'lblPosNr
        '
        Me.lblPosNr.AutoSize = True
        Me.lblPosNr.Location = New System.Drawing.Point(13, 44)
        Me.lblPosNr.Name = "lblPosNr"
        Me.lblPosNr.Size = New System.Drawing.Size(39, 13)
        Me.lblPosNr.TabIndex = 2
        Me.lblPosNr.Text = "PosNr."
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageWerte)
        Me.TabControl1.Location = New System.Drawing.Point(12, 75)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(290, 433)
        Me.TabControl1.TabIndex = 3
        '
        'TabPageWerte
        '
        Me.TabPageWerte.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageWerte.Controls.Add(Me.btnDIN18)
        Me.TabPageWerte.Controls.Add(Me.txtDIN18)
        Me.TabPageWerte.Controls.Add(Me.lblDIN18)
        Me.TabPageWerte.Controls.Add(Me.txtLBQuelle)
        Me.TabPageWerte.Controls.Add(Me.lblLBQuelle)
        Me.TabPageWerte.Controls.Add(Me.txtStammtextSelektionsNummer)
        Me.TabPageWerte.Controls.Add(Me.lblStammtextSelektionsNummer)
        Me.TabPageWerte.Controls.Add(Me.txtStammtextSchluessel)
        Me.TabPageWerte.Controls.Add(Me.lblStammtextSchluessel)
        Me.TabPageWerte.Controls.Add(Me.btnDINFreiNr)
        Me.TabPageWerte.Controls.Add(Me.txtDINFreiNr)
        Me.TabPageWerte.Controls.Add(Me.lblDINFreiNr)
        Me.TabPageWerte.Controls.Add(Me.btnAKSNr)
        Me.TabPageWerte.Controls.Add(Me.txtAKSNr)
        Me.TabPageWerte.Controls.Add(Me.lblAKSNr)
        Me.TabPageWerte.Controls.Add(Me.btnDIN06)
        Me.TabPageWerte.Controls.Add(Me.txtDIN06)
        Me.TabPageWerte.Controls.Add(Me.lblDIN06)
        Me.TabPageWerte.Controls.Add(Me.btnDIN93)
        Me.TabPageWerte.Controls.Add(Me.txtDIN93)
        Me.TabPageWerte.Controls.Add(Me.lblDIN93)
        Me.TabPageWerte.Controls.Add(Me.btnDIN81)
        Me.TabPageWerte.Controls.Add(Me.txtDIN81)
        Me.TabPageWerte.Controls.Add(Me.lblDIN81)
        Me.TabPageWerte.Controls.Add(Me.btnLBNr)
        Me.TabPageWerte.Controls.Add(Me.txtLBNr)
        Me.TabPageWerte.Controls.Add(Me.lblLBNr)
        Me.TabPageWerte.Controls.Add(Me.txtPreis)
        Me.TabPageWerte.Controls.Add(Me.lblPreis)
        Me.TabPageWerte.Controls.Add(Me.btnMenge)
        Me.TabPageWerte.Controls.Add(Me.chkMengeKZ)
        Me.TabPageWerte.Controls.Add(Me.txtMenge)
        Me.TabPageWerte.Controls.Add(Me.lblMenge)
        Me.TabPageWerte.Controls.Add(Me.btnDimension)
        Me.TabPageWerte.Controls.Add(Me.txtDimension)
        Me.TabPageWerte.Controls.Add(Me.lblDimension)
        Me.TabPageWerte.Location = New System.Drawing.Point(4, 22)
        Me.TabPageWerte.Name = "TabPageWerte"
        Me.TabPageWerte.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageWerte.Size = New System.Drawing.Size(282, 407)
        Me.TabPageWerte.TabIndex = 0
        Me.TabPageWerte.Text = "Werte"
        '
        'btnDIN18
        '
        Me.btnDIN18.Location = New System.Drawing.Point(226, 241)
        Me.btnDIN18.Name = "btnDIN18"
        Me.btnDIN18.Size = New System.Drawing.Size(24, 20)
        Me.btnDIN18.TabIndex = 44
        Me.btnDIN18.TabStop = False
        Me.btnDIN18.Text = "..."
        Me.btnDIN18.UseVisualStyleBackColor = True
        '
        'txtDIN18
        '
        Me.txtDIN18.Location = New System.Drawing.Point(107, 241)
        Me.txtDIN18.MaxLength = 50
        Me.txtDIN18.Name = "txtDIN18"
        Me.txtDIN18.Size = New System.Drawing.Size(113, 20)
        Me.txtDIN18.TabIndex = 43
        '
        'lblDIN18
        '
        Me.lblDIN18.AutoSize = True
        Me.lblDIN18.Location = New System.Drawing.Point(15, 244)
        Me.lblDIN18.Name = "lblDIN18"
        Me.lblDIN18.Size = New System.Drawing.Size(74, 13)
        Me.lblDIN18.TabIndex = 42
        Me.lblDIN18.Text = "DIN 276:2018"
        '
        'txtLBQuelle
        '
        Me.txtLBQuelle.Enabled = False
        Me.txtLBQuelle.Location = New System.Drawing.Point(107, 324)
        Me.txtLBQuelle.MaxLength = 50
        Me.txtLBQuelle.Name = "txtLBQuelle"
        Me.txtLBQuelle.Size = New System.Drawing.Size(143, 20)
        Me.txtLBQuelle.TabIndex = 41
        '
        'lblLBQuelle
        '
        Me.lblLBQuelle.AutoSize = True
        Me.lblLBQuelle.Location = New System.Drawing.Point(15, 327)
        Me.lblLBQuelle.Name = "lblLBQuelle"
        Me.lblLBQuelle.Size = New System.Drawing.Size(53, 13)
        Me.lblLBQuelle.TabIndex = 40
        Me.lblLBQuelle.Text = "LB-Quelle"
        '
        'txtStammtextSelektionsNummer
        '
        Me.txtStammtextSelektionsNummer.Enabled = False
        Me.txtStammtextSelektionsNummer.Location = New System.Drawing.Point(107, 349)
        Me.txtStammtextSelektionsNummer.MaxLength = 50
        Me.txtStammtextSelektionsNummer.Name = "txtStammtextSelektionsNummer"
        Me.txtStammtextSelektionsNummer.Size = New System.Drawing.Size(143, 20)
        Me.txtStammtextSelektionsNummer.TabIndex = 39
        '
        'lblStammtextSelektionsNummer
        '
        Me.lblStammtextSelektionsNummer.AutoSize = True
        Me.lblStammtextSelektionsNummer.Location = New System.Drawing.Point(15, 352)
        Me.lblStammtextSelektionsNummer.Name = "lblStammtextSelektionsNummer"
        Me.lblStammtextSelektionsNummer.Size = New System.Drawing.Size(36, 13)
        Me.lblStammtextSelektionsNummer.TabIndex = 38
        Me.lblStammtextSelektionsNummer.Text = "SelNr."
        '
        'txtStammtextSchluessel
        '
        Me.txtStammtextSchluessel.Enabled = False
        Me.txtStammtextSchluessel.Location = New System.Drawing.Point(107, 375)
        Me.txtStammtextSchluessel.MaxLength = 50
        Me.txtStammtextSchluessel.Name = "txtStammtextSchluessel"
        Me.txtStammtextSchluessel.Size = New System.Drawing.Size(143, 20)
        Me.txtStammtextSchluessel.TabIndex = 37
        '
        'lblStammtextSchluessel
        '
        Me.lblStammtextSchluessel.AutoSize = True
        Me.lblStammtextSchluessel.Location = New System.Drawing.Point(15, 378)
        Me.lblStammtextSchluessel.Name = "lblStammtextSchluessel"
        Me.lblStammtextSchluessel.Size = New System.Drawing.Size(52, 13)
        Me.lblStammtextSchluessel.TabIndex = 36
        Me.lblStammtextSchluessel.Text = "Schlüssel"
        '
        'btnDINFreiNr
        '
        Me.btnDINFreiNr.Location = New System.Drawing.Point(226, 298)
        Me.btnDINFreiNr.Name = "btnDINFreiNr"
        Me.btnDINFreiNr.Size = New System.Drawing.Size(24, 20)
        Me.btnDINFreiNr.TabIndex = 35
        Me.btnDINFreiNr.TabStop = False
        Me.btnDINFreiNr.Text = "..."
        Me.btnDINFreiNr.UseVisualStyleBackColor = True
        '
        'txtDINFreiNr
        '
        Me.txtDINFreiNr.Location = New System.Drawing.Point(107, 298)
        Me.txtDINFreiNr.MaxLength = 50
        Me.txtDINFreiNr.Name = "txtDINFreiNr"
        Me.txtDINFreiNr.Size = New System.Drawing.Size(113, 20)
        Me.txtDINFreiNr.TabIndex = 34
        '
        'lblDINFreiNr
        '
        Me.lblDINFreiNr.AutoSize = True
        Me.lblDINFreiNr.Location = New System.Drawing.Point(15, 301)
        Me.lblDINFreiNr.Name = "lblDINFreiNr"
        Me.lblDINFreiNr.Size = New System.Drawing.Size(48, 13)
        Me.lblDINFreiNr.TabIndex = 33
        Me.lblDINFreiNr.Text = "Freie KG"
        '
        'btnAKSNr
        '
        Me.btnAKSNr.Location = New System.Drawing.Point(226, 270)
        Me.btnAKSNr.Name = "btnAKSNr"
        Me.btnAKSNr.Size = New System.Drawing.Size(24, 20)
        Me.btnAKSNr.TabIndex = 32
        Me.btnAKSNr.TabStop = False
        Me.btnAKSNr.Text = "..."
        Me.btnAKSNr.UseVisualStyleBackColor = True
        '
        'txtAKSNr
        '
        Me.txtAKSNr.Location = New System.Drawing.Point(107, 270)
        Me.txtAKSNr.MaxLength = 50
        Me.txtAKSNr.Name = "txtAKSNr"
        Me.txtAKSNr.Size = New System.Drawing.Size(113, 20)
        Me.txtAKSNr.TabIndex = 31
        '
        'lblAKSNr
        '
        Me.lblAKSNr.AutoSize = True
        Me.lblAKSNr.Location = New System.Drawing.Point(15, 273)
        Me.lblAKSNr.Name = "lblAKSNr"
        Me.lblAKSNr.Size = New System.Drawing.Size(45, 13)
        Me.lblAKSNr.TabIndex = 30
        Me.lblAKSNr.Text = "AKS-Nr."
        '
        'btnDIN06
        '
        Me.btnDIN06.Location = New System.Drawing.Point(226, 215)
        Me.btnDIN06.Name = "btnDIN06"
        Me.btnDIN06.Size = New System.Drawing.Size(24, 20)
        Me.btnDIN06.TabIndex = 29
        Me.btnDIN06.TabStop = False
        Me.btnDIN06.Text = "..."
        Me.btnDIN06.UseVisualStyleBackColor = True
        '
        'txtDIN06
        '
        Me.txtDIN06.Location = New System.Drawing.Point(107, 215)
        Me.txtDIN06.MaxLength = 50
        Me.txtDIN06.Name = "txtDIN06"
        Me.txtDIN06.Size = New System.Drawing.Size(113, 20)
        Me.txtDIN06.TabIndex = 28
        '
        'lblDIN06
        '
        Me.lblDIN06.AutoSize = True
        Me.lblDIN06.Location = New System.Drawing.Point(15, 218)
        Me.lblDIN06.Name = "lblDIN06"
        Me.lblDIN06.Size = New System.Drawing.Size(74, 13)
        Me.lblDIN06.TabIndex = 27
        Me.lblDIN06.Text = "DIN 276:2008"
        '
        'btnDIN93
        '
        Me.btnDIN93.Location = New System.Drawing.Point(226, 189)
        Me.btnDIN93.Name = "btnDIN93"
        Me.btnDIN93.Size = New System.Drawing.Size(24, 20)
        Me.btnDIN93.TabIndex = 26
        Me.btnDIN93.TabStop = False
        Me.btnDIN93.Text = "..."
        Me.btnDIN93.UseVisualStyleBackColor = True
        '
        'txtDIN93
        '
        Me.txtDIN93.Location = New System.Drawing.Point(107, 189)
        Me.txtDIN93.MaxLength = 50
        Me.txtDIN93.Name = "txtDIN93"
        Me.txtDIN93.Size = New System.Drawing.Size(113, 20)
        Me.txtDIN93.TabIndex = 25
        '
        'lblDIN93
        '
        Me.lblDIN93.AutoSize = True
        Me.lblDIN93.Location = New System.Drawing.Point(15, 192)
        Me.lblDIN93.Name = "lblDIN93"
        Me.lblDIN93.Size = New System.Drawing.Size(74, 13)
        Me.lblDIN93.TabIndex = 24
        Me.lblDIN93.Text = "DIN 276:1993"
        '
        'btnDIN81
        '
        Me.btnDIN81.Location = New System.Drawing.Point(226, 163)
        Me.btnDIN81.Name = "btnDIN81"
        Me.btnDIN81.Size = New System.Drawing.Size(24, 20)
        Me.btnDIN81.TabIndex = 23
        Me.btnDIN81.TabStop = False
        Me.btnDIN81.Text = "..."
        Me.btnDIN81.UseVisualStyleBackColor = True
        '
        'txtDIN81
        '
        Me.txtDIN81.Location = New System.Drawing.Point(107, 163)
        Me.txtDIN81.MaxLength = 50
        Me.txtDIN81.Name = "txtDIN81"
        Me.txtDIN81.Size = New System.Drawing.Size(113, 20)
        Me.txtDIN81.TabIndex = 22
        '
        'lblDIN81
        '
        Me.lblDIN81.AutoSize = True
        Me.lblDIN81.Location = New System.Drawing.Point(15, 166)
        Me.lblDIN81.Name = "lblDIN81"
        Me.lblDIN81.Size = New System.Drawing.Size(74, 13)
        Me.lblDIN81.TabIndex = 21
        Me.lblDIN81.Text = "DIN 276:1981"
        '
        'btnLBNr
        '
        Me.btnLBNr.Location = New System.Drawing.Point(226, 134)
        Me.btnLBNr.Name = "btnLBNr"
        Me.btnLBNr.Size = New System.Drawing.Size(24, 20)
        Me.btnLBNr.TabIndex = 20
        Me.btnLBNr.TabStop = False
        Me.btnLBNr.Text = "..."
        Me.btnLBNr.UseVisualStyleBackColor = True
        '
        'txtLBNr
        '
        Me.txtLBNr.Location = New System.Drawing.Point(107, 134)
        Me.txtLBNr.MaxLength = 50
        Me.txtLBNr.Name = "txtLBNr"
        Me.txtLBNr.Size = New System.Drawing.Size(113, 20)
        Me.txtLBNr.TabIndex = 19
        '
        'lblLBNr
        '
        Me.lblLBNr.AutoSize = True
        Me.lblLBNr.Location = New System.Drawing.Point(15, 137)
        Me.lblLBNr.Name = "lblLBNr"
        Me.lblLBNr.Size = New System.Drawing.Size(37, 13)
        Me.lblLBNr.TabIndex = 18
        Me.lblLBNr.Text = "LB-Nr."
        '
        'txtPreis
        '
        Me.txtPreis.Location = New System.Drawing.Point(107, 82)
        Me.txtPreis.Name = "txtPreis"
        Me.txtPreis.Size = New System.Drawing.Size(113, 20)
        Me.txtPreis.TabIndex = 17
        Me.txtPreis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPreis
        '
        Me.lblPreis.AutoSize = True
        Me.lblPreis.Location = New System.Drawing.Point(15, 85)
        Me.lblPreis.Name = "lblPreis"
        Me.lblPreis.Size = New System.Drawing.Size(30, 13)
        Me.lblPreis.TabIndex = 16
        Me.lblPreis.Text = "Preis"
        '
        'btnMenge
        '
        Me.btnMenge.Location = New System.Drawing.Point(228, 55)
        Me.btnMenge.Name = "btnMenge"
        Me.btnMenge.Size = New System.Drawing.Size(24, 20)
        Me.btnMenge.TabIndex = 15
        Me.btnMenge.TabStop = False
        Me.btnMenge.Text = "..."
        Me.btnMenge.UseVisualStyleBackColor = True
        Me.btnMenge.Visible = False
        '
        'chkMengeKZ
        '
        Me.chkMengeKZ.AutoSize = True
        Me.chkMengeKZ.Enabled = False
        Me.chkMengeKZ.Location = New System.Drawing.Point(86, 61)
        Me.chkMengeKZ.Name = "chkMengeKZ"
        Me.chkMengeKZ.Size = New System.Drawing.Size(15, 14)
        Me.chkMengeKZ.TabIndex = 14
        Me.chkMengeKZ.UseVisualStyleBackColor = True
        Me.chkMengeKZ.Visible = False
        '
        'txtMenge
        '
        Me.txtMenge.Location = New System.Drawing.Point(107, 56)
        Me.txtMenge.Name = "txtMenge"
        Me.txtMenge.Size = New System.Drawing.Size(115, 20)
        Me.txtMenge.TabIndex = 13
        Me.txtMenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMenge
        '
        Me.lblMenge.AutoSize = True
        Me.lblMenge.Location = New System.Drawing.Point(15, 61)
        Me.lblMenge.Name = "lblMenge"
        Me.lblMenge.Size = New System.Drawing.Size(40, 13)
        Me.lblMenge.TabIndex = 12
        Me.lblMenge.Text = "Menge"
        '
        'btnDimension
        '
        Me.btnDimension.Location = New System.Drawing.Point(228, 29)
        Me.btnDimension.Name = "btnDimension"
        Me.btnDimension.Size = New System.Drawing.Size(24, 20)
        Me.btnDimension.TabIndex = 11
        Me.btnDimension.TabStop = False
        Me.btnDimension.Text = "..."
        Me.btnDimension.UseVisualStyleBackColor = True
        '
        'txtDimension
        '
        Me.txtDimension.Location = New System.Drawing.Point(107, 29)
        Me.txtDimension.MaxLength = 6
        Me.txtDimension.Name = "txtDimension"
        Me.txtDimension.Size = New System.Drawing.Size(115, 20)
        Me.txtDimension.TabIndex = 1
        '
        'lblDimension
        '
        Me.lblDimension.AutoSize = True
        Me.lblDimension.Location = New System.Drawing.Point(15, 32)
        Me.lblDimension.Name = "lblDimension"
        Me.lblDimension.Size = New System.Drawing.Size(56, 13)
        Me.lblDimension.TabIndex = 0
        Me.lblDimension.Text = "Dimension"
        '
        'GroupBoxTexte
        '
        Me.GroupBoxTexte.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxTexte.Controls.Add(Me.btnKTausLT)
        Me.GroupBoxTexte.Controls.Add(Me.btnSTLB)
        Me.GroupBoxTexte.Controls.Add(Me.btnSTLBBau)
        Me.GroupBoxTexte.Controls.Add(Me.Axbp_HE1)
        Me.GroupBoxTexte.Controls.Add(Me.txtTextQuellenHistory)
        Me.GroupBoxTexte.Controls.Add(Me.lblLangtext)
        Me.GroupBoxTexte.Controls.Add(Me.txtKurztext)
        Me.GroupBoxTexte.Controls.Add(Me.lblKurztext)
        Me.GroupBoxTexte.Location = New System.Drawing.Point(318, 75)
        Me.GroupBoxTexte.Name = "GroupBoxTexte"
        Me.GroupBoxTexte.Size = New System.Drawing.Size(307, 433)
        Me.GroupBoxTexte.TabIndex = 4
        Me.GroupBoxTexte.TabStop = False
        Me.GroupBoxTexte.Text = "Texte"
        '
        'btnKTausLT
        '
        Me.btnKTausLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnKTausLT.Location = New System.Drawing.Point(218, 86)
        Me.btnKTausLT.Name = "btnKTausLT"
        Me.btnKTausLT.Size = New System.Drawing.Size(76, 19)
        Me.btnKTausLT.TabIndex = 10
        Me.btnKTausLT.Text = "KT. aus LT."
        Me.btnKTausLT.UseVisualStyleBackColor = True
        '
        'btnSTLB
        '
        Me.btnSTLB.BackColor = System.Drawing.Color.Yellow
        Me.btnSTLB.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        Me.btnSTLB.FlatAppearance.BorderSize = 0
        Me.btnSTLB.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSTLB.FlatAppearance.MouseOverBackColor = System.Drawing.Color.PowderBlue
        Me.btnSTLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSTLB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTLB.Location = New System.Drawing.Point(95, 85)
        Me.btnSTLB.Name = "btnSTLB"
        Me.btnSTLB.Size = New System.Drawing.Size(47, 19)
        Me.btnSTLB.TabIndex = 9
        Me.btnSTLB.Text = "STL"
        Me.btnSTLB.UseVisualStyleBackColor = False
        '
        'btnSTLBBau
        '
        Me.btnSTLBBau.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        Me.btnSTLBBau.FlatAppearance.BorderSize = 0
        Me.btnSTLBBau.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSTLBBau.FlatAppearance.MouseOverBackColor = System.Drawing.Color.PowderBlue
        Me.btnSTLBBau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSTLBBau.Image = CType(resources.GetObject("btnSTLBBau.Image"), System.Drawing.Image)
        Me.btnSTLBBau.Location = New System.Drawing.Point(62, 77)
        Me.btnSTLBBau.Name = "btnSTLBBau"
        Me.btnSTLBBau.Size = New System.Drawing.Size(32, 32)
        Me.btnSTLBBau.TabIndex = 8
        Me.btnSTLBBau.UseVisualStyleBackColor = True
        '
        'Axbp_HE1
        '
        Me.Axbp_HE1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Axbp_HE1.Enabled = True
        Me.Axbp_HE1.Location = New System.Drawing.Point(13, 113)
        Me.Axbp_HE1.Name = "Axbp_HE1"
        Me.Axbp_HE1.OcxState = CType(resources.GetObject("Axbp_HE1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HE1.Size = New System.Drawing.Size(281, 304)
        Me.Axbp_HE1.TabIndex = 5
        '
        'txtTextQuellenHistory
        '
        Me.txtTextQuellenHistory.Location = New System.Drawing.Point(194, 16)
        Me.txtTextQuellenHistory.Multiline = True
        Me.txtTextQuellenHistory.Name = "txtTextQuellenHistory"
        Me.txtTextQuellenHistory.Size = New System.Drawing.Size(50, 20)
        Me.txtTextQuellenHistory.TabIndex = 4
        Me.txtTextQuellenHistory.Visible = False
        '
        'lblLangtext
        '
        Me.lblLangtext.AutoSize = True
        Me.lblLangtext.Location = New System.Drawing.Point(8, 88)
        Me.lblLangtext.Name = "lblLangtext"
        Me.lblLangtext.Size = New System.Drawing.Size(48, 13)
        Me.lblLangtext.TabIndex = 2
        Me.lblLangtext.Text = "Langtext"
        '
        'txtKurztext
        '
        Me.txtKurztext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKurztext.Location = New System.Drawing.Point(11, 51)
        Me.txtKurztext.Name = "txtKurztext"
        Me.txtKurztext.Size = New System.Drawing.Size(284, 20)
        Me.txtKurztext.TabIndex = 1
        '
        'lblKurztext
        '
        Me.lblKurztext.AutoSize = True
        Me.lblKurztext.Location = New System.Drawing.Point(8, 35)
        Me.lblKurztext.Name = "lblKurztext"
        Me.lblKurztext.Size = New System.Drawing.Size(45, 13)
        Me.lblKurztext.TabIndex = 0
        Me.lblKurztext.Text = "Kurztext"
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOkUpd, Me.TSBOkNew, Me.TSBOkCloseUpd, Me.TSBOkCloseNew, Me.TSBClose, Me.ToolStripSeparator9, Me.AusschneidenToolStripButton, Me.KopierenToolStripButton, Me.EinfügenToolStripButton, Me.toolStripSeparator7, Me.TSLGeheZuPosition, Me.TSBMovePrev, Me.TSBMoveNext})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(634, 25)
        Me.ToolBar.TabIndex = 5
        Me.ToolBar.Text = "ToolStrip1"
        '
        'TSBOkUpd
        '
        Me.TSBOkUpd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOkUpd.Image = CType(resources.GetObject("TSBOkUpd.Image"), System.Drawing.Image)
        Me.TSBOkUpd.ImageTransparentColor = System.Drawing.Color.White
        Me.TSBOkUpd.Name = "TSBOkUpd"
        Me.TSBOkUpd.Size = New System.Drawing.Size(23, 22)
        Me.TSBOkUpd.Text = "Ok"
        Me.TSBOkUpd.ToolTipText = "Speichern"
        '
        'TSBOkNew
        '
        Me.TSBOkNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOkNew.Image = CType(resources.GetObject("TSBOkNew.Image"), System.Drawing.Image)
        Me.TSBOkNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOkNew.Name = "TSBOkNew"
        Me.TSBOkNew.Size = New System.Drawing.Size(23, 22)
        Me.TSBOkNew.Text = "ToolStripButton1"
        Me.TSBOkNew.ToolTipText = "Speichern und weitere neue Position"
        '
        'TSBOkCloseUpd
        '
        Me.TSBOkCloseUpd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOkCloseUpd.Image = CType(resources.GetObject("TSBOkCloseUpd.Image"), System.Drawing.Image)
        Me.TSBOkCloseUpd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOkCloseUpd.Name = "TSBOkCloseUpd"
        Me.TSBOkCloseUpd.Size = New System.Drawing.Size(23, 22)
        Me.TSBOkCloseUpd.Text = "ToolStripButton1"
        Me.TSBOkCloseUpd.ToolTipText = "Speichern und schließen"
        '
        'TSBOkCloseNew
        '
        Me.TSBOkCloseNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOkCloseNew.Image = CType(resources.GetObject("TSBOkCloseNew.Image"), System.Drawing.Image)
        Me.TSBOkCloseNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOkCloseNew.Name = "TSBOkCloseNew"
        Me.TSBOkCloseNew.Size = New System.Drawing.Size(23, 22)
        Me.TSBOkCloseNew.Text = "ToolStripButton1"
        Me.TSBOkCloseNew.ToolTipText = "Speichern und schließen"
        '
        'TSBClose
        '
        Me.TSBClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBClose.Image = CType(resources.GetObject("TSBClose.Image"), System.Drawing.Image)
        Me.TSBClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBClose.Name = "TSBClose"
        Me.TSBClose.Size = New System.Drawing.Size(23, 22)
        Me.TSBClose.Text = "TSBCloseApp"
        Me.TSBClose.ToolTipText = "Anwendung beenden"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'AusschneidenToolStripButton
        '
        Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AusschneidenToolStripButton.Enabled = False
        Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
        Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
        Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
        '
        'KopierenToolStripButton
        '
        Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KopierenToolStripButton.Enabled = False
        Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
        Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
        Me.KopierenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.KopierenToolStripButton.Text = "&Kopieren"
        '
        'EinfügenToolStripButton
        '
        Me.EinfügenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EinfügenToolStripButton.Enabled = False
        Me.EinfügenToolStripButton.Image = CType(resources.GetObject("EinfügenToolStripButton.Image"), System.Drawing.Image)
        Me.EinfügenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EinfügenToolStripButton.Name = "EinfügenToolStripButton"
        Me.EinfügenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.EinfügenToolStripButton.Text = "&Einfügen"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'TSLGeheZuPosition
        '
        Me.TSLGeheZuPosition.Name = "TSLGeheZuPosition"
        Me.TSLGeheZuPosition.Size = New System.Drawing.Size(95, 22)
        Me.TSLGeheZuPosition.Text = "Gehe zu Position"
        '
        'TSBMovePrev
        '
        Me.TSBMovePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMovePrev.Image = CType(resources.GetObject("TSBMovePrev.Image"), System.Drawing.Image)
        Me.TSBMovePrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMovePrev.Name = "TSBMovePrev"
        Me.TSBMovePrev.Size = New System.Drawing.Size(23, 22)
        Me.TSBMovePrev.Text = "TSBMovePrev"
        Me.TSBMovePrev.ToolTipText = "vorherige Position"
        '
        'TSBMoveNext
        '
        Me.TSBMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveNext.Image = CType(resources.GetObject("TSBMoveNext.Image"), System.Drawing.Image)
        Me.TSBMoveNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveNext.Name = "TSBMoveNext"
        Me.TSBMoveNext.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveNext.Text = "TSBMoveNext"
        Me.TSBMoveNext.ToolTipText = "nächste Position"
        '
        'chkShowTextQuellenHistoryXML
        '
        Me.chkShowTextQuellenHistoryXML.AutoSize = True
        Me.chkShowTextQuellenHistoryXML.Location = New System.Drawing.Point(454, 8)
        Me.chkShowTextQuellenHistoryXML.Name = "chkShowTextQuellenHistoryXML"
        Me.chkShowTextQuellenHistoryXML.Size = New System.Drawing.Size(176, 17)
        Me.chkShowTextQuellenHistoryXML.TabIndex = 6
        Me.chkShowTextQuellenHistoryXML.Text = "Show TextQuellenHistory (XML)"
        Me.chkShowTextQuellenHistoryXML.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBGeheZuPosition, Me.LBMovePrev, Me.LBMoveNext, Me.LBSep1_Blanks, Me.LBAktDetailAnzeige})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 517)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(634, 25)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'LBGeheZuPosition
        '
        Me.LBGeheZuPosition.Name = "LBGeheZuPosition"
        Me.LBGeheZuPosition.Size = New System.Drawing.Size(95, 20)
        Me.LBGeheZuPosition.Text = "Gehe zu Position"
        '
        'LBMovePrev
        '
        Me.LBMovePrev.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBMovePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LBMovePrev.Image = CType(resources.GetObject("LBMovePrev.Image"), System.Drawing.Image)
        Me.LBMovePrev.Name = "LBMovePrev"
        Me.LBMovePrev.Size = New System.Drawing.Size(20, 20)
        Me.LBMovePrev.Text = "LBMovePrev"
        Me.LBMovePrev.ToolTipText = "vorhergehende Position"
        '
        'LBMoveNext
        '
        Me.LBMoveNext.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LBMoveNext.Image = CType(resources.GetObject("LBMoveNext.Image"), System.Drawing.Image)
        Me.LBMoveNext.Name = "LBMoveNext"
        Me.LBMoveNext.Size = New System.Drawing.Size(20, 20)
        Me.LBMoveNext.Text = "LBMoveNext"
        Me.LBMoveNext.ToolTipText = "nächste Position"
        '
        'LBSep1_Blanks
        '
        Me.LBSep1_Blanks.Name = "LBSep1_Blanks"
        Me.LBSep1_Blanks.Size = New System.Drawing.Size(37, 20)
        Me.LBSep1_Blanks.Text = "          "
        Me.LBSep1_Blanks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(88, 21)
        Me.LBAktDetailAnzeige.Text = "LBAktDetailAnz"
        Me.LBAktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LBAktDetailAnzeige.ToolTipText = "Lage der Position"
        '
        'frmPosLangform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 542)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.chkShowTextQuellenHistoryXML)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GroupBoxTexte)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblPosNr)
        Me.Controls.Add(Me.txtPosNr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(650, 515)
        Me.Name = "frmPosLangform"
        Me.Text = "Langform"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageWerte.ResumeLayout(False)
        Me.TabPageWerte.PerformLayout()
        Me.GroupBoxTexte.ResumeLayout(False)
        Me.GroupBoxTexte.PerformLayout()
        CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPosNr As System.Windows.Forms.TextBox
    Friend WithEvents lblPosNr As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageWerte As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxTexte As System.Windows.Forms.GroupBox
    Friend WithEvents txtKurztext As System.Windows.Forms.TextBox
    Friend WithEvents lblKurztext As System.Windows.Forms.Label
    Friend WithEvents lblLangtext As System.Windows.Forms.Label
    Friend WithEvents txtDimension As System.Windows.Forms.TextBox
    Friend WithEvents lblDimension As System.Windows.Forms.Label
    Friend WithEvents btnDimension As System.Windows.Forms.Button
    Friend WithEvents lblMenge As System.Windows.Forms.Label
    Friend WithEvents txtPreis As System.Windows.Forms.TextBox
    Friend WithEvents lblPreis As System.Windows.Forms.Label
    Friend WithEvents btnMenge As System.Windows.Forms.Button
    Friend WithEvents chkMengeKZ As System.Windows.Forms.CheckBox
    Friend WithEvents txtMenge As System.Windows.Forms.TextBox
    Friend WithEvents btnDIN81 As System.Windows.Forms.Button
    Friend WithEvents txtDIN81 As System.Windows.Forms.TextBox
    Friend WithEvents lblDIN81 As System.Windows.Forms.Label
    Friend WithEvents btnLBNr As System.Windows.Forms.Button
    Friend WithEvents txtLBNr As System.Windows.Forms.TextBox
    Friend WithEvents lblLBNr As System.Windows.Forms.Label
    Friend WithEvents btnAKSNr As System.Windows.Forms.Button
    Friend WithEvents txtAKSNr As System.Windows.Forms.TextBox
    Friend WithEvents lblAKSNr As System.Windows.Forms.Label
    Friend WithEvents btnDIN06 As System.Windows.Forms.Button
    Friend WithEvents txtDIN06 As System.Windows.Forms.TextBox
    Friend WithEvents lblDIN06 As System.Windows.Forms.Label
    Friend WithEvents btnDIN93 As System.Windows.Forms.Button
    Friend WithEvents txtDIN93 As System.Windows.Forms.TextBox
    Friend WithEvents lblDIN93 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AusschneidenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents KopierenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EinfügenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBOkUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBOkNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkShowTextQuellenHistoryXML As System.Windows.Forms.CheckBox
    Friend WithEvents txtTextQuellenHistory As System.Windows.Forms.TextBox
    Friend WithEvents Axbp_HE1 As AxbpHE.Axbp_HE
    Friend WithEvents TSBOkCloseNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBOkCloseUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLGeheZuPosition As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSBMovePrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMoveNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents LBGeheZuPosition As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBMovePrev As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBMoveNext As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBAktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBSep1_Blanks As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSTLBBau As System.Windows.Forms.Button
    Friend WithEvents lblDINFreiNr As System.Windows.Forms.Label
    Friend WithEvents txtDINFreiNr As System.Windows.Forms.TextBox
    Friend WithEvents btnDINFreiNr As System.Windows.Forms.Button
    Friend WithEvents btnSTLB As System.Windows.Forms.Button
    Friend WithEvents btnKTausLT As System.Windows.Forms.Button
    Friend WithEvents txtStammtextSelektionsNummer As System.Windows.Forms.TextBox
    Friend WithEvents lblStammtextSelektionsNummer As System.Windows.Forms.Label
    Friend WithEvents txtStammtextSchluessel As System.Windows.Forms.TextBox
    Friend WithEvents lblStammtextSchluessel As System.Windows.Forms.Label
    Friend WithEvents txtLBQuelle As System.Windows.Forms.TextBox
    Friend WithEvents lblLBQuelle As System.Windows.Forms.Label
    Friend WithEvents btnDIN18 As System.Windows.Forms.Button
    Friend WithEvents txtDIN18 As System.Windows.Forms.TextBox
    Friend WithEvents lblDIN18 As System.Windows.Forms.Label
End Class
