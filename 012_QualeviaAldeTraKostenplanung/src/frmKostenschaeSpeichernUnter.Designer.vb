<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKostenschaeSpeichernUnter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKostenschaeSpeichernUnter))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnQuellSchaetzAuswahl = New System.Windows.Forms.Button()
        Me.txtQuellSchaetzBez = New System.Windows.Forms.TextBox()
        Me.cboQuellSchaetzArt = New System.Windows.Forms.ComboBox()
        Me.lblQuellSchaetzung = New System.Windows.Forms.Label()
        Me.btnQuellProAuswahl = New System.Windows.Forms.Button()
        Me.txtQuellProBez = New System.Windows.Forms.TextBox()
        Me.lblQuellPro = New System.Windows.Forms.Label()
        Me.txtQuellProNr = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtZielSchaetzBez = New System.Windows.Forms.TextBox()
        Me.cboZielSchaetzArt = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnZielProAuswahl = New System.Windows.Forms.Button()
        Me.txtZielProBez = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZielProNr = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkMitMassenansaetzen = New System.Windows.Forms.CheckBox()
        Me.chkMitWerten = New System.Windows.Forms.CheckBox()
        Me.chkNurStruktur = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnQuellSchaetzAuswahl)
        Me.GroupBox1.Controls.Add(Me.txtQuellSchaetzBez)
        Me.GroupBox1.Controls.Add(Me.cboQuellSchaetzArt)
        Me.GroupBox1.Controls.Add(Me.lblQuellSchaetzung)
        Me.GroupBox1.Controls.Add(Me.btnQuellProAuswahl)
        Me.GroupBox1.Controls.Add(Me.txtQuellProBez)
        Me.GroupBox1.Controls.Add(Me.lblQuellPro)
        Me.GroupBox1.Controls.Add(Me.txtQuellProNr)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(563, 99)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quelle"
        '
        'btnQuellSchaetzAuswahl
        '
        Me.btnQuellSchaetzAuswahl.Location = New System.Drawing.Point(519, 53)
        Me.btnQuellSchaetzAuswahl.Name = "btnQuellSchaetzAuswahl"
        Me.btnQuellSchaetzAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnQuellSchaetzAuswahl.TabIndex = 15
        Me.btnQuellSchaetzAuswahl.Text = "..."
        Me.btnQuellSchaetzAuswahl.UseVisualStyleBackColor = True
        '
        'txtQuellSchaetzBez
        '
        Me.txtQuellSchaetzBez.Enabled = False
        Me.txtQuellSchaetzBez.Location = New System.Drawing.Point(183, 53)
        Me.txtQuellSchaetzBez.Name = "txtQuellSchaetzBez"
        Me.txtQuellSchaetzBez.Size = New System.Drawing.Size(339, 20)
        Me.txtQuellSchaetzBez.TabIndex = 14
        '
        'cboQuellSchaetzArt
        '
        Me.cboQuellSchaetzArt.FormattingEnabled = True
        Me.cboQuellSchaetzArt.Location = New System.Drawing.Point(89, 52)
        Me.cboQuellSchaetzArt.Name = "cboQuellSchaetzArt"
        Me.cboQuellSchaetzArt.Size = New System.Drawing.Size(86, 21)
        Me.cboQuellSchaetzArt.TabIndex = 13
        Me.cboQuellSchaetzArt.Text = "ART"
        '
        'lblQuellSchaetzung
        '
        Me.lblQuellSchaetzung.AutoSize = True
        Me.lblQuellSchaetzung.Location = New System.Drawing.Point(20, 55)
        Me.lblQuellSchaetzung.Name = "lblQuellSchaetzung"
        Me.lblQuellSchaetzung.Size = New System.Drawing.Size(58, 13)
        Me.lblQuellSchaetzung.TabIndex = 12
        Me.lblQuellSchaetzung.Text = "Schätzung"
        '
        'btnQuellProAuswahl
        '
        Me.btnQuellProAuswahl.Location = New System.Drawing.Point(519, 24)
        Me.btnQuellProAuswahl.Name = "btnQuellProAuswahl"
        Me.btnQuellProAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnQuellProAuswahl.TabIndex = 11
        Me.btnQuellProAuswahl.Text = "..."
        Me.btnQuellProAuswahl.UseVisualStyleBackColor = True
        '
        'txtQuellProBez
        '
        Me.txtQuellProBez.Enabled = False
        Me.txtQuellProBez.Location = New System.Drawing.Point(183, 24)
        Me.txtQuellProBez.Name = "txtQuellProBez"
        Me.txtQuellProBez.Size = New System.Drawing.Size(339, 20)
        Me.txtQuellProBez.TabIndex = 2
        '
        'lblQuellPro
        '
        Me.lblQuellPro.AutoSize = True
        Me.lblQuellPro.Location = New System.Drawing.Point(20, 27)
        Me.lblQuellPro.Name = "lblQuellPro"
        Me.lblQuellPro.Size = New System.Drawing.Size(40, 13)
        Me.lblQuellPro.TabIndex = 1
        Me.lblQuellPro.Text = "Projekt"
        '
        'txtQuellProNr
        '
        Me.txtQuellProNr.Location = New System.Drawing.Point(89, 24)
        Me.txtQuellProNr.MaxLength = 20
        Me.txtQuellProNr.Name = "txtQuellProNr"
        Me.txtQuellProNr.Size = New System.Drawing.Size(88, 20)
        Me.txtQuellProNr.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtZielSchaetzBez)
        Me.GroupBox2.Controls.Add(Me.cboZielSchaetzArt)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.btnZielProAuswahl)
        Me.GroupBox2.Controls.Add(Me.txtZielProBez)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtZielProNr)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 117)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(563, 99)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ziel"
        '
        'txtZielSchaetzBez
        '
        Me.txtZielSchaetzBez.Location = New System.Drawing.Point(183, 53)
        Me.txtZielSchaetzBez.Name = "txtZielSchaetzBez"
        Me.txtZielSchaetzBez.Size = New System.Drawing.Size(339, 20)
        Me.txtZielSchaetzBez.TabIndex = 14
        '
        'cboZielSchaetzArt
        '
        Me.cboZielSchaetzArt.FormattingEnabled = True
        Me.cboZielSchaetzArt.Location = New System.Drawing.Point(89, 52)
        Me.cboZielSchaetzArt.Name = "cboZielSchaetzArt"
        Me.cboZielSchaetzArt.Size = New System.Drawing.Size(86, 21)
        Me.cboZielSchaetzArt.TabIndex = 13
        Me.cboZielSchaetzArt.Text = "ART"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Schätzung"
        '
        'btnZielProAuswahl
        '
        Me.btnZielProAuswahl.Location = New System.Drawing.Point(519, 24)
        Me.btnZielProAuswahl.Name = "btnZielProAuswahl"
        Me.btnZielProAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnZielProAuswahl.TabIndex = 11
        Me.btnZielProAuswahl.Text = "..."
        Me.btnZielProAuswahl.UseVisualStyleBackColor = True
        '
        'txtZielProBez
        '
        Me.txtZielProBez.Enabled = False
        Me.txtZielProBez.Location = New System.Drawing.Point(183, 24)
        Me.txtZielProBez.Name = "txtZielProBez"
        Me.txtZielProBez.Size = New System.Drawing.Size(339, 20)
        Me.txtZielProBez.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Projekt"
        '
        'txtZielProNr
        '
        Me.txtZielProNr.Location = New System.Drawing.Point(89, 24)
        Me.txtZielProNr.MaxLength = 20
        Me.txtZielProNr.Name = "txtZielProNr"
        Me.txtZielProNr.Size = New System.Drawing.Size(88, 20)
        Me.txtZielProNr.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkMitMassenansaetzen)
        Me.GroupBox3.Controls.Add(Me.chkMitWerten)
        Me.GroupBox3.Controls.Add(Me.chkNurStruktur)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 226)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(559, 60)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Optionen"
        '
        'chkMitMassenansaetzen
        '
        Me.chkMitMassenansaetzen.AutoSize = True
        Me.chkMitMassenansaetzen.Location = New System.Drawing.Point(330, 25)
        Me.chkMitMassenansaetzen.Name = "chkMitMassenansaetzen"
        Me.chkMitMassenansaetzen.Size = New System.Drawing.Size(123, 17)
        Me.chkMitMassenansaetzen.TabIndex = 2
        Me.chkMitMassenansaetzen.Text = "Mit Massenansätzen"
        Me.chkMitMassenansaetzen.UseVisualStyleBackColor = True
        '
        'chkMitWerten
        '
        Me.chkMitWerten.AutoSize = True
        Me.chkMitWerten.Checked = True
        Me.chkMitWerten.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMitWerten.Location = New System.Drawing.Point(180, 25)
        Me.chkMitWerten.Name = "chkMitWerten"
        Me.chkMitWerten.Size = New System.Drawing.Size(78, 17)
        Me.chkMitWerten.TabIndex = 1
        Me.chkMitWerten.Text = "Mit Werten"
        Me.chkMitWerten.UseVisualStyleBackColor = True
        '
        'chkNurStruktur
        '
        Me.chkNurStruktur.AutoSize = True
        Me.chkNurStruktur.Location = New System.Drawing.Point(22, 25)
        Me.chkNurStruktur.Name = "chkNurStruktur"
        Me.chkNurStruktur.Size = New System.Drawing.Size(83, 17)
        Me.chkNurStruktur.TabIndex = 0
        Me.chkNurStruktur.Text = "Nur Struktur"
        Me.chkNurStruktur.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(354, 302)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(103, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(472, 302)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(103, 23)
        Me.btnAbbruch.TabIndex = 4
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'frmKostenschaeSpeichernUnter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(596, 346)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmKostenschaeSpeichernUnter"
        Me.Text = "Kostenschätzung speichern unter"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblQuellPro As System.Windows.Forms.Label
    Friend WithEvents txtQuellProNr As System.Windows.Forms.TextBox
    Friend WithEvents txtQuellProBez As System.Windows.Forms.TextBox
    Friend WithEvents btnQuellProAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblQuellSchaetzung As System.Windows.Forms.Label
    Friend WithEvents cboQuellSchaetzArt As System.Windows.Forms.ComboBox
    Friend WithEvents btnQuellSchaetzAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtQuellSchaetzBez As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtZielSchaetzBez As System.Windows.Forms.TextBox
    Friend WithEvents cboZielSchaetzArt As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnZielProAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtZielProBez As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtZielProNr As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMitMassenansaetzen As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitWerten As System.Windows.Forms.CheckBox
    Friend WithEvents chkNurStruktur As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
End Class
