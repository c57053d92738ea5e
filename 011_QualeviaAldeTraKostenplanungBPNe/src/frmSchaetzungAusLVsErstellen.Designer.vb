<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchaetzungAusLVsErstellen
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
        Me.grbSortierung = New System.Windows.Forms.GroupBox
        Me.txtKGArtBez = New System.Windows.Forms.TextBox
        Me.cobKGArt = New System.Windows.Forms.ComboBox
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grbKostenberechnung = New System.Windows.Forms.GroupBox
        Me.rabMitAktuellemKostenstand = New System.Windows.Forms.RadioButton
        Me.rabMitVerbauterMenge = New System.Windows.Forms.RadioButton
        Me.rabMitAuftragsMenge = New System.Windows.Forms.RadioButton
        Me.rabMitLVMenge = New System.Windows.Forms.RadioButton
        Me.grbProjekt = New System.Windows.Forms.GroupBox
        Me.btnPRJAuswahl = New System.Windows.Forms.Button
        Me.txtProBez = New System.Windows.Forms.TextBox
        Me.txtProNr = New System.Windows.Forms.TextBox
        Me.txtBezeichnung = New System.Windows.Forms.TextBox
        Me.grbSchaetzung = New System.Windows.Forms.GroupBox
        Me.chkSchaetzungAKTIVsetzen = New System.Windows.Forms.CheckBox
        Me.grpboxBruttoNetto = New System.Windows.Forms.GroupBox
        Me.rbNetto = New System.Windows.Forms.RadioButton
        Me.rbBrutto = New System.Windows.Forms.RadioButton
        Me.lblBezeichnung = New System.Windows.Forms.Label
        Me.btnLVAuswahl = New System.Windows.Forms.Button
        Me.txtLVNrs = New System.Windows.Forms.TextBox
        Me.grbLVNrs = New System.Windows.Forms.GroupBox
        Me.chbMitBTGliederung = New System.Windows.Forms.CheckBox
        Me.chbMitLosGliederung = New System.Windows.Forms.CheckBox
        Me.chkMitPositionen = New System.Windows.Forms.CheckBox
        Me.grbSortierung.SuspendLayout()
        Me.grbKostenberechnung.SuspendLayout()
        Me.grbProjekt.SuspendLayout()
        Me.grbSchaetzung.SuspendLayout()
        Me.grpboxBruttoNetto.SuspendLayout()
        Me.grbLVNrs.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbSortierung
        '
        Me.grbSortierung.Controls.Add(Me.txtKGArtBez)
        Me.grbSortierung.Controls.Add(Me.cobKGArt)
        Me.grbSortierung.Location = New System.Drawing.Point(12, 373)
        Me.grbSortierung.Name = "grbSortierung"
        Me.grbSortierung.Size = New System.Drawing.Size(549, 52)
        Me.grbSortierung.TabIndex = 11
        Me.grbSortierung.TabStop = False
        Me.grbSortierung.Text = "Sortierung nach"
        '
        'txtKGArtBez
        '
        Me.txtKGArtBez.Enabled = False
        Me.txtKGArtBez.Location = New System.Drawing.Point(163, 19)
        Me.txtKGArtBez.Name = "txtKGArtBez"
        Me.txtKGArtBez.Size = New System.Drawing.Size(380, 20)
        Me.txtKGArtBez.TabIndex = 1
        '
        'cobKGArt
        '
        Me.cobKGArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobKGArt.FormattingEnabled = True
        Me.cobKGArt.Location = New System.Drawing.Point(20, 19)
        Me.cobKGArt.Name = "cobKGArt"
        Me.cobKGArt.Size = New System.Drawing.Size(137, 21)
        Me.cobKGArt.TabIndex = 0
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(478, 440)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(82, 25)
        Me.btnAbbruch.TabIndex = 10
        Me.btnAbbruch.Text = "&Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(381, 440)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 25)
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'grbKostenberechnung
        '
        Me.grbKostenberechnung.Controls.Add(Me.rabMitAktuellemKostenstand)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitVerbauterMenge)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitAuftragsMenge)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitLVMenge)
        Me.grbKostenberechnung.Location = New System.Drawing.Point(12, 277)
        Me.grbKostenberechnung.Name = "grbKostenberechnung"
        Me.grbKostenberechnung.Size = New System.Drawing.Size(549, 90)
        Me.grbKostenberechnung.TabIndex = 7
        Me.grbKostenberechnung.TabStop = False
        Me.grbKostenberechnung.Text = "Kostenberechnung"
        '
        'rabMitAktuellemKostenstand
        '
        Me.rabMitAktuellemKostenstand.AutoSize = True
        Me.rabMitAktuellemKostenstand.Location = New System.Drawing.Point(260, 51)
        Me.rabMitAktuellemKostenstand.Name = "rabMitAktuellemKostenstand"
        Me.rabMitAktuellemKostenstand.Size = New System.Drawing.Size(148, 17)
        Me.rabMitAktuellemKostenstand.TabIndex = 3
        Me.rabMitAktuellemKostenstand.Text = "mit aktuellem Kostenstand"
        Me.rabMitAktuellemKostenstand.UseVisualStyleBackColor = True
        '
        'rabMitVerbauterMenge
        '
        Me.rabMitVerbauterMenge.AutoSize = True
        Me.rabMitVerbauterMenge.Location = New System.Drawing.Point(260, 28)
        Me.rabMitVerbauterMenge.Name = "rabMitVerbauterMenge"
        Me.rabMitVerbauterMenge.Size = New System.Drawing.Size(176, 17)
        Me.rabMitVerbauterMenge.TabIndex = 2
        Me.rabMitVerbauterMenge.Text = "mit Rechnungsprüfungssummen"
        Me.rabMitVerbauterMenge.UseVisualStyleBackColor = True
        '
        'rabMitAuftragsMenge
        '
        Me.rabMitAuftragsMenge.AutoSize = True
        Me.rabMitAuftragsMenge.Location = New System.Drawing.Point(20, 51)
        Me.rabMitAuftragsMenge.Name = "rabMitAuftragsMenge"
        Me.rabMitAuftragsMenge.Size = New System.Drawing.Size(119, 17)
        Me.rabMitAuftragsMenge.TabIndex = 1
        Me.rabMitAuftragsMenge.Text = "mit Auftragssummen"
        Me.rabMitAuftragsMenge.UseVisualStyleBackColor = True
        '
        'rabMitLVMenge
        '
        Me.rabMitLVMenge.AutoSize = True
        Me.rabMitLVMenge.Checked = True
        Me.rabMitLVMenge.Location = New System.Drawing.Point(20, 28)
        Me.rabMitLVMenge.Name = "rabMitLVMenge"
        Me.rabMitLVMenge.Size = New System.Drawing.Size(98, 17)
        Me.rabMitLVMenge.TabIndex = 0
        Me.rabMitLVMenge.TabStop = True
        Me.rabMitLVMenge.Text = "mit LV-Summen"
        Me.rabMitLVMenge.UseVisualStyleBackColor = True
        '
        'grbProjekt
        '
        Me.grbProjekt.Controls.Add(Me.btnPRJAuswahl)
        Me.grbProjekt.Controls.Add(Me.txtProBez)
        Me.grbProjekt.Controls.Add(Me.txtProNr)
        Me.grbProjekt.Location = New System.Drawing.Point(12, 138)
        Me.grbProjekt.Name = "grbProjekt"
        Me.grbProjekt.Size = New System.Drawing.Size(549, 52)
        Me.grbProjekt.TabIndex = 6
        Me.grbProjekt.TabStop = False
        Me.grbProjekt.Text = "Quell-Projekt"
        '
        'btnPRJAuswahl
        '
        Me.btnPRJAuswahl.Location = New System.Drawing.Point(519, 19)
        Me.btnPRJAuswahl.Name = "btnPRJAuswahl"
        Me.btnPRJAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnPRJAuswahl.TabIndex = 12
        Me.btnPRJAuswahl.Text = "..."
        Me.btnPRJAuswahl.UseVisualStyleBackColor = True
        '
        'txtProBez
        '
        Me.txtProBez.Enabled = False
        Me.txtProBez.Location = New System.Drawing.Point(163, 19)
        Me.txtProBez.Name = "txtProBez"
        Me.txtProBez.Size = New System.Drawing.Size(350, 20)
        Me.txtProBez.TabIndex = 1
        '
        'txtProNr
        '
        Me.txtProNr.Enabled = False
        Me.txtProNr.Location = New System.Drawing.Point(18, 19)
        Me.txtProNr.Name = "txtProNr"
        Me.txtProNr.Size = New System.Drawing.Size(139, 20)
        Me.txtProNr.TabIndex = 0
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Location = New System.Drawing.Point(163, 19)
        Me.txtBezeichnung.MaxLength = 255
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(380, 20)
        Me.txtBezeichnung.TabIndex = 12
        '
        'grbSchaetzung
        '
        Me.grbSchaetzung.Controls.Add(Me.chkSchaetzungAKTIVsetzen)
        Me.grbSchaetzung.Controls.Add(Me.grpboxBruttoNetto)
        Me.grbSchaetzung.Controls.Add(Me.lblBezeichnung)
        Me.grbSchaetzung.Controls.Add(Me.txtBezeichnung)
        Me.grbSchaetzung.Location = New System.Drawing.Point(12, 12)
        Me.grbSchaetzung.Name = "grbSchaetzung"
        Me.grbSchaetzung.Size = New System.Drawing.Size(549, 120)
        Me.grbSchaetzung.TabIndex = 13
        Me.grbSchaetzung.TabStop = False
        Me.grbSchaetzung.Text = "Schätzung"
        '
        'chkSchaetzungAKTIVsetzen
        '
        Me.chkSchaetzungAKTIVsetzen.AutoSize = True
        Me.chkSchaetzungAKTIVsetzen.Location = New System.Drawing.Point(397, 72)
        Me.chkSchaetzungAKTIVsetzen.Name = "chkSchaetzungAKTIVsetzen"
        Me.chkSchaetzungAKTIVsetzen.Size = New System.Drawing.Size(145, 17)
        Me.chkSchaetzungAKTIVsetzen.TabIndex = 15
        Me.chkSchaetzungAKTIVsetzen.Text = "Schätzung AKTIV setzen"
        Me.chkSchaetzungAKTIVsetzen.UseVisualStyleBackColor = True
        '
        'grpboxBruttoNetto
        '
        Me.grpboxBruttoNetto.Controls.Add(Me.rbNetto)
        Me.grpboxBruttoNetto.Controls.Add(Me.rbBrutto)
        Me.grpboxBruttoNetto.Location = New System.Drawing.Point(20, 53)
        Me.grpboxBruttoNetto.Name = "grpboxBruttoNetto"
        Me.grpboxBruttoNetto.Size = New System.Drawing.Size(247, 47)
        Me.grpboxBruttoNetto.TabIndex = 14
        Me.grpboxBruttoNetto.TabStop = False
        Me.grpboxBruttoNetto.Text = "Werteingabe erfolgt"
        '
        'rbNetto
        '
        Me.rbNetto.AutoSize = True
        Me.rbNetto.Location = New System.Drawing.Point(35, 19)
        Me.rbNetto.Name = "rbNetto"
        Me.rbNetto.Size = New System.Drawing.Size(62, 17)
        Me.rbNetto.TabIndex = 1
        Me.rbNetto.Text = "NETTO"
        Me.rbNetto.UseVisualStyleBackColor = True
        '
        'rbBrutto
        '
        Me.rbBrutto.AutoSize = True
        Me.rbBrutto.Checked = True
        Me.rbBrutto.Location = New System.Drawing.Point(143, 19)
        Me.rbBrutto.Name = "rbBrutto"
        Me.rbBrutto.Size = New System.Drawing.Size(70, 17)
        Me.rbBrutto.TabIndex = 0
        Me.rbBrutto.TabStop = True
        Me.rbBrutto.Text = "BRUTTO"
        Me.rbBrutto.UseVisualStyleBackColor = True
        '
        'lblBezeichnung
        '
        Me.lblBezeichnung.AutoSize = True
        Me.lblBezeichnung.Location = New System.Drawing.Point(17, 22)
        Me.lblBezeichnung.Name = "lblBezeichnung"
        Me.lblBezeichnung.Size = New System.Drawing.Size(69, 13)
        Me.lblBezeichnung.TabIndex = 13
        Me.lblBezeichnung.Text = "Bezeichnung"
        '
        'btnLVAuswahl
        '
        Me.btnLVAuswahl.Location = New System.Drawing.Point(518, 18)
        Me.btnLVAuswahl.Name = "btnLVAuswahl"
        Me.btnLVAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnLVAuswahl.TabIndex = 17
        Me.btnLVAuswahl.Text = "..."
        Me.btnLVAuswahl.UseVisualStyleBackColor = True
        '
        'txtLVNrs
        '
        Me.txtLVNrs.Enabled = False
        Me.txtLVNrs.Location = New System.Drawing.Point(18, 19)
        Me.txtLVNrs.MaxLength = 20
        Me.txtLVNrs.Name = "txtLVNrs"
        Me.txtLVNrs.Size = New System.Drawing.Size(495, 20)
        Me.txtLVNrs.TabIndex = 15
        '
        'grbLVNrs
        '
        Me.grbLVNrs.Controls.Add(Me.chkMitPositionen)
        Me.grbLVNrs.Controls.Add(Me.chbMitBTGliederung)
        Me.grbLVNrs.Controls.Add(Me.chbMitLosGliederung)
        Me.grbLVNrs.Controls.Add(Me.txtLVNrs)
        Me.grbLVNrs.Controls.Add(Me.btnLVAuswahl)
        Me.grbLVNrs.Location = New System.Drawing.Point(12, 196)
        Me.grbLVNrs.Name = "grbLVNrs"
        Me.grbLVNrs.Size = New System.Drawing.Size(548, 75)
        Me.grbLVNrs.TabIndex = 18
        Me.grbLVNrs.TabStop = False
        Me.grbLVNrs.Text = "Quell-LVs"
        '
        'chbMitBTGliederung
        '
        Me.chbMitBTGliederung.AutoSize = True
        Me.chbMitBTGliederung.Checked = True
        Me.chbMitBTGliederung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbMitBTGliederung.Location = New System.Drawing.Point(163, 45)
        Me.chbMitBTGliederung.Name = "chbMitBTGliederung"
        Me.chbMitBTGliederung.Size = New System.Drawing.Size(124, 17)
        Me.chbMitBTGliederung.TabIndex = 19
        Me.chbMitBTGliederung.Text = "Mit Bauteilgliederung"
        Me.chbMitBTGliederung.UseVisualStyleBackColor = True
        '
        'chbMitLosGliederung
        '
        Me.chbMitLosGliederung.AutoSize = True
        Me.chbMitLosGliederung.Checked = True
        Me.chbMitLosGliederung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbMitLosGliederung.Location = New System.Drawing.Point(18, 45)
        Me.chbMitLosGliederung.Name = "chbMitLosGliederung"
        Me.chbMitLosGliederung.Size = New System.Drawing.Size(109, 17)
        Me.chbMitLosGliederung.TabIndex = 18
        Me.chbMitLosGliederung.Text = "Mit Losgliederung"
        Me.chbMitLosGliederung.UseVisualStyleBackColor = True
        '
        'chkMitPositionen
        '
        Me.chkMitPositionen.AutoSize = True
        Me.chkMitPositionen.Location = New System.Drawing.Point(317, 45)
        Me.chkMitPositionen.Name = "chkMitPositionen"
        Me.chkMitPositionen.Size = New System.Drawing.Size(95, 17)
        Me.chkMitPositionen.TabIndex = 20
        Me.chkMitPositionen.Text = "Mit Positionen "
        Me.chkMitPositionen.UseVisualStyleBackColor = True
        '
        'frmSchaetzungAusLVsErstellen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(565, 477)
        Me.Controls.Add(Me.grbLVNrs)
        Me.Controls.Add(Me.grbSchaetzung)
        Me.Controls.Add(Me.grbSortierung)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grbKostenberechnung)
        Me.Controls.Add(Me.grbProjekt)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(581, 515)
        Me.MinimumSize = New System.Drawing.Size(581, 515)
        Me.Name = "frmSchaetzungAusLVsErstellen"
        Me.Text = "Schätzung erstellen aus LVs"
        Me.grbSortierung.ResumeLayout(False)
        Me.grbSortierung.PerformLayout()
        Me.grbKostenberechnung.ResumeLayout(False)
        Me.grbKostenberechnung.PerformLayout()
        Me.grbProjekt.ResumeLayout(False)
        Me.grbProjekt.PerformLayout()
        Me.grbSchaetzung.ResumeLayout(False)
        Me.grbSchaetzung.PerformLayout()
        Me.grpboxBruttoNetto.ResumeLayout(False)
        Me.grpboxBruttoNetto.PerformLayout()
        Me.grbLVNrs.ResumeLayout(False)
        Me.grbLVNrs.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbSortierung As System.Windows.Forms.GroupBox
    Friend WithEvents txtKGArtBez As System.Windows.Forms.TextBox
    Friend WithEvents cobKGArt As System.Windows.Forms.ComboBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grbKostenberechnung As System.Windows.Forms.GroupBox
    Friend WithEvents rabMitAktuellemKostenstand As System.Windows.Forms.RadioButton
    Friend WithEvents rabMitVerbauterMenge As System.Windows.Forms.RadioButton
    Friend WithEvents rabMitAuftragsMenge As System.Windows.Forms.RadioButton
    Friend WithEvents rabMitLVMenge As System.Windows.Forms.RadioButton
    Friend WithEvents grbProjekt As System.Windows.Forms.GroupBox
    Friend WithEvents btnPRJAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtProBez As System.Windows.Forms.TextBox
    Friend WithEvents txtProNr As System.Windows.Forms.TextBox
    Friend WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents grbSchaetzung As System.Windows.Forms.GroupBox
    Friend WithEvents chkSchaetzungAKTIVsetzen As System.Windows.Forms.CheckBox
    Friend WithEvents grpboxBruttoNetto As System.Windows.Forms.GroupBox
    Friend WithEvents rbNetto As System.Windows.Forms.RadioButton
    Friend WithEvents rbBrutto As System.Windows.Forms.RadioButton
    Friend WithEvents lblBezeichnung As System.Windows.Forms.Label
    Friend WithEvents btnLVAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtLVNrs As System.Windows.Forms.TextBox
    Friend WithEvents grbLVNrs As System.Windows.Forms.GroupBox
    Friend WithEvents chbMitBTGliederung As System.Windows.Forms.CheckBox
    Friend WithEvents chbMitLosGliederung As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitPositionen As System.Windows.Forms.CheckBox
End Class
