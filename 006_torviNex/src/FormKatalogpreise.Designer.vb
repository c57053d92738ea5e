<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKatalogpreise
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
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grbAnwendenAuf = New System.Windows.Forms.GroupBox
        Me.RadioButtonMarkierteZeilen = New System.Windows.Forms.RadioButton
        Me.RadioButtonGesamt = New System.Windows.Forms.RadioButton
        Me.grbAbschlagAufschlag = New System.Windows.Forms.GroupBox
        Me.btnBezugsdatumStamm = New System.Windows.Forms.Button
        Me.txtBezugsdatumStamm = New System.Windows.Forms.TextBox
        Me.lblBezugsdatumStamm = New System.Windows.Forms.Label
        Me.chkIndexpreisAusStamm = New System.Windows.Forms.CheckBox
        Me.btnBezugsdatum = New System.Windows.Forms.Button
        Me.txtBezugsdatum = New System.Windows.Forms.TextBox
        Me.btnPreisspalte = New System.Windows.Forms.Button
        Me.txtPreisspalte = New System.Windows.Forms.TextBox
        Me.lblBezugsdatum = New System.Windows.Forms.Label
        Me.lblSpalte = New System.Windows.Forms.Label
        Me.radPreisindex = New System.Windows.Forms.RadioButton
        Me.radPreisspalteAndere = New System.Windows.Forms.RadioButton
        Me.radProzentual = New System.Windows.Forms.RadioButton
        Me.radPreisspalteAusStammLB = New System.Windows.Forms.RadioButton
        Me.lblProz = New System.Windows.Forms.Label
        Me.txtPrzSatz = New System.Windows.Forms.TextBox
        Me.grbAngepassteKGsLBs = New System.Windows.Forms.GroupBox
        Me.cboPreisrundung = New System.Windows.Forms.ComboBox
        Me.chkPreisrundung = New System.Windows.Forms.CheckBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.OptionenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GrundBezugsdatumFestlegenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.grbAnwendenAuf.SuspendLayout()
        Me.grbAbschlagAufschlag.SuspendLayout()
        Me.grbAngepassteKGsLBs.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(483, 374)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(104, 26)
        Me.btnAbbruch.TabIndex = 5
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(373, 374)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(104, 26)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'grbAnwendenAuf
        '
        Me.grbAnwendenAuf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbAnwendenAuf.Controls.Add(Me.RadioButtonMarkierteZeilen)
        Me.grbAnwendenAuf.Controls.Add(Me.RadioButtonGesamt)
        Me.grbAnwendenAuf.Location = New System.Drawing.Point(16, 39)
        Me.grbAnwendenAuf.Name = "grbAnwendenAuf"
        Me.grbAnwendenAuf.Size = New System.Drawing.Size(575, 73)
        Me.grbAnwendenAuf.TabIndex = 1
        Me.grbAnwendenAuf.TabStop = False
        Me.grbAnwendenAuf.Text = "Anwenden auf"
        '
        'RadioButtonMarkierteZeilen
        '
        Me.RadioButtonMarkierteZeilen.AutoSize = True
        Me.RadioButtonMarkierteZeilen.Location = New System.Drawing.Point(20, 47)
        Me.RadioButtonMarkierteZeilen.Name = "RadioButtonMarkierteZeilen"
        Me.RadioButtonMarkierteZeilen.Size = New System.Drawing.Size(115, 17)
        Me.RadioButtonMarkierteZeilen.TabIndex = 1
        Me.RadioButtonMarkierteZeilen.TabStop = True
        Me.RadioButtonMarkierteZeilen.Text = "markierte Elemente"
        Me.RadioButtonMarkierteZeilen.UseVisualStyleBackColor = True
        '
        'RadioButtonGesamt
        '
        Me.RadioButtonGesamt.AutoSize = True
        Me.RadioButtonGesamt.Checked = True
        Me.RadioButtonGesamt.Location = New System.Drawing.Point(20, 24)
        Me.RadioButtonGesamt.Name = "RadioButtonGesamt"
        Me.RadioButtonGesamt.Size = New System.Drawing.Size(147, 17)
        Me.RadioButtonGesamt.TabIndex = 0
        Me.RadioButtonGesamt.TabStop = True
        Me.RadioButtonGesamt.Text = "gesamten Elementkatalog"
        Me.RadioButtonGesamt.UseVisualStyleBackColor = True
        '
        'grbAbschlagAufschlag
        '
        Me.grbAbschlagAufschlag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbAbschlagAufschlag.Controls.Add(Me.btnBezugsdatumStamm)
        Me.grbAbschlagAufschlag.Controls.Add(Me.txtBezugsdatumStamm)
        Me.grbAbschlagAufschlag.Controls.Add(Me.lblBezugsdatumStamm)
        Me.grbAbschlagAufschlag.Controls.Add(Me.chkIndexpreisAusStamm)
        Me.grbAbschlagAufschlag.Controls.Add(Me.btnBezugsdatum)
        Me.grbAbschlagAufschlag.Controls.Add(Me.txtBezugsdatum)
        Me.grbAbschlagAufschlag.Controls.Add(Me.btnPreisspalte)
        Me.grbAbschlagAufschlag.Controls.Add(Me.txtPreisspalte)
        Me.grbAbschlagAufschlag.Controls.Add(Me.lblBezugsdatum)
        Me.grbAbschlagAufschlag.Controls.Add(Me.lblSpalte)
        Me.grbAbschlagAufschlag.Controls.Add(Me.radPreisindex)
        Me.grbAbschlagAufschlag.Controls.Add(Me.radPreisspalteAndere)
        Me.grbAbschlagAufschlag.Controls.Add(Me.radProzentual)
        Me.grbAbschlagAufschlag.Controls.Add(Me.radPreisspalteAusStammLB)
        Me.grbAbschlagAufschlag.Controls.Add(Me.lblProz)
        Me.grbAbschlagAufschlag.Controls.Add(Me.txtPrzSatz)
        Me.grbAbschlagAufschlag.Location = New System.Drawing.Point(15, 118)
        Me.grbAbschlagAufschlag.Name = "grbAbschlagAufschlag"
        Me.grbAbschlagAufschlag.Size = New System.Drawing.Size(576, 168)
        Me.grbAbschlagAufschlag.TabIndex = 2
        Me.grbAbschlagAufschlag.TabStop = False
        Me.grbAbschlagAufschlag.Text = "Abschlag / Aufschlag"
        '
        'btnBezugsdatumStamm
        '
        Me.btnBezugsdatumStamm.Location = New System.Drawing.Point(542, 80)
        Me.btnBezugsdatumStamm.Name = "btnBezugsdatumStamm"
        Me.btnBezugsdatumStamm.Size = New System.Drawing.Size(24, 20)
        Me.btnBezugsdatumStamm.TabIndex = 18
        Me.btnBezugsdatumStamm.Text = "..."
        Me.btnBezugsdatumStamm.UseVisualStyleBackColor = True
        '
        'txtBezugsdatumStamm
        '
        Me.txtBezugsdatumStamm.Location = New System.Drawing.Point(441, 80)
        Me.txtBezugsdatumStamm.Name = "txtBezugsdatumStamm"
        Me.txtBezugsdatumStamm.ReadOnly = True
        Me.txtBezugsdatumStamm.Size = New System.Drawing.Size(101, 20)
        Me.txtBezugsdatumStamm.TabIndex = 17
        '
        'lblBezugsdatumStamm
        '
        Me.lblBezugsdatumStamm.AutoSize = True
        Me.lblBezugsdatumStamm.Location = New System.Drawing.Point(361, 82)
        Me.lblBezugsdatumStamm.Name = "lblBezugsdatumStamm"
        Me.lblBezugsdatumStamm.Size = New System.Drawing.Size(74, 13)
        Me.lblBezugsdatumStamm.TabIndex = 16
        Me.lblBezugsdatumStamm.Text = "Bezugsdatum:"
        Me.lblBezugsdatumStamm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkIndexpreisAusStamm
        '
        Me.chkIndexpreisAusStamm.AutoSize = True
        Me.chkIndexpreisAusStamm.Location = New System.Drawing.Point(60, 82)
        Me.chkIndexpreisAusStamm.Name = "chkIndexpreisAusStamm"
        Me.chkIndexpreisAusStamm.Size = New System.Drawing.Size(191, 17)
        Me.chkIndexpreisAusStamm.TabIndex = 15
        Me.chkIndexpreisAusStamm.Text = "Indexpreis übernehmen aus Stamm"
        Me.chkIndexpreisAusStamm.UseVisualStyleBackColor = True
        '
        'btnBezugsdatum
        '
        Me.btnBezugsdatum.Location = New System.Drawing.Point(542, 116)
        Me.btnBezugsdatum.Name = "btnBezugsdatum"
        Me.btnBezugsdatum.Size = New System.Drawing.Size(24, 20)
        Me.btnBezugsdatum.TabIndex = 14
        Me.btnBezugsdatum.Text = "..."
        Me.btnBezugsdatum.UseVisualStyleBackColor = True
        '
        'txtBezugsdatum
        '
        Me.txtBezugsdatum.Location = New System.Drawing.Point(441, 116)
        Me.txtBezugsdatum.Name = "txtBezugsdatum"
        Me.txtBezugsdatum.ReadOnly = True
        Me.txtBezugsdatum.Size = New System.Drawing.Size(101, 20)
        Me.txtBezugsdatum.TabIndex = 13
        '
        'btnPreisspalte
        '
        Me.btnPreisspalte.Location = New System.Drawing.Point(542, 55)
        Me.btnPreisspalte.Name = "btnPreisspalte"
        Me.btnPreisspalte.Size = New System.Drawing.Size(24, 20)
        Me.btnPreisspalte.TabIndex = 12
        Me.btnPreisspalte.Text = "..."
        Me.btnPreisspalte.UseVisualStyleBackColor = True
        '
        'txtPreisspalte
        '
        Me.txtPreisspalte.Location = New System.Drawing.Point(441, 55)
        Me.txtPreisspalte.Name = "txtPreisspalte"
        Me.txtPreisspalte.ReadOnly = True
        Me.txtPreisspalte.Size = New System.Drawing.Size(101, 20)
        Me.txtPreisspalte.TabIndex = 11
        '
        'lblBezugsdatum
        '
        Me.lblBezugsdatum.AutoSize = True
        Me.lblBezugsdatum.Location = New System.Drawing.Point(361, 118)
        Me.lblBezugsdatum.Name = "lblBezugsdatum"
        Me.lblBezugsdatum.Size = New System.Drawing.Size(74, 13)
        Me.lblBezugsdatum.TabIndex = 10
        Me.lblBezugsdatum.Text = "Bezugsdatum:"
        Me.lblBezugsdatum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSpalte
        '
        Me.lblSpalte.AutoSize = True
        Me.lblSpalte.Location = New System.Drawing.Point(395, 58)
        Me.lblSpalte.Name = "lblSpalte"
        Me.lblSpalte.Size = New System.Drawing.Size(40, 13)
        Me.lblSpalte.TabIndex = 8
        Me.lblSpalte.Text = "Spalte:"
        Me.lblSpalte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'radPreisindex
        '
        Me.radPreisindex.AutoSize = True
        Me.radPreisindex.Location = New System.Drawing.Point(21, 116)
        Me.radPreisindex.Name = "radPreisindex"
        Me.radPreisindex.Size = New System.Drawing.Size(194, 17)
        Me.radPreisindex.TabIndex = 7
        Me.radPreisindex.Text = "Preise nach Preisindex aktualisieren"
        Me.radPreisindex.UseVisualStyleBackColor = True
        '
        'radPreisspalteAndere
        '
        Me.radPreisspalteAndere.AutoSize = True
        Me.radPreisspalteAndere.Location = New System.Drawing.Point(21, 56)
        Me.radPreisspalteAndere.Name = "radPreisspalteAndere"
        Me.radPreisspalteAndere.Size = New System.Drawing.Size(264, 17)
        Me.radPreisspalteAndere.TabIndex = 6
        Me.radPreisspalteAndere.Text = "Preise aus anderer Stamm-Preisspalte übernehmen"
        Me.radPreisspalteAndere.UseVisualStyleBackColor = True
        '
        'radProzentual
        '
        Me.radProzentual.AutoSize = True
        Me.radProzentual.Checked = True
        Me.radProzentual.Location = New System.Drawing.Point(21, 140)
        Me.radProzentual.Name = "radProzentual"
        Me.radProzentual.Size = New System.Drawing.Size(169, 17)
        Me.radProzentual.TabIndex = 5
        Me.radProzentual.TabStop = True
        Me.radProzentual.Text = "Prozentuale Preisänderung um"
        Me.radProzentual.UseVisualStyleBackColor = True
        '
        'radPreisspalteAusStammLB
        '
        Me.radPreisspalteAusStammLB.AutoSize = True
        Me.radPreisspalteAusStammLB.Location = New System.Drawing.Point(21, 31)
        Me.radPreisspalteAusStammLB.Name = "radPreisspalteAusStammLB"
        Me.radPreisspalteAusStammLB.Size = New System.Drawing.Size(344, 17)
        Me.radPreisspalteAusStammLB.TabIndex = 4
        Me.radPreisspalteAusStammLB.Text = "Preise aktualisieren nach gespeicherten Preisspalten aus Stamm-LB"
        Me.radPreisspalteAusStammLB.UseVisualStyleBackColor = True
        '
        'lblProz
        '
        Me.lblProz.AutoSize = True
        Me.lblProz.Location = New System.Drawing.Point(420, 142)
        Me.lblProz.Name = "lblProz"
        Me.lblProz.Size = New System.Drawing.Size(15, 13)
        Me.lblProz.TabIndex = 2
        Me.lblProz.Text = "%"
        '
        'txtPrzSatz
        '
        Me.txtPrzSatz.Location = New System.Drawing.Point(441, 139)
        Me.txtPrzSatz.Name = "txtPrzSatz"
        Me.txtPrzSatz.Size = New System.Drawing.Size(127, 20)
        Me.txtPrzSatz.TabIndex = 1
        Me.txtPrzSatz.Text = "0,00"
        Me.txtPrzSatz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grbAngepassteKGsLBs
        '
        Me.grbAngepassteKGsLBs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbAngepassteKGsLBs.Controls.Add(Me.cboPreisrundung)
        Me.grbAngepassteKGsLBs.Controls.Add(Me.chkPreisrundung)
        Me.grbAngepassteKGsLBs.Enabled = False
        Me.grbAngepassteKGsLBs.Location = New System.Drawing.Point(15, 292)
        Me.grbAngepassteKGsLBs.Name = "grbAngepassteKGsLBs"
        Me.grbAngepassteKGsLBs.Size = New System.Drawing.Size(576, 69)
        Me.grbAngepassteKGsLBs.TabIndex = 3
        Me.grbAngepassteKGsLBs.TabStop = False
        Me.grbAngepassteKGsLBs.Text = "Angepasste Positionen"
        Me.grbAngepassteKGsLBs.Visible = False
        '
        'cboPreisrundung
        '
        Me.cboPreisrundung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPreisrundung.FormattingEnabled = True
        Me.cboPreisrundung.Items.AddRange(New Object() {"0,01", "0,05", "0,10", "0,50", "1,00"})
        Me.cboPreisrundung.Location = New System.Drawing.Point(435, 25)
        Me.cboPreisrundung.Name = "cboPreisrundung"
        Me.cboPreisrundung.Size = New System.Drawing.Size(125, 21)
        Me.cboPreisrundung.TabIndex = 3
        '
        'chkPreisrundung
        '
        Me.chkPreisrundung.AutoSize = True
        Me.chkPreisrundung.Location = New System.Drawing.Point(20, 29)
        Me.chkPreisrundung.Name = "chkPreisrundung"
        Me.chkPreisrundung.Size = New System.Drawing.Size(88, 17)
        Me.chkPreisrundung.TabIndex = 2
        Me.chkPreisrundung.Text = "Preisrundung"
        Me.chkPreisrundung.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionenToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(599, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OptionenToolStripMenuItem
        '
        Me.OptionenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GrundBezugsdatumFestlegenToolStripMenuItem})
        Me.OptionenToolStripMenuItem.Name = "OptionenToolStripMenuItem"
        Me.OptionenToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.OptionenToolStripMenuItem.Text = "Optionen"
        '
        'GrundBezugsdatumFestlegenToolStripMenuItem
        '
        Me.GrundBezugsdatumFestlegenToolStripMenuItem.Name = "GrundBezugsdatumFestlegenToolStripMenuItem"
        Me.GrundBezugsdatumFestlegenToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.GrundBezugsdatumFestlegenToolStripMenuItem.Text = "Grund-Bezugsdatum festlegen"
        '
        'FormKatalogpreise
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(599, 412)
        Me.Controls.Add(Me.grbAngepassteKGsLBs)
        Me.Controls.Add(Me.grbAbschlagAufschlag)
        Me.Controls.Add(Me.grbAnwendenAuf)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(9000, 570)
        Me.MinimumSize = New System.Drawing.Size(615, 450)
        Me.Name = "FormKatalogpreise"
        Me.Text = "Preise ändern"
        Me.grbAnwendenAuf.ResumeLayout(False)
        Me.grbAnwendenAuf.PerformLayout()
        Me.grbAbschlagAufschlag.ResumeLayout(False)
        Me.grbAbschlagAufschlag.PerformLayout()
        Me.grbAngepassteKGsLBs.ResumeLayout(False)
        Me.grbAngepassteKGsLBs.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grbAnwendenAuf As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonMarkierteZeilen As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonGesamt As System.Windows.Forms.RadioButton
    Friend WithEvents grbAbschlagAufschlag As System.Windows.Forms.GroupBox
    Friend WithEvents lblProz As System.Windows.Forms.Label
    Friend WithEvents txtPrzSatz As System.Windows.Forms.TextBox
    Friend WithEvents grbAngepassteKGsLBs As System.Windows.Forms.GroupBox
    Friend WithEvents radPreisspalteAusStammLB As System.Windows.Forms.RadioButton
    Friend WithEvents radProzentual As System.Windows.Forms.RadioButton
    Friend WithEvents radPreisindex As System.Windows.Forms.RadioButton
    Friend WithEvents radPreisspalteAndere As System.Windows.Forms.RadioButton
    Friend WithEvents lblBezugsdatum As System.Windows.Forms.Label
    Friend WithEvents lblSpalte As System.Windows.Forms.Label
    Friend WithEvents btnPreisspalte As System.Windows.Forms.Button
    Friend WithEvents txtPreisspalte As System.Windows.Forms.TextBox
    Friend WithEvents btnBezugsdatum As System.Windows.Forms.Button
    Friend WithEvents txtBezugsdatum As System.Windows.Forms.TextBox
    Friend WithEvents cboPreisrundung As System.Windows.Forms.ComboBox
    Friend WithEvents chkPreisrundung As System.Windows.Forms.CheckBox
    Friend WithEvents btnBezugsdatumStamm As System.Windows.Forms.Button
    Friend WithEvents txtBezugsdatumStamm As System.Windows.Forms.TextBox
    Friend WithEvents lblBezugsdatumStamm As System.Windows.Forms.Label
    Friend WithEvents chkIndexpreisAusStamm As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OptionenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GrundBezugsdatumFestlegenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
