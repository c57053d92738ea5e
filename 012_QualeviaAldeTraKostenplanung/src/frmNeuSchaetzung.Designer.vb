<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNeuSchaetzung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNeuSchaetzung))
        Me.lblBezeichnung = New System.Windows.Forms.Label()
        Me.txtBezeichnung = New System.Windows.Forms.TextBox()
        Me.grpboxBruttoNetto = New System.Windows.Forms.GroupBox()
        Me.rbNetto = New System.Windows.Forms.RadioButton()
        Me.rbBrutto = New System.Windows.Forms.RadioButton()
        Me.grpboxEigenschaften = New System.Windows.Forms.GroupBox()
        Me.btnWaehrung = New System.Windows.Forms.Button()
        Me.lblProzSign = New System.Windows.Forms.Label()
        Me.txtMWSt = New System.Windows.Forms.TextBox()
        Me.lblMWSt = New System.Windows.Forms.Label()
        Me.txtWaehrung = New System.Windows.Forms.TextBox()
        Me.lblWaehrung = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.chkSchaetzungAKTIVsetzen = New System.Windows.Forms.CheckBox()
        Me.grpboxOptionalesLosBT = New System.Windows.Forms.GroupBox()
        Me.lblBTBez = New System.Windows.Forms.Label()
        Me.lblBTNr = New System.Windows.Forms.Label()
        Me.lblLosBez = New System.Windows.Forms.Label()
        Me.lblLosNr = New System.Windows.Forms.Label()
        Me.txtBTBez = New System.Windows.Forms.TextBox()
        Me.txtBTNr = New System.Windows.Forms.TextBox()
        Me.txtLosBez = New System.Windows.Forms.TextBox()
        Me.txtLosNr = New System.Windows.Forms.TextBox()
        Me.lblSchaetzungsphase = New System.Windows.Forms.Label()
        Me.cobSchaetzungsphase = New System.Windows.Forms.ComboBox()
        Me.grpboxBruttoNetto.SuspendLayout()
        Me.grpboxEigenschaften.SuspendLayout()
        Me.grpboxOptionalesLosBT.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBezeichnung
        '
        Me.lblBezeichnung.AutoSize = True
        Me.lblBezeichnung.Location = New System.Drawing.Point(17, 24)
        Me.lblBezeichnung.Name = "lblBezeichnung"
        Me.lblBezeichnung.Size = New System.Drawing.Size(69, 13)
        Me.lblBezeichnung.TabIndex = 0
        Me.lblBezeichnung.Text = "Bezeichnung"
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Location = New System.Drawing.Point(109, 21)
        Me.txtBezeichnung.MaxLength = 255
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(351, 20)
        Me.txtBezeichnung.TabIndex = 1
        '
        'grpboxBruttoNetto
        '
        Me.grpboxBruttoNetto.Controls.Add(Me.rbNetto)
        Me.grpboxBruttoNetto.Controls.Add(Me.rbBrutto)
        Me.grpboxBruttoNetto.Location = New System.Drawing.Point(22, 63)
        Me.grpboxBruttoNetto.Name = "grpboxBruttoNetto"
        Me.grpboxBruttoNetto.Size = New System.Drawing.Size(130, 96)
        Me.grpboxBruttoNetto.TabIndex = 2
        Me.grpboxBruttoNetto.TabStop = False
        Me.grpboxBruttoNetto.Text = "Werteingabe erfolgt"
        '
        'rbNetto
        '
        Me.rbNetto.AutoSize = True
        Me.rbNetto.Location = New System.Drawing.Point(27, 29)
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
        Me.rbBrutto.Location = New System.Drawing.Point(27, 53)
        Me.rbBrutto.Name = "rbBrutto"
        Me.rbBrutto.Size = New System.Drawing.Size(70, 17)
        Me.rbBrutto.TabIndex = 0
        Me.rbBrutto.TabStop = True
        Me.rbBrutto.Text = "BRUTTO"
        Me.rbBrutto.UseVisualStyleBackColor = True
        '
        'grpboxEigenschaften
        '
        Me.grpboxEigenschaften.Controls.Add(Me.btnWaehrung)
        Me.grpboxEigenschaften.Controls.Add(Me.lblProzSign)
        Me.grpboxEigenschaften.Controls.Add(Me.txtMWSt)
        Me.grpboxEigenschaften.Controls.Add(Me.lblMWSt)
        Me.grpboxEigenschaften.Controls.Add(Me.txtWaehrung)
        Me.grpboxEigenschaften.Controls.Add(Me.lblWaehrung)
        Me.grpboxEigenschaften.Location = New System.Drawing.Point(158, 63)
        Me.grpboxEigenschaften.Name = "grpboxEigenschaften"
        Me.grpboxEigenschaften.Size = New System.Drawing.Size(302, 96)
        Me.grpboxEigenschaften.TabIndex = 3
        Me.grpboxEigenschaften.TabStop = False
        Me.grpboxEigenschaften.Text = "Eigenschaften"
        '
        'btnWaehrung
        '
        Me.btnWaehrung.Location = New System.Drawing.Point(238, 28)
        Me.btnWaehrung.Name = "btnWaehrung"
        Me.btnWaehrung.Size = New System.Drawing.Size(24, 20)
        Me.btnWaehrung.TabIndex = 6
        Me.btnWaehrung.Text = "..."
        Me.btnWaehrung.UseVisualStyleBackColor = True
        '
        'lblProzSign
        '
        Me.lblProzSign.AutoSize = True
        Me.lblProzSign.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProzSign.Location = New System.Drawing.Point(241, 55)
        Me.lblProzSign.Name = "lblProzSign"
        Me.lblProzSign.Size = New System.Drawing.Size(21, 17)
        Me.lblProzSign.TabIndex = 4
        Me.lblProzSign.Text = "%"
        Me.lblProzSign.Visible = False
        '
        'txtMWSt
        '
        Me.txtMWSt.Location = New System.Drawing.Point(186, 52)
        Me.txtMWSt.MaxLength = 6
        Me.txtMWSt.Name = "txtMWSt"
        Me.txtMWSt.Size = New System.Drawing.Size(49, 20)
        Me.txtMWSt.TabIndex = 3
        Me.txtMWSt.Text = "19,00"
        Me.txtMWSt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMWSt.Visible = False
        '
        'lblMWSt
        '
        Me.lblMWSt.Location = New System.Drawing.Point(18, 55)
        Me.lblMWSt.Name = "lblMWSt"
        Me.lblMWSt.Size = New System.Drawing.Size(154, 28)
        Me.lblMWSt.TabIndex = 2
        Me.lblMWSt.Text = "MWSt-Satz" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Lose, Bauteile, freie Eingaben)"
        Me.lblMWSt.Visible = False
        '
        'txtWaehrung
        '
        Me.txtWaehrung.Location = New System.Drawing.Point(186, 28)
        Me.txtWaehrung.MaxLength = 3
        Me.txtWaehrung.Name = "txtWaehrung"
        Me.txtWaehrung.Size = New System.Drawing.Size(49, 20)
        Me.txtWaehrung.TabIndex = 1
        Me.txtWaehrung.Text = "€"
        Me.txtWaehrung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblWaehrung
        '
        Me.lblWaehrung.AutoSize = True
        Me.lblWaehrung.Location = New System.Drawing.Point(18, 32)
        Me.lblWaehrung.Name = "lblWaehrung"
        Me.lblWaehrung.Size = New System.Drawing.Size(51, 13)
        Me.lblWaehrung.TabIndex = 0
        Me.lblWaehrung.Text = "Währung"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(246, 374)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(104, 26)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(356, 374)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(104, 26)
        Me.btnAbbruch.TabIndex = 5
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'chkSchaetzungAKTIVsetzen
        '
        Me.chkSchaetzungAKTIVsetzen.AutoSize = True
        Me.chkSchaetzungAKTIVsetzen.Checked = True
        Me.chkSchaetzungAKTIVsetzen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSchaetzungAKTIVsetzen.Location = New System.Drawing.Point(158, 170)
        Me.chkSchaetzungAKTIVsetzen.Name = "chkSchaetzungAKTIVsetzen"
        Me.chkSchaetzungAKTIVsetzen.Size = New System.Drawing.Size(145, 17)
        Me.chkSchaetzungAKTIVsetzen.TabIndex = 6
        Me.chkSchaetzungAKTIVsetzen.Text = "Schätzung AKTIV setzen"
        Me.chkSchaetzungAKTIVsetzen.UseVisualStyleBackColor = True
        '
        'grpboxOptionalesLosBT
        '
        Me.grpboxOptionalesLosBT.Controls.Add(Me.lblBTBez)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.lblBTNr)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.lblLosBez)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.lblLosNr)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.txtBTBez)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.txtBTNr)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.txtLosBez)
        Me.grpboxOptionalesLosBT.Controls.Add(Me.txtLosNr)
        Me.grpboxOptionalesLosBT.Location = New System.Drawing.Point(25, 225)
        Me.grpboxOptionalesLosBT.Name = "grpboxOptionalesLosBT"
        Me.grpboxOptionalesLosBT.Size = New System.Drawing.Size(435, 121)
        Me.grpboxOptionalesLosBT.TabIndex = 7
        Me.grpboxOptionalesLosBT.TabStop = False
        Me.grpboxOptionalesLosBT.Text = "Optionales Los und Bauteil"
        '
        'lblBTBez
        '
        Me.lblBTBez.AutoSize = True
        Me.lblBTBez.Location = New System.Drawing.Point(130, 67)
        Me.lblBTBez.Name = "lblBTBez"
        Me.lblBTBez.Size = New System.Drawing.Size(104, 13)
        Me.lblBTBez.TabIndex = 9
        Me.lblBTBez.Text = "Bauteil Bezeichnung"
        '
        'lblBTNr
        '
        Me.lblBTNr.AutoSize = True
        Me.lblBTNr.Location = New System.Drawing.Point(21, 67)
        Me.lblBTNr.Name = "lblBTNr"
        Me.lblBTNr.Size = New System.Drawing.Size(56, 13)
        Me.lblBTNr.TabIndex = 8
        Me.lblBTNr.Text = "Bauteil-Nr."
        '
        'lblLosBez
        '
        Me.lblLosBez.AutoSize = True
        Me.lblLosBez.Location = New System.Drawing.Point(130, 25)
        Me.lblLosBez.Name = "lblLosBez"
        Me.lblLosBez.Size = New System.Drawing.Size(89, 13)
        Me.lblLosBez.TabIndex = 7
        Me.lblLosBez.Text = "Los Bezeichnung"
        '
        'lblLosNr
        '
        Me.lblLosNr.AutoSize = True
        Me.lblLosNr.Location = New System.Drawing.Point(21, 25)
        Me.lblLosNr.Name = "lblLosNr"
        Me.lblLosNr.Size = New System.Drawing.Size(41, 13)
        Me.lblLosNr.TabIndex = 6
        Me.lblLosNr.Text = "Los-Nr."
        '
        'txtBTBez
        '
        Me.txtBTBez.Location = New System.Drawing.Point(133, 83)
        Me.txtBTBez.MaxLength = 50
        Me.txtBTBez.Name = "txtBTBez"
        Me.txtBTBez.Size = New System.Drawing.Size(284, 20)
        Me.txtBTBez.TabIndex = 5
        '
        'txtBTNr
        '
        Me.txtBTNr.Location = New System.Drawing.Point(24, 83)
        Me.txtBTNr.MaxLength = 3
        Me.txtBTNr.Name = "txtBTNr"
        Me.txtBTNr.Size = New System.Drawing.Size(103, 20)
        Me.txtBTNr.TabIndex = 4
        '
        'txtLosBez
        '
        Me.txtLosBez.Location = New System.Drawing.Point(133, 41)
        Me.txtLosBez.MaxLength = 50
        Me.txtLosBez.Name = "txtLosBez"
        Me.txtLosBez.Size = New System.Drawing.Size(284, 20)
        Me.txtLosBez.TabIndex = 3
        '
        'txtLosNr
        '
        Me.txtLosNr.Location = New System.Drawing.Point(24, 41)
        Me.txtLosNr.MaxLength = 3
        Me.txtLosNr.Name = "txtLosNr"
        Me.txtLosNr.Size = New System.Drawing.Size(103, 20)
        Me.txtLosNr.TabIndex = 2
        '
        'lblSchaetzungsphase
        '
        Me.lblSchaetzungsphase.AutoSize = True
        Me.lblSchaetzungsphase.Location = New System.Drawing.Point(46, 196)
        Me.lblSchaetzungsphase.Name = "lblSchaetzungsphase"
        Me.lblSchaetzungsphase.Size = New System.Drawing.Size(92, 13)
        Me.lblSchaetzungsphase.TabIndex = 8
        Me.lblSchaetzungsphase.Text = "Schätzungsphase"
        '
        'cobSchaetzungsphase
        '
        Me.cobSchaetzungsphase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobSchaetzungsphase.FormattingEnabled = True
        Me.cobSchaetzungsphase.Location = New System.Drawing.Point(158, 193)
        Me.cobSchaetzungsphase.Name = "cobSchaetzungsphase"
        Me.cobSchaetzungsphase.Size = New System.Drawing.Size(301, 21)
        Me.cobSchaetzungsphase.TabIndex = 9
        '
        'frmNeuSchaetzung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(483, 412)
        Me.Controls.Add(Me.cobSchaetzungsphase)
        Me.Controls.Add(Me.lblSchaetzungsphase)
        Me.Controls.Add(Me.grpboxOptionalesLosBT)
        Me.Controls.Add(Me.chkSchaetzungAKTIVsetzen)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpboxEigenschaften)
        Me.Controls.Add(Me.grpboxBruttoNetto)
        Me.Controls.Add(Me.txtBezeichnung)
        Me.Controls.Add(Me.lblBezeichnung)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNeuSchaetzung"
        Me.Text = "Neue Schätzung"
        Me.grpboxBruttoNetto.ResumeLayout(False)
        Me.grpboxBruttoNetto.PerformLayout()
        Me.grpboxEigenschaften.ResumeLayout(False)
        Me.grpboxEigenschaften.PerformLayout()
        Me.grpboxOptionalesLosBT.ResumeLayout(False)
        Me.grpboxOptionalesLosBT.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBezeichnung As System.Windows.Forms.Label
    Friend WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents grpboxBruttoNetto As System.Windows.Forms.GroupBox
    Friend WithEvents rbNetto As System.Windows.Forms.RadioButton
    Friend WithEvents rbBrutto As System.Windows.Forms.RadioButton
    Friend WithEvents grpboxEigenschaften As System.Windows.Forms.GroupBox
    Friend WithEvents lblWaehrung As System.Windows.Forms.Label
    Friend WithEvents txtWaehrung As System.Windows.Forms.TextBox
    Friend WithEvents lblMWSt As System.Windows.Forms.Label
    Friend WithEvents lblProzSign As System.Windows.Forms.Label
    Friend WithEvents txtMWSt As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnWaehrung As System.Windows.Forms.Button
    Friend WithEvents chkSchaetzungAKTIVsetzen As System.Windows.Forms.CheckBox
    Friend WithEvents grpboxOptionalesLosBT As System.Windows.Forms.GroupBox
    Friend WithEvents txtLosBez As System.Windows.Forms.TextBox
    Friend WithEvents txtLosNr As System.Windows.Forms.TextBox
    Friend WithEvents txtBTBez As System.Windows.Forms.TextBox
    Friend WithEvents txtBTNr As System.Windows.Forms.TextBox
    Friend WithEvents lblBTBez As System.Windows.Forms.Label
    Friend WithEvents lblBTNr As System.Windows.Forms.Label
    Friend WithEvents lblLosBez As System.Windows.Forms.Label
    Friend WithEvents lblLosNr As System.Windows.Forms.Label
    Friend WithEvents lblSchaetzungsphase As System.Windows.Forms.Label
    Friend WithEvents cobSchaetzungsphase As System.Windows.Forms.ComboBox
End Class
