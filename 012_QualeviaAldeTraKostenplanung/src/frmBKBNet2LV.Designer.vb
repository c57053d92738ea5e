<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBKBNet2LV
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBKBNet2LV))
        Me.btnLVErstellen = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.chbAvaStarten = New System.Windows.Forms.CheckBox()
        Me.grbMain = New System.Windows.Forms.GroupBox()
        Me.chkMassenAnlegen = New System.Windows.Forms.CheckBox()
        Me.chkOhneRaeumlicheGliederung = New System.Windows.Forms.CheckBox()
        Me.chkGleichePositionenZusammenfassen = New System.Windows.Forms.CheckBox()
        Me.chkOneLVproKG = New System.Windows.Forms.CheckBox()
        Me.chkPositionsLBNrAlsHiererchie = New System.Windows.Forms.CheckBox()
        Me.chkKGZeigeAbsolutlyAlleAuchNull = New System.Windows.Forms.CheckBox()
        Me.chkMitUTs = New System.Windows.Forms.CheckBox()
        Me.chkErstelleKeineDummyPos = New System.Windows.Forms.CheckBox()
        Me.chkErstelleDummyPos = New System.Windows.Forms.CheckBox()
        Me.chkKGZeigeAlleUngleichNull = New System.Windows.Forms.CheckBox()
        Me.txtKGs = New System.Windows.Forms.TextBox()
        Me.btnKGAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaehlteKGs = New System.Windows.Forms.Label()
        Me.txtBTs = New System.Windows.Forms.TextBox()
        Me.btnBTAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaehlteBTs = New System.Windows.Forms.Label()
        Me.txtLose = New System.Windows.Forms.TextBox()
        Me.btnLOSAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaelteLose = New System.Windows.Forms.Label()
        Me.txtLBs = New System.Windows.Forms.TextBox()
        Me.btnLBAuswahl = New System.Windows.Forms.Button()
        Me.lblGewaehlteLBs = New System.Windows.Forms.Label()
        Me.btnLVAuswahl = New System.Windows.Forms.Button()
        Me.txtLVBez = New System.Windows.Forms.TextBox()
        Me.txtLVNr = New System.Windows.Forms.TextBox()
        Me.lblZielLVNr = New System.Windows.Forms.Label()
        Me.txtProBez = New System.Windows.Forms.TextBox()
        Me.txtProNr = New System.Windows.Forms.TextBox()
        Me.lblProjektNr = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.grbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLVErstellen
        '
        Me.btnLVErstellen.Location = New System.Drawing.Point(533, 338)
        Me.btnLVErstellen.Name = "btnLVErstellen"
        Me.btnLVErstellen.Size = New System.Drawing.Size(105, 26)
        Me.btnLVErstellen.TabIndex = 0
        Me.btnLVErstellen.Text = "LV erstellen"
        Me.btnLVErstellen.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(644, 338)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(100, 25)
        Me.btnAbbruch.TabIndex = 1
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'chbAvaStarten
        '
        Me.chbAvaStarten.AutoSize = True
        Me.chbAvaStarten.Checked = True
        Me.chbAvaStarten.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAvaStarten.Location = New System.Drawing.Point(121, 231)
        Me.chbAvaStarten.Name = "chbAvaStarten"
        Me.chbAvaStarten.Size = New System.Drawing.Size(82, 17)
        Me.chbAvaStarten.TabIndex = 2
        Me.chbAvaStarten.Text = "AVA starten"
        Me.chbAvaStarten.UseVisualStyleBackColor = True
        '
        'grbMain
        '
        Me.grbMain.Controls.Add(Me.chkMassenAnlegen)
        Me.grbMain.Controls.Add(Me.chkOhneRaeumlicheGliederung)
        Me.grbMain.Controls.Add(Me.chkGleichePositionenZusammenfassen)
        Me.grbMain.Controls.Add(Me.chkOneLVproKG)
        Me.grbMain.Controls.Add(Me.chkPositionsLBNrAlsHiererchie)
        Me.grbMain.Controls.Add(Me.chkKGZeigeAbsolutlyAlleAuchNull)
        Me.grbMain.Controls.Add(Me.chkMitUTs)
        Me.grbMain.Controls.Add(Me.chkErstelleKeineDummyPos)
        Me.grbMain.Controls.Add(Me.chkErstelleDummyPos)
        Me.grbMain.Controls.Add(Me.chkKGZeigeAlleUngleichNull)
        Me.grbMain.Controls.Add(Me.txtKGs)
        Me.grbMain.Controls.Add(Me.chbAvaStarten)
        Me.grbMain.Controls.Add(Me.btnKGAuswahl)
        Me.grbMain.Controls.Add(Me.lblGewaehlteKGs)
        Me.grbMain.Controls.Add(Me.txtBTs)
        Me.grbMain.Controls.Add(Me.btnBTAuswahl)
        Me.grbMain.Controls.Add(Me.lblGewaehlteBTs)
        Me.grbMain.Controls.Add(Me.txtLose)
        Me.grbMain.Controls.Add(Me.btnLOSAuswahl)
        Me.grbMain.Controls.Add(Me.lblGewaelteLose)
        Me.grbMain.Controls.Add(Me.txtLBs)
        Me.grbMain.Controls.Add(Me.btnLBAuswahl)
        Me.grbMain.Controls.Add(Me.lblGewaehlteLBs)
        Me.grbMain.Controls.Add(Me.btnLVAuswahl)
        Me.grbMain.Controls.Add(Me.txtLVBez)
        Me.grbMain.Controls.Add(Me.txtLVNr)
        Me.grbMain.Controls.Add(Me.lblZielLVNr)
        Me.grbMain.Controls.Add(Me.txtProBez)
        Me.grbMain.Controls.Add(Me.txtProNr)
        Me.grbMain.Controls.Add(Me.lblProjektNr)
        Me.grbMain.Location = New System.Drawing.Point(9, 12)
        Me.grbMain.Name = "grbMain"
        Me.grbMain.Size = New System.Drawing.Size(753, 320)
        Me.grbMain.TabIndex = 3
        Me.grbMain.TabStop = False
        Me.grbMain.Text = "LV Daten"
        '
        'chkMassenAnlegen
        '
        Me.chkMassenAnlegen.AutoSize = True
        Me.chkMassenAnlegen.Location = New System.Drawing.Point(391, 276)
        Me.chkMassenAnlegen.Name = "chkMassenAnlegen"
        Me.chkMassenAnlegen.Size = New System.Drawing.Size(189, 17)
        Me.chkMassenAnlegen.TabIndex = 32
        Me.chkMassenAnlegen.Text = "Aufmaß für alle Positionen anlegen"
        Me.chkMassenAnlegen.UseVisualStyleBackColor = True
        '
        'chkOhneRaeumlicheGliederung
        '
        Me.chkOhneRaeumlicheGliederung.AutoSize = True
        Me.chkOhneRaeumlicheGliederung.Checked = True
        Me.chkOhneRaeumlicheGliederung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOhneRaeumlicheGliederung.Location = New System.Drawing.Point(121, 277)
        Me.chkOhneRaeumlicheGliederung.Name = "chkOhneRaeumlicheGliederung"
        Me.chkOhneRaeumlicheGliederung.Size = New System.Drawing.Size(216, 17)
        Me.chkOhneRaeumlicheGliederung.TabIndex = 31
        Me.chkOhneRaeumlicheGliederung.Text = "ohne räumliche Gliederung (Los, Bauteil)"
        Me.chkOhneRaeumlicheGliederung.UseVisualStyleBackColor = True
        '
        'chkGleichePositionenZusammenfassen
        '
        Me.chkGleichePositionenZusammenfassen.AutoSize = True
        Me.chkGleichePositionenZusammenfassen.Checked = True
        Me.chkGleichePositionenZusammenfassen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGleichePositionenZusammenfassen.Location = New System.Drawing.Point(121, 254)
        Me.chkGleichePositionenZusammenfassen.Name = "chkGleichePositionenZusammenfassen"
        Me.chkGleichePositionenZusammenfassen.Size = New System.Drawing.Size(196, 17)
        Me.chkGleichePositionenZusammenfassen.TabIndex = 30
        Me.chkGleichePositionenZusammenfassen.Text = "gleiche Positionen zusammenfassen"
        Me.chkGleichePositionenZusammenfassen.UseVisualStyleBackColor = True
        '
        'chkOneLVproKG
        '
        Me.chkOneLVproKG.AutoSize = True
        Me.chkOneLVproKG.Location = New System.Drawing.Point(583, 60)
        Me.chkOneLVproKG.Name = "chkOneLVproKG"
        Me.chkOneLVproKG.Size = New System.Drawing.Size(146, 17)
        Me.chkOneLVproKG.TabIndex = 29
        Me.chkOneLVproKG.Text = "erstelle ein LV pro KG/LB"
        Me.chkOneLVproKG.UseVisualStyleBackColor = True
        '
        'chkPositionsLBNrAlsHiererchie
        '
        Me.chkPositionsLBNrAlsHiererchie.AutoSize = True
        Me.chkPositionsLBNrAlsHiererchie.Location = New System.Drawing.Point(390, 254)
        Me.chkPositionsLBNrAlsHiererchie.Name = "chkPositionsLBNrAlsHiererchie"
        Me.chkPositionsLBNrAlsHiererchie.Size = New System.Drawing.Size(276, 17)
        Me.chkPositionsLBNrAlsHiererchie.TabIndex = 28
        Me.chkPositionsLBNrAlsHiererchie.Text = "LB-Nummern aus Position als Hierarchie übernehmen"
        Me.chkPositionsLBNrAlsHiererchie.UseVisualStyleBackColor = True
        '
        'chkKGZeigeAbsolutlyAlleAuchNull
        '
        Me.chkKGZeigeAbsolutlyAlleAuchNull.AutoSize = True
        Me.chkKGZeigeAbsolutlyAlleAuchNull.Location = New System.Drawing.Point(427, 150)
        Me.chkKGZeigeAbsolutlyAlleAuchNull.Name = "chkKGZeigeAbsolutlyAlleAuchNull"
        Me.chkKGZeigeAbsolutlyAlleAuchNull.Size = New System.Drawing.Size(202, 17)
        Me.chkKGZeigeAbsolutlyAlleAuchNull.TabIndex = 27
        Me.chkKGZeigeAbsolutlyAlleAuchNull.Text = "Zeige alle KGs (auch Schätzwert = 0)"
        Me.chkKGZeigeAbsolutlyAlleAuchNull.UseVisualStyleBackColor = True
        '
        'chkMitUTs
        '
        Me.chkMitUTs.AutoSize = True
        Me.chkMitUTs.Location = New System.Drawing.Point(390, 231)
        Me.chkMitUTs.Name = "chkMitUTs"
        Me.chkMitUTs.Size = New System.Drawing.Size(239, 17)
        Me.chkMitUTs.TabIndex = 26
        Me.chkMitUTs.Text = "Untertitel anlegen für DINNR-Stellen größer 3"
        Me.chkMitUTs.UseVisualStyleBackColor = True
        '
        'chkErstelleKeineDummyPos
        '
        Me.chkErstelleKeineDummyPos.AutoSize = True
        Me.chkErstelleKeineDummyPos.Checked = True
        Me.chkErstelleKeineDummyPos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkErstelleKeineDummyPos.Location = New System.Drawing.Point(220, 231)
        Me.chkErstelleKeineDummyPos.Name = "chkErstelleKeineDummyPos"
        Me.chkErstelleKeineDummyPos.Size = New System.Drawing.Size(155, 17)
        Me.chkErstelleKeineDummyPos.TabIndex = 25
        Me.chkErstelleKeineDummyPos.Text = "nur Positionen übernehmen"
        Me.chkErstelleKeineDummyPos.UseVisualStyleBackColor = True
        '
        'chkErstelleDummyPos
        '
        Me.chkErstelleDummyPos.AutoSize = True
        Me.chkErstelleDummyPos.Location = New System.Drawing.Point(583, 269)
        Me.chkErstelleDummyPos.Name = "chkErstelleDummyPos"
        Me.chkErstelleDummyPos.Size = New System.Drawing.Size(164, 17)
        Me.chkErstelleDummyPos.TabIndex = 4
        Me.chkErstelleDummyPos.Text = "Erstelle Position für leere KGs"
        Me.chkErstelleDummyPos.UseVisualStyleBackColor = True
        Me.chkErstelleDummyPos.Visible = False
        '
        'chkKGZeigeAlleUngleichNull
        '
        Me.chkKGZeigeAlleUngleichNull.AutoSize = True
        Me.chkKGZeigeAlleUngleichNull.Location = New System.Drawing.Point(220, 150)
        Me.chkKGZeigeAlleUngleichNull.Name = "chkKGZeigeAlleUngleichNull"
        Me.chkKGZeigeAlleUngleichNull.Size = New System.Drawing.Size(182, 17)
        Me.chkKGZeigeAlleUngleichNull.TabIndex = 24
        Me.chkKGZeigeAlleUngleichNull.Text = "Zeige auch KGs ohne Positionen"
        Me.chkKGZeigeAlleUngleichNull.UseVisualStyleBackColor = True
        '
        'txtKGs
        '
        Me.txtKGs.Enabled = False
        Me.txtKGs.Location = New System.Drawing.Point(220, 170)
        Me.txtKGs.Name = "txtKGs"
        Me.txtKGs.Size = New System.Drawing.Size(515, 20)
        Me.txtKGs.TabIndex = 23
        Me.txtKGs.Text = "ALLE"
        '
        'btnKGAuswahl
        '
        Me.btnKGAuswahl.Location = New System.Drawing.Point(109, 148)
        Me.btnKGAuswahl.Name = "btnKGAuswahl"
        Me.btnKGAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnKGAuswahl.TabIndex = 22
        Me.btnKGAuswahl.Text = "KG-Auswahl ..."
        Me.btnKGAuswahl.UseVisualStyleBackColor = True
        '
        'lblGewaehlteKGs
        '
        Me.lblGewaehlteKGs.AutoSize = True
        Me.lblGewaehlteKGs.Location = New System.Drawing.Point(18, 151)
        Me.lblGewaehlteKGs.Name = "lblGewaehlteKGs"
        Me.lblGewaehlteKGs.Size = New System.Drawing.Size(73, 13)
        Me.lblGewaehlteKGs.TabIndex = 21
        Me.lblGewaehlteKGs.Text = "gewählte KGs"
        '
        'txtBTs
        '
        Me.txtBTs.Enabled = False
        Me.txtBTs.Location = New System.Drawing.Point(220, 123)
        Me.txtBTs.Name = "txtBTs"
        Me.txtBTs.Size = New System.Drawing.Size(515, 20)
        Me.txtBTs.TabIndex = 20
        Me.txtBTs.Text = "ALLE"
        '
        'btnBTAuswahl
        '
        Me.btnBTAuswahl.Location = New System.Drawing.Point(109, 122)
        Me.btnBTAuswahl.Name = "btnBTAuswahl"
        Me.btnBTAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnBTAuswahl.TabIndex = 19
        Me.btnBTAuswahl.Text = "BT-Auswahl ..."
        Me.btnBTAuswahl.UseVisualStyleBackColor = True
        '
        'lblGewaehlteBTs
        '
        Me.lblGewaehlteBTs.AutoSize = True
        Me.lblGewaehlteBTs.Location = New System.Drawing.Point(18, 125)
        Me.lblGewaehlteBTs.Name = "lblGewaehlteBTs"
        Me.lblGewaehlteBTs.Size = New System.Drawing.Size(72, 13)
        Me.lblGewaehlteBTs.TabIndex = 18
        Me.lblGewaehlteBTs.Text = "gewählte BTs"
        '
        'txtLose
        '
        Me.txtLose.Enabled = False
        Me.txtLose.Location = New System.Drawing.Point(220, 97)
        Me.txtLose.Name = "txtLose"
        Me.txtLose.Size = New System.Drawing.Size(515, 20)
        Me.txtLose.TabIndex = 17
        Me.txtLose.Text = "ALLE"
        '
        'btnLOSAuswahl
        '
        Me.btnLOSAuswahl.Location = New System.Drawing.Point(109, 96)
        Me.btnLOSAuswahl.Name = "btnLOSAuswahl"
        Me.btnLOSAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnLOSAuswahl.TabIndex = 16
        Me.btnLOSAuswahl.Text = "LOS-Auswahl ..."
        Me.btnLOSAuswahl.UseVisualStyleBackColor = True
        '
        'lblGewaelteLose
        '
        Me.lblGewaelteLose.AutoSize = True
        Me.lblGewaelteLose.Location = New System.Drawing.Point(18, 99)
        Me.lblGewaelteLose.Name = "lblGewaelteLose"
        Me.lblGewaelteLose.Size = New System.Drawing.Size(76, 13)
        Me.lblGewaelteLose.TabIndex = 15
        Me.lblGewaelteLose.Text = "gewählte Lose"
        '
        'txtLBs
        '
        Me.txtLBs.Enabled = False
        Me.txtLBs.Location = New System.Drawing.Point(220, 196)
        Me.txtLBs.Name = "txtLBs"
        Me.txtLBs.Size = New System.Drawing.Size(515, 20)
        Me.txtLBs.TabIndex = 14
        Me.txtLBs.Text = "ALLE"
        '
        'btnLBAuswahl
        '
        Me.btnLBAuswahl.Location = New System.Drawing.Point(109, 196)
        Me.btnLBAuswahl.Name = "btnLBAuswahl"
        Me.btnLBAuswahl.Size = New System.Drawing.Size(105, 20)
        Me.btnLBAuswahl.TabIndex = 13
        Me.btnLBAuswahl.Text = "LB-Auswahl ..."
        Me.btnLBAuswahl.UseVisualStyleBackColor = True
        '
        'lblGewaehlteLBs
        '
        Me.lblGewaehlteLBs.AutoSize = True
        Me.lblGewaehlteLBs.Location = New System.Drawing.Point(18, 199)
        Me.lblGewaehlteLBs.Name = "lblGewaehlteLBs"
        Me.lblGewaehlteLBs.Size = New System.Drawing.Size(71, 13)
        Me.lblGewaehlteLBs.TabIndex = 12
        Me.lblGewaehlteLBs.Text = "gewählte LBs"
        '
        'btnLVAuswahl
        '
        Me.btnLVAuswahl.Location = New System.Drawing.Point(550, 57)
        Me.btnLVAuswahl.Name = "btnLVAuswahl"
        Me.btnLVAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnLVAuswahl.TabIndex = 11
        Me.btnLVAuswahl.Text = "..."
        Me.btnLVAuswahl.UseVisualStyleBackColor = True
        '
        'txtLVBez
        '
        Me.txtLVBez.Location = New System.Drawing.Point(220, 57)
        Me.txtLVBez.Name = "txtLVBez"
        Me.txtLVBez.Size = New System.Drawing.Size(324, 20)
        Me.txtLVBez.TabIndex = 5
        '
        'txtLVNr
        '
        Me.txtLVNr.Location = New System.Drawing.Point(109, 57)
        Me.txtLVNr.MaxLength = 20
        Me.txtLVNr.Name = "txtLVNr"
        Me.txtLVNr.Size = New System.Drawing.Size(105, 20)
        Me.txtLVNr.TabIndex = 4
        '
        'lblZielLVNr
        '
        Me.lblZielLVNr.AutoSize = True
        Me.lblZielLVNr.Location = New System.Drawing.Point(21, 60)
        Me.lblZielLVNr.Name = "lblZielLVNr"
        Me.lblZielLVNr.Size = New System.Drawing.Size(60, 13)
        Me.lblZielLVNr.TabIndex = 3
        Me.lblZielLVNr.Text = "Ziel-LV-Nr.:"
        '
        'txtProBez
        '
        Me.txtProBez.Enabled = False
        Me.txtProBez.Location = New System.Drawing.Point(220, 31)
        Me.txtProBez.Name = "txtProBez"
        Me.txtProBez.Size = New System.Drawing.Size(515, 20)
        Me.txtProBez.TabIndex = 2
        '
        'txtProNr
        '
        Me.txtProNr.Enabled = False
        Me.txtProNr.Location = New System.Drawing.Point(109, 31)
        Me.txtProNr.Name = "txtProNr"
        Me.txtProNr.Size = New System.Drawing.Size(105, 20)
        Me.txtProNr.TabIndex = 1
        '
        'lblProjektNr
        '
        Me.lblProjektNr.AutoSize = True
        Me.lblProjektNr.Location = New System.Drawing.Point(21, 34)
        Me.lblProjektNr.Name = "lblProjektNr"
        Me.lblProjektNr.Size = New System.Drawing.Size(60, 13)
        Me.lblProjektNr.TabIndex = 0
        Me.lblProjektNr.Text = "Projekt-Nr.:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(30, 344)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(480, 14)
        Me.ProgressBar1.TabIndex = 4
        '
        'frmBKBNet2LV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 375)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.grbMain)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnLVErstellen)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBKBNet2LV"
        Me.Text = "Erzeuge LV aus Schätzung"
        Me.grbMain.ResumeLayout(False)
        Me.grbMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnLVErstellen As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents chbAvaStarten As System.Windows.Forms.CheckBox
    Friend WithEvents grbMain As System.Windows.Forms.GroupBox
    Friend WithEvents txtLVBez As System.Windows.Forms.TextBox
    Friend WithEvents txtLVNr As System.Windows.Forms.TextBox
    Friend WithEvents lblZielLVNr As System.Windows.Forms.Label
    Friend WithEvents txtProBez As System.Windows.Forms.TextBox
    Friend WithEvents txtProNr As System.Windows.Forms.TextBox
    Friend WithEvents lblProjektNr As System.Windows.Forms.Label
    Friend WithEvents lblGewaehlteLBs As System.Windows.Forms.Label
    Friend WithEvents btnLVAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtLBs As System.Windows.Forms.TextBox
    Friend WithEvents btnLBAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtBTs As System.Windows.Forms.TextBox
    Friend WithEvents btnBTAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaehlteBTs As System.Windows.Forms.Label
    Friend WithEvents txtLose As System.Windows.Forms.TextBox
    Friend WithEvents btnLOSAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaelteLose As System.Windows.Forms.Label
    Friend WithEvents txtKGs As System.Windows.Forms.TextBox
    Friend WithEvents btnKGAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaehlteKGs As System.Windows.Forms.Label
    Friend WithEvents chkKGZeigeAlleUngleichNull As System.Windows.Forms.CheckBox
    Friend WithEvents chkErstelleDummyPos As System.Windows.Forms.CheckBox
    Friend WithEvents chkErstelleKeineDummyPos As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitUTs As System.Windows.Forms.CheckBox
    Friend WithEvents chkKGZeigeAbsolutlyAlleAuchNull As System.Windows.Forms.CheckBox
    Friend WithEvents chkPositionsLBNrAlsHiererchie As CheckBox
    Friend WithEvents chkOneLVproKG As CheckBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents chkGleichePositionenZusammenfassen As CheckBox
    Friend WithEvents chkOhneRaeumlicheGliederung As CheckBox
    Friend WithEvents chkMassenAnlegen As CheckBox
End Class
