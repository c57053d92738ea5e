Partial Class frmDruck
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDruck))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblDruckUeberschrift = New System.Windows.Forms.Label()
        Me.txtUeberschrift = New System.Windows.Forms.TextBox()
        Me.btnDruckListe = New System.Windows.Forms.Button()
        Me.btnDruckKopf = New System.Windows.Forms.Button()
        Me.btnWaehrungAuswahl = New System.Windows.Forms.Button()
        Me.txtWaehrung = New System.Windows.Forms.TextBox()
        Me.lblWaehrung = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.lblDruckDatum = New System.Windows.Forms.Label()
        Me.btnDruckKopfAuswahl = New System.Windows.Forms.Button()
        Me.btnDruckListeAuswahl = New System.Windows.Forms.Button()
        Me.txtDruckListe = New System.Windows.Forms.TextBox()
        Me.txtDruckKopf = New System.Windows.Forms.TextBox()
        Me.GroupBoxBtns = New System.Windows.Forms.GroupBox()
        Me.btnAbbrechen = New System.Windows.Forms.Button()
        Me.btnDrucken = New System.Windows.Forms.Button()
        Me.btnVorschau = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ProgressBarDruck = New System.Windows.Forms.ProgressBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkMitKomplexbeschreibung = New System.Windows.Forms.CheckBox()
        Me.chkMitMassenberechnung = New System.Windows.Forms.CheckBox()
        Me.chkMitElementeinhalt = New System.Windows.Forms.CheckBox()
        Me.chkMitLangtext = New System.Windows.Forms.CheckBox()
        Me.nupSumBisKoGrpStufe = New System.Windows.Forms.NumericUpDown()
        Me.nupBisKoGrpStufe = New System.Windows.Forms.NumericUpDown()
        Me.lblSummenBisKoGrpStufe = New System.Windows.Forms.Label()
        Me.lblBisKostengruppenstufe = New System.Windows.Forms.Label()
        Me.chkOhnePositionen = New System.Windows.Forms.CheckBox()
        Me.chkMitNullzeilen = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtBTs = New System.Windows.Forms.TextBox()
        Me.btnBTAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaehlteBTs = New System.Windows.Forms.Label()
        Me.txtLose = New System.Windows.Forms.TextBox()
        Me.btnLOSAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaelteLose = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtKGsLBs = New System.Windows.Forms.TextBox()
        Me.btnKGAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaehlteKGs = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.chkMitBemerkung = New System.Windows.Forms.CheckBox()
        Me.ToolTipUeberschrift = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxBtns.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.nupSumBisKoGrpStufe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupBisKoGrpStufe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        'GroupBox2
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lblDruckUeberschrift)
        Me.GroupBox2.Controls.Add(Me.txtUeberschrift)
        Me.GroupBox2.Controls.Add(Me.btnDruckListe)
        Me.GroupBox2.Controls.Add(Me.btnDruckKopf)
        Me.GroupBox2.Controls.Add(Me.btnWaehrungAuswahl)
        Me.GroupBox2.Controls.Add(Me.txtWaehrung)
        Me.GroupBox2.Controls.Add(Me.lblWaehrung)
        Me.GroupBox2.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox2.Controls.Add(Me.lblDruckDatum)
        Me.GroupBox2.Controls.Add(Me.btnDruckKopfAuswahl)
        Me.GroupBox2.Controls.Add(Me.btnDruckListeAuswahl)
        Me.GroupBox2.Controls.Add(Me.txtDruckListe)
        Me.GroupBox2.Controls.Add(Me.txtDruckKopf)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 182)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(397, 127)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        'lblDruckUeberschrift
        Me.lblDruckUeberschrift.AutoSize = True
        Me.lblDruckUeberschrift.Location = New System.Drawing.Point(12, 41)
        Me.lblDruckUeberschrift.Name = "lblDruckUeberschrift"
        Me.lblDruckUeberschrift.Size = New System.Drawing.Size(58, 13)
        Me.lblDruckUeberschrift.TabIndex = 14
        Me.lblDruckUeberschrift.Text = "Überschrift"
        'txtUeberschrift
        Me.txtUeberschrift.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtUeberschrift.Location = New System.Drawing.Point(100, 38)
        Me.txtUeberschrift.Name = "txtUeberschrift"
        Me.txtUeberschrift.Size = New System.Drawing.Size(266, 20)
        Me.txtUeberschrift.TabIndex = 13
        'btnDruckListe
        Me.btnDruckListe.Location = New System.Drawing.Point(15, 93)
        Me.btnDruckListe.Name = "btnDruckListe"
        Me.btnDruckListe.Size = New System.Drawing.Size(79, 23)
        Me.btnDruckListe.TabIndex = 12
        Me.btnDruckListe.Text = "Druck Liste"
        Me.btnDruckListe.UseVisualStyleBackColor = True
        'btnDruckKopf
        Me.btnDruckKopf.Location = New System.Drawing.Point(15, 71)
        Me.btnDruckKopf.Name = "btnDruckKopf"
        Me.btnDruckKopf.Size = New System.Drawing.Size(79, 23)
        Me.btnDruckKopf.TabIndex = 11
        Me.btnDruckKopf.Text = "Druck Kopf"
        Me.btnDruckKopf.UseVisualStyleBackColor = True
        'btnWaehrungAuswahl
        Me.btnWaehrungAuswahl.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnWaehrungAuswahl.Location = New System.Drawing.Point(366, 13)
        Me.btnWaehrungAuswahl.Name = "btnWaehrungAuswahl"
        Me.btnWaehrungAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnWaehrungAuswahl.TabIndex = 10
        Me.btnWaehrungAuswahl.Text = "..."
        Me.btnWaehrungAuswahl.UseVisualStyleBackColor = True
        'txtWaehrung
        Me.txtWaehrung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtWaehrung.Location = New System.Drawing.Point(278, 12)
        Me.txtWaehrung.Name = "txtWaehrung"
        Me.txtWaehrung.Size = New System.Drawing.Size(88, 20)
        Me.txtWaehrung.TabIndex = 9
        'lblWaehrung
        Me.lblWaehrung.AutoSize = True
        Me.lblWaehrung.Location = New System.Drawing.Point(221, 16)
        Me.lblWaehrung.Name = "lblWaehrung"
        Me.lblWaehrung.Size = New System.Drawing.Size(51, 13)
        Me.lblWaehrung.TabIndex = 8
        Me.lblWaehrung.Text = "Währung"
        'DateTimePicker1
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(100, 12)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(115, 20)
        Me.DateTimePicker1.TabIndex = 7
        'lblDruckDatum
        Me.lblDruckDatum.AutoSize = True
        Me.lblDruckDatum.Location = New System.Drawing.Point(12, 16)
        Me.lblDruckDatum.Name = "lblDruckDatum"
        Me.lblDruckDatum.Size = New System.Drawing.Size(70, 13)
        Me.lblDruckDatum.TabIndex = 6
        Me.lblDruckDatum.Text = "Druck-Datum"
        'btnDruckKopfAuswahl
        Me.btnDruckKopfAuswahl.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnDruckKopfAuswahl.Location = New System.Drawing.Point(366, 73)
        Me.btnDruckKopfAuswahl.Name = "btnDruckKopfAuswahl"
        Me.btnDruckKopfAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnDruckKopfAuswahl.TabIndex = 5
        Me.btnDruckKopfAuswahl.Text = "..."
        Me.btnDruckKopfAuswahl.UseVisualStyleBackColor = True
        'btnDruckListeAuswahl
        Me.btnDruckListeAuswahl.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnDruckListeAuswahl.Location = New System.Drawing.Point(366, 96)
        Me.btnDruckListeAuswahl.Name = "btnDruckListeAuswahl"
        Me.btnDruckListeAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnDruckListeAuswahl.TabIndex = 4
        Me.btnDruckListeAuswahl.Text = "..."
        Me.btnDruckListeAuswahl.UseVisualStyleBackColor = True
        'txtDruckListe
        Me.txtDruckListe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDruckListe.Location = New System.Drawing.Point(100, 95)
        Me.txtDruckListe.Name = "txtDruckListe"
        Me.txtDruckListe.Size = New System.Drawing.Size(266, 20)
        Me.txtDruckListe.TabIndex = 3
        'txtDruckKopf
        Me.txtDruckKopf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDruckKopf.Location = New System.Drawing.Point(100, 72)
        Me.txtDruckKopf.Name = "txtDruckKopf"
        Me.txtDruckKopf.Size = New System.Drawing.Size(266, 20)
        Me.txtDruckKopf.TabIndex = 2
        'GroupBoxBtns
        Me.GroupBoxBtns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBoxBtns.Controls.Add(Me.btnAbbrechen)
        Me.GroupBoxBtns.Controls.Add(Me.btnDrucken)
        Me.GroupBoxBtns.Controls.Add(Me.btnVorschau)
        Me.GroupBoxBtns.Location = New System.Drawing.Point(5, 314)
        Me.GroupBoxBtns.Name = "GroupBoxBtns"
        Me.GroupBoxBtns.Size = New System.Drawing.Size(396, 48)
        Me.GroupBoxBtns.TabIndex = 2
        Me.GroupBoxBtns.TabStop = False
        'btnAbbrechen
        Me.btnAbbrechen.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbrechen.Location = New System.Drawing.Point(310, 17)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(80, 22)
        Me.btnAbbrechen.TabIndex = 2
        Me.btnAbbrechen.Text = "Ab&brechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        'btnDrucken
        Me.btnDrucken.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnDrucken.Location = New System.Drawing.Point(224, 17)
        Me.btnDrucken.Name = "btnDrucken"
        Me.btnDrucken.Size = New System.Drawing.Size(80, 22)
        Me.btnDrucken.TabIndex = 1
        Me.btnDrucken.Text = "&Drucken"
        Me.btnDrucken.UseVisualStyleBackColor = True
        'btnVorschau
        Me.btnVorschau.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnVorschau.Location = New System.Drawing.Point(138, 17)
        Me.btnVorschau.Name = "btnVorschau"
        Me.btnVorschau.Size = New System.Drawing.Size(80, 22)
        Me.btnVorschau.TabIndex = 0
        Me.btnVorschau.Text = "&Vorschau"
        Me.btnVorschau.UseVisualStyleBackColor = True
        'GroupBox4
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.ProgressBarDruck)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 367)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(397, 43)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Listenaufbereitung Fortschritt"
        'ProgressBarDruck
        Me.ProgressBarDruck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProgressBarDruck.Location = New System.Drawing.Point(11, 19)
        Me.ProgressBarDruck.Name = "ProgressBarDruck"
        Me.ProgressBarDruck.Size = New System.Drawing.Size(379, 11)
        Me.ProgressBarDruck.Step = 1
        Me.ProgressBarDruck.TabIndex = 0
        'TabControl1
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(5, 7)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(397, 170)
        Me.TabControl1.TabIndex = 4
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chkMitKomplexbeschreibung)
        Me.TabPage1.Controls.Add(Me.chkMitMassenberechnung)
        Me.TabPage1.Controls.Add(Me.chkMitElementeinhalt)
        Me.TabPage1.Controls.Add(Me.chkMitLangtext)
        Me.TabPage1.Controls.Add(Me.nupSumBisKoGrpStufe)
        Me.TabPage1.Controls.Add(Me.nupBisKoGrpStufe)
        Me.TabPage1.Controls.Add(Me.lblSummenBisKoGrpStufe)
        Me.TabPage1.Controls.Add(Me.lblBisKostengruppenstufe)
        Me.TabPage1.Controls.Add(Me.chkOhnePositionen)
        Me.TabPage1.Controls.Add(Me.chkMitNullzeilen)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(389, 144)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Allgemeine Optionen"
        'chkMitKomplexbeschreibung
        Me.chkMitKomplexbeschreibung.AutoSize = True
        Me.chkMitKomplexbeschreibung.Location = New System.Drawing.Point(204, 61)
        Me.chkMitKomplexbeschreibung.Name = "chkMitKomplexbeschreibung"
        Me.chkMitKomplexbeschreibung.Size = New System.Drawing.Size(147, 17)
        Me.chkMitKomplexbeschreibung.TabIndex = 11
        Me.chkMitKomplexbeschreibung.Text = "Mit Komplexbeschreibung"
        Me.chkMitKomplexbeschreibung.UseVisualStyleBackColor = True
        'chkMitMassenberechnung
        Me.chkMitMassenberechnung.AutoSize = True
        Me.chkMitMassenberechnung.Location = New System.Drawing.Point(204, 15)
        Me.chkMitMassenberechnung.Name = "chkMitMassenberechnung"
        Me.chkMitMassenberechnung.Size = New System.Drawing.Size(137, 17)
        Me.chkMitMassenberechnung.TabIndex = 10
        Me.chkMitMassenberechnung.Text = "Mit Massenberechnung"
        Me.chkMitMassenberechnung.UseVisualStyleBackColor = True
        'chkMitElementeinhalt
        Me.chkMitElementeinhalt.AutoSize = True
        Me.chkMitElementeinhalt.Location = New System.Drawing.Point(204, 38)
        Me.chkMitElementeinhalt.Name = "chkMitElementeinhalt"
        Me.chkMitElementeinhalt.Size = New System.Drawing.Size(112, 17)
        Me.chkMitElementeinhalt.TabIndex = 9
        Me.chkMitElementeinhalt.Text = "Mit Elementeinhalt"
        Me.chkMitElementeinhalt.UseVisualStyleBackColor = True
        'chkMitLangtext
        Me.chkMitLangtext.AutoSize = True
        Me.chkMitLangtext.Location = New System.Drawing.Point(11, 61)
        Me.chkMitLangtext.Name = "chkMitLangtext"
        Me.chkMitLangtext.Size = New System.Drawing.Size(84, 17)
        Me.chkMitLangtext.TabIndex = 8
        Me.chkMitLangtext.Text = "Mit Langtext"
        Me.chkMitLangtext.UseVisualStyleBackColor = True
        'nupSumBisKoGrpStufe
        Me.nupSumBisKoGrpStufe.Location = New System.Drawing.Point(318, 110)
        Me.nupSumBisKoGrpStufe.Name = "nupSumBisKoGrpStufe"
        Me.nupSumBisKoGrpStufe.Size = New System.Drawing.Size(44, 20)
        Me.nupSumBisKoGrpStufe.TabIndex = 7
        'nupBisKoGrpStufe
        Me.nupBisKoGrpStufe.Location = New System.Drawing.Point(318, 86)
        Me.nupBisKoGrpStufe.Name = "nupBisKoGrpStufe"
        Me.nupBisKoGrpStufe.Size = New System.Drawing.Size(44, 20)
        Me.nupBisKoGrpStufe.TabIndex = 6
        Me.nupBisKoGrpStufe.Value = New Decimal(New Integer() {1, 0, 0, 0})
        'lblSummenBisKoGrpStufe
        Me.lblSummenBisKoGrpStufe.AutoSize = True
        Me.lblSummenBisKoGrpStufe.Location = New System.Drawing.Point(8, 112)
        Me.lblSummenBisKoGrpStufe.Name = "lblSummenBisKoGrpStufe"
        Me.lblSummenBisKoGrpStufe.Size = New System.Drawing.Size(162, 13)
        Me.lblSummenBisKoGrpStufe.TabIndex = 5
        Me.lblSummenBisKoGrpStufe.Text = "Summen bis Kostengruppenstufe"
        'lblBisKostengruppenstufe
        Me.lblBisKostengruppenstufe.AutoSize = True
        Me.lblBisKostengruppenstufe.Location = New System.Drawing.Point(8, 88)
        Me.lblBisKostengruppenstufe.Name = "lblBisKostengruppenstufe"
        Me.lblBisKostengruppenstufe.Size = New System.Drawing.Size(119, 13)
        Me.lblBisKostengruppenstufe.TabIndex = 4
        Me.lblBisKostengruppenstufe.Text = "Bis Kostengruppenstufe"
        'chkOhnePositionen
        Me.chkOhnePositionen.AutoSize = True
        Me.chkOhnePositionen.Location = New System.Drawing.Point(11, 38)
        Me.chkOhnePositionen.Name = "chkOhnePositionen"
        Me.chkOhnePositionen.Size = New System.Drawing.Size(159, 17)
        Me.chkOhnePositionen.TabIndex = 3
        Me.chkOhnePositionen.Text = "Ohne Positionen / Elemente"
        Me.chkOhnePositionen.UseVisualStyleBackColor = True
        'chkMitNullzeilen
        Me.chkMitNullzeilen.AutoSize = True
        Me.chkMitNullzeilen.Location = New System.Drawing.Point(11, 15)
        Me.chkMitNullzeilen.Name = "chkMitNullzeilen"
        Me.chkMitNullzeilen.Size = New System.Drawing.Size(88, 17)
        Me.chkMitNullzeilen.TabIndex = 2
        Me.chkMitNullzeilen.Text = "Mit Nullzeilen"
        Me.chkMitNullzeilen.UseVisualStyleBackColor = True
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.txtBTs)
        Me.TabPage2.Controls.Add(Me.btnBTAuswahl)
        Me.TabPage2.Controls.Add(Me.lblGewaehlteBTs)
        Me.TabPage2.Controls.Add(Me.txtLose)
        Me.TabPage2.Controls.Add(Me.btnLOSAuswahl)
        Me.TabPage2.Controls.Add(Me.lblGewaelteLose)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(389, 144)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Struktur Optionen"
        'txtBTs
        Me.txtBTs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtBTs.Enabled = False
        Me.txtBTs.Location = New System.Drawing.Point(21, 111)
        Me.txtBTs.Name = "txtBTs"
        Me.txtBTs.Size = New System.Drawing.Size(360, 20)
        Me.txtBTs.TabIndex = 26
        Me.txtBTs.Text = "ALLE"
        'btnBTAuswahl
        Me.btnBTAuswahl.Location = New System.Drawing.Point(109, 84)
        Me.btnBTAuswahl.Name = "btnBTAuswahl"
        Me.btnBTAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnBTAuswahl.TabIndex = 25
        Me.btnBTAuswahl.Text = "BT-Auswahl ..."
        Me.btnBTAuswahl.UseVisualStyleBackColor = True
        'lblGewaehlteBTs
        Me.lblGewaehlteBTs.AutoSize = True
        Me.lblGewaehlteBTs.Location = New System.Drawing.Point(18, 88)
        Me.lblGewaehlteBTs.Name = "lblGewaehlteBTs"
        Me.lblGewaehlteBTs.Size = New System.Drawing.Size(72, 13)
        Me.lblGewaehlteBTs.TabIndex = 24
        Me.lblGewaehlteBTs.Text = "gewählte BTs"
        'txtLose
        Me.txtLose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtLose.Enabled = False
        Me.txtLose.Location = New System.Drawing.Point(21, 44)
        Me.txtLose.Name = "txtLose"
        Me.txtLose.Size = New System.Drawing.Size(360, 20)
        Me.txtLose.TabIndex = 23
        Me.txtLose.Text = "ALLE"
        'btnLOSAuswahl
        Me.btnLOSAuswahl.Location = New System.Drawing.Point(109, 18)
        Me.btnLOSAuswahl.Name = "btnLOSAuswahl"
        Me.btnLOSAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnLOSAuswahl.TabIndex = 22
        Me.btnLOSAuswahl.Text = "LOS-Auswahl ..."
        Me.btnLOSAuswahl.UseVisualStyleBackColor = True
        'lblGewaelteLose
        Me.lblGewaelteLose.AutoSize = True
        Me.lblGewaelteLose.Location = New System.Drawing.Point(18, 21)
        Me.lblGewaelteLose.Name = "lblGewaelteLose"
        Me.lblGewaelteLose.Size = New System.Drawing.Size(76, 13)
        Me.lblGewaelteLose.TabIndex = 21
        Me.lblGewaelteLose.Text = "gewählte Lose"
        'TabPage3
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.txtKGsLBs)
        Me.TabPage3.Controls.Add(Me.btnKGAuswahl)
        Me.TabPage3.Controls.Add(Me.lblGewaehlteKGs)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(389, 144)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "KG/LB-Auswahl"
        'txtKGsLBs
        Me.txtKGsLBs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtKGsLBs.Enabled = False
        Me.txtKGsLBs.Location = New System.Drawing.Point(16, 74)
        Me.txtKGsLBs.Name = "txtKGsLBs"
        Me.txtKGsLBs.Size = New System.Drawing.Size(360, 20)
        Me.txtKGsLBs.TabIndex = 26
        Me.txtKGsLBs.Text = "ALLE"
        'btnKGAuswahl
        Me.btnKGAuswahl.Location = New System.Drawing.Point(115, 48)
        Me.btnKGAuswahl.Name = "btnKGAuswahl"
        Me.btnKGAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnKGAuswahl.TabIndex = 25
        Me.btnKGAuswahl.Text = "KG/LB-Auswahl ..."
        Me.btnKGAuswahl.UseVisualStyleBackColor = True
        'lblGewaehlteKGs
        Me.lblGewaehlteKGs.AutoSize = True
        Me.lblGewaehlteKGs.Location = New System.Drawing.Point(13, 51)
        Me.lblGewaehlteKGs.Name = "lblGewaehlteKGs"
        Me.lblGewaehlteKGs.Size = New System.Drawing.Size(96, 13)
        Me.lblGewaehlteKGs.TabIndex = 24
        Me.lblGewaehlteKGs.Text = "gewählte KGs/LBs"
        'TabPage4
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.chkMitBemerkung)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(389, 144)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Weitere Optionen"
        'chkMitBemerkung
        Me.chkMitBemerkung.AutoSize = True
        Me.chkMitBemerkung.Location = New System.Drawing.Point(11, 15)
        Me.chkMitBemerkung.Name = "chkMitBemerkung"
        Me.chkMitBemerkung.Size = New System.Drawing.Size(97, 17)
        Me.chkMitBemerkung.TabIndex = 0
        Me.chkMitBemerkung.Text = "Mit Bemerkung"
        Me.chkMitBemerkung.UseVisualStyleBackColor = True
        'frmDruck
        Me.AcceptButton = Me.btnVorschau
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbrechen
        Me.ClientSize = New System.Drawing.Size(410, 421)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBoxBtns)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(9000, 460)
        Me.MinimumSize = New System.Drawing.Size(16, 460)
        Me.Name = "frmDruck"
        Me.Text = "Drucken Kostenschätzung"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBoxBtns.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.nupSumBisKoGrpStufe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupBisKoGrpStufe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxBtns As System.Windows.Forms.GroupBox
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
End Class
