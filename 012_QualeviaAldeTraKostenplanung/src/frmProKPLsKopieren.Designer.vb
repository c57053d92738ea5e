<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProKPLsKopieren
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProKPLsKopieren))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboQuellSchaetzArt = New System.Windows.Forms.ComboBox()
        Me.lblQuellSchaetzungsArt = New System.Windows.Forms.Label()
        Me.btnQuellProAuswahl = New System.Windows.Forms.Button()
        Me.txtQuellProBez = New System.Windows.Forms.TextBox()
        Me.lblQuellPro = New System.Windows.Forms.Label()
        Me.txtQuellProNr = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkMitMassenansaetzen = New System.Windows.Forms.CheckBox()
        Me.chkMitWerten = New System.Windows.Forms.CheckBox()
        Me.chkNurStruktur = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnZielProAuswahl = New System.Windows.Forms.Button()
        Me.txtZielProBez = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZielProNr = New System.Windows.Forms.TextBox()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cboQuellSchaetzArt)
        Me.GroupBox1.Controls.Add(Me.lblQuellSchaetzungsArt)
        Me.GroupBox1.Controls.Add(Me.btnQuellProAuswahl)
        Me.GroupBox1.Controls.Add(Me.txtQuellProBez)
        Me.GroupBox1.Controls.Add(Me.lblQuellPro)
        Me.GroupBox1.Controls.Add(Me.txtQuellProNr)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(599, 87)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quelle"
        '
        'cboQuellSchaetzArt
        '
        Me.cboQuellSchaetzArt.FormattingEnabled = True
        Me.cboQuellSchaetzArt.Location = New System.Drawing.Point(104, 52)
        Me.cboQuellSchaetzArt.Name = "cboQuellSchaetzArt"
        Me.cboQuellSchaetzArt.Size = New System.Drawing.Size(86, 21)
        Me.cboQuellSchaetzArt.TabIndex = 13
        Me.cboQuellSchaetzArt.Text = "ART"
        '
        'lblQuellSchaetzungsArt
        '
        Me.lblQuellSchaetzungsArt.AutoSize = True
        Me.lblQuellSchaetzungsArt.Location = New System.Drawing.Point(20, 55)
        Me.lblQuellSchaetzungsArt.Name = "lblQuellSchaetzungsArt"
        Me.lblQuellSchaetzungsArt.Size = New System.Drawing.Size(75, 13)
        Me.lblQuellSchaetzungsArt.TabIndex = 12
        Me.lblQuellSchaetzungsArt.Text = "Schätzungsart"
        '
        'btnQuellProAuswahl
        '
        Me.btnQuellProAuswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuellProAuswahl.Location = New System.Drawing.Point(569, 39)
        Me.btnQuellProAuswahl.Name = "btnQuellProAuswahl"
        Me.btnQuellProAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnQuellProAuswahl.TabIndex = 11
        Me.btnQuellProAuswahl.Text = "..."
        Me.btnQuellProAuswahl.UseVisualStyleBackColor = True
        Me.btnQuellProAuswahl.Visible = False
        '
        'txtQuellProBez
        '
        Me.txtQuellProBez.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuellProBez.Enabled = False
        Me.txtQuellProBez.Location = New System.Drawing.Point(196, 24)
        Me.txtQuellProBez.Name = "txtQuellProBez"
        Me.txtQuellProBez.Size = New System.Drawing.Size(397, 20)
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
        Me.txtQuellProNr.Enabled = False
        Me.txtQuellProNr.Location = New System.Drawing.Point(102, 24)
        Me.txtQuellProNr.MaxLength = 20
        Me.txtQuellProNr.Name = "txtQuellProNr"
        Me.txtQuellProNr.Size = New System.Drawing.Size(88, 20)
        Me.txtQuellProNr.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.chkMitMassenansaetzen)
        Me.GroupBox3.Controls.Add(Me.chkMitWerten)
        Me.GroupBox3.Controls.Add(Me.chkNurStruktur)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 171)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(317, 45)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Optionen"
        Me.GroupBox3.Visible = False
        '
        'chkMitMassenansaetzen
        '
        Me.chkMitMassenansaetzen.AutoSize = True
        Me.chkMitMassenansaetzen.Enabled = False
        Me.chkMitMassenansaetzen.Location = New System.Drawing.Point(197, 19)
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
        Me.chkMitWerten.Location = New System.Drawing.Point(113, 19)
        Me.chkMitWerten.Name = "chkMitWerten"
        Me.chkMitWerten.Size = New System.Drawing.Size(78, 17)
        Me.chkMitWerten.TabIndex = 1
        Me.chkMitWerten.Text = "Mit Werten"
        Me.chkMitWerten.UseVisualStyleBackColor = True
        '
        'chkNurStruktur
        '
        Me.chkNurStruktur.AutoSize = True
        Me.chkNurStruktur.Location = New System.Drawing.Point(28, 19)
        Me.chkNurStruktur.Name = "chkNurStruktur"
        Me.chkNurStruktur.Size = New System.Drawing.Size(83, 17)
        Me.chkNurStruktur.TabIndex = 0
        Me.chkNurStruktur.Text = "Nur Struktur"
        Me.chkNurStruktur.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(400, 177)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(103, 23)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnZielProAuswahl)
        Me.GroupBox2.Controls.Add(Me.txtZielProBez)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtZielProNr)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 102)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(599, 63)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ziel"
        '
        'btnZielProAuswahl
        '
        Me.btnZielProAuswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZielProAuswahl.Location = New System.Drawing.Point(569, 24)
        Me.btnZielProAuswahl.Name = "btnZielProAuswahl"
        Me.btnZielProAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnZielProAuswahl.TabIndex = 11
        Me.btnZielProAuswahl.Text = "..."
        Me.btnZielProAuswahl.UseVisualStyleBackColor = True
        '
        'txtZielProBez
        '
        Me.txtZielProBez.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtZielProBez.Location = New System.Drawing.Point(196, 24)
        Me.txtZielProBez.Name = "txtZielProBez"
        Me.txtZielProBez.Size = New System.Drawing.Size(374, 20)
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
        Me.txtZielProNr.Location = New System.Drawing.Point(102, 24)
        Me.txtZielProNr.MaxLength = 20
        Me.txtZielProNr.Name = "txtZielProNr"
        Me.txtZielProNr.Size = New System.Drawing.Size(88, 20)
        Me.txtZielProNr.TabIndex = 0
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(509, 177)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(103, 23)
        Me.btnAbbruch.TabIndex = 9
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'frmProKPLsKopieren
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 211)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(10000, 250)
        Me.MinimumSize = New System.Drawing.Size(640, 250)
        Me.Name = "frmProKPLsKopieren"
        Me.Text = "Projekt mit Schätzungen kopieren nach ..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboQuellSchaetzArt As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuellSchaetzungsArt As System.Windows.Forms.Label
    Friend WithEvents btnQuellProAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtQuellProBez As System.Windows.Forms.TextBox
    Friend WithEvents lblQuellPro As System.Windows.Forms.Label
    Friend WithEvents txtQuellProNr As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMitMassenansaetzen As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitWerten As System.Windows.Forms.CheckBox
    Friend WithEvents chkNurStruktur As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnZielProAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtZielProBez As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtZielProNr As System.Windows.Forms.TextBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
End Class
