<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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

    'Required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.lblSucheIn = New System.Windows.Forms.Label()
        Me.lblSucheNach = New System.Windows.Forms.Label()
        Me.lblErsetzenMit = New System.Windows.Forms.Label()
        Me.lblZulAbweichungNumWert = New System.Windows.Forms.Label()
        Me.lblSucheInColText = New System.Windows.Forms.Label()
        Me.cboSucheNach = New System.Windows.Forms.ComboBox()
        Me.cboErsetzenMit = New System.Windows.Forms.ComboBox()
        Me.grbRichtung = New System.Windows.Forms.GroupBox()
        Me.radRueckwaerts = New System.Windows.Forms.RadioButton()
        Me.radVorwaerts = New System.Windows.Forms.RadioButton()
        Me.chkSucheAbCursorPos = New System.Windows.Forms.CheckBox()
        Me.cboMatchType = New System.Windows.Forms.ComboBox()
        Me.txtZulAbwNumWert = New System.Windows.Forms.TextBox()
        Me.btnSuchen = New System.Windows.Forms.Button()
        Me.btnErsetzen = New System.Windows.Forms.Button()
        Me.btnAlleErsetzen = New System.Windows.Forms.Button()
        Me.btnAbbrechen = New System.Windows.Forms.Button()
        Me.chkCaseSensitiv = New System.Windows.Forms.CheckBox()
        Me.btnAlleMarkieren = New System.Windows.Forms.Button()
        Me.grbRichtung.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSucheIn
        '
        Me.lblSucheIn.AutoSize = True
        Me.lblSucheIn.Location = New System.Drawing.Point(15, 23)
        Me.lblSucheIn.Name = "lblSucheIn"
        Me.lblSucheIn.Size = New System.Drawing.Size(49, 13)
        Me.lblSucheIn.TabIndex = 0
        Me.lblSucheIn.Text = "Suche in"
        '
        'lblSucheNach
        '
        Me.lblSucheNach.AutoSize = True
        Me.lblSucheNach.Location = New System.Drawing.Point(15, 51)
        Me.lblSucheNach.Name = "lblSucheNach"
        Me.lblSucheNach.Size = New System.Drawing.Size(65, 13)
        Me.lblSucheNach.TabIndex = 1
        Me.lblSucheNach.Text = "Suche nach"
        '
        'lblErsetzenMit
        '
        Me.lblErsetzenMit.AutoSize = True
        Me.lblErsetzenMit.Location = New System.Drawing.Point(15, 105)
        Me.lblErsetzenMit.Name = "lblErsetzenMit"
        Me.lblErsetzenMit.Size = New System.Drawing.Size(63, 13)
        Me.lblErsetzenMit.TabIndex = 2
        Me.lblErsetzenMit.Text = "ersetzen mit"
        '
        'lblZulAbweichungNumWert
        '
        Me.lblZulAbweichungNumWert.AutoSize = True
        Me.lblZulAbweichungNumWert.Location = New System.Drawing.Point(239, 222)
        Me.lblZulAbweichungNumWert.Name = "lblZulAbweichungNumWert"
        Me.lblZulAbweichungNumWert.Size = New System.Drawing.Size(139, 13)
        Me.lblZulAbweichungNumWert.TabIndex = 3
        Me.lblZulAbweichungNumWert.Text = "Zul. Abweichung num. Wert"
        '
        'lblSucheInColText
        '
        Me.lblSucheInColText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSucheInColText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSucheInColText.Location = New System.Drawing.Point(89, 18)
        Me.lblSucheInColText.Name = "lblSucheInColText"
        Me.lblSucheInColText.Size = New System.Drawing.Size(480, 22)
        Me.lblSucheInColText.TabIndex = 4
        Me.lblSucheInColText.Text = "Label1"
        Me.lblSucheInColText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSucheNach
        '
        Me.cboSucheNach.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSucheNach.FormattingEnabled = True
        Me.cboSucheNach.Location = New System.Drawing.Point(89, 48)
        Me.cboSucheNach.Name = "cboSucheNach"
        Me.cboSucheNach.Size = New System.Drawing.Size(355, 21)
        Me.cboSucheNach.TabIndex = 5
        '
        'cboErsetzenMit
        '
        Me.cboErsetzenMit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboErsetzenMit.FormattingEnabled = True
        Me.cboErsetzenMit.Location = New System.Drawing.Point(89, 102)
        Me.cboErsetzenMit.Name = "cboErsetzenMit"
        Me.cboErsetzenMit.Size = New System.Drawing.Size(355, 21)
        Me.cboErsetzenMit.TabIndex = 6
        '
        'grbRichtung
        '
        Me.grbRichtung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbRichtung.Controls.Add(Me.radRueckwaerts)
        Me.grbRichtung.Controls.Add(Me.radVorwaerts)
        Me.grbRichtung.Location = New System.Drawing.Point(92, 129)
        Me.grbRichtung.Name = "grbRichtung"
        Me.grbRichtung.Size = New System.Drawing.Size(352, 53)
        Me.grbRichtung.TabIndex = 7
        Me.grbRichtung.TabStop = False
        Me.grbRichtung.Text = "Suchrichtung"
        '
        'radRueckwaerts
        '
        Me.radRueckwaerts.AutoSize = True
        Me.radRueckwaerts.Location = New System.Drawing.Point(238, 19)
        Me.radRueckwaerts.Name = "radRueckwaerts"
        Me.radRueckwaerts.Size = New System.Drawing.Size(76, 17)
        Me.radRueckwaerts.TabIndex = 1
        Me.radRueckwaerts.TabStop = True
        Me.radRueckwaerts.Text = "Rückwärts"
        Me.radRueckwaerts.UseVisualStyleBackColor = True
        '
        'radVorwaerts
        '
        Me.radVorwaerts.AutoSize = True
        Me.radVorwaerts.Location = New System.Drawing.Point(118, 19)
        Me.radVorwaerts.Name = "radVorwaerts"
        Me.radVorwaerts.Size = New System.Drawing.Size(66, 17)
        Me.radVorwaerts.TabIndex = 0
        Me.radVorwaerts.TabStop = True
        Me.radVorwaerts.Text = "Vorwärts"
        Me.radVorwaerts.UseVisualStyleBackColor = True
        '
        'chkSucheAbCursorPos
        '
        Me.chkSucheAbCursorPos.AutoSize = True
        Me.chkSucheAbCursorPos.Location = New System.Drawing.Point(89, 191)
        Me.chkSucheAbCursorPos.Name = "chkSucheAbCursorPos"
        Me.chkSucheAbCursorPos.Size = New System.Drawing.Size(141, 17)
        Me.chkSucheAbCursorPos.TabIndex = 8
        Me.chkSucheAbCursorPos.Text = "Suche ab Cursorposition"
        Me.chkSucheAbCursorPos.UseVisualStyleBackColor = True
        '
        'cboMatchType
        '
        Me.cboMatchType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboMatchType.FormattingEnabled = True
        Me.cboMatchType.Location = New System.Drawing.Point(242, 188)
        Me.cboMatchType.Name = "cboMatchType"
        Me.cboMatchType.Size = New System.Drawing.Size(202, 21)
        Me.cboMatchType.TabIndex = 9
        '
        'txtZulAbwNumWert
        '
        Me.txtZulAbwNumWert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtZulAbwNumWert.Location = New System.Drawing.Point(383, 219)
        Me.txtZulAbwNumWert.Name = "txtZulAbwNumWert"
        Me.txtZulAbwNumWert.Size = New System.Drawing.Size(61, 20)
        Me.txtZulAbwNumWert.TabIndex = 10
        Me.txtZulAbwNumWert.Text = "0,00"
        Me.txtZulAbwNumWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnSuchen
        '
        Me.btnSuchen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSuchen.Location = New System.Drawing.Point(453, 47)
        Me.btnSuchen.Name = "btnSuchen"
        Me.btnSuchen.Size = New System.Drawing.Size(116, 22)
        Me.btnSuchen.TabIndex = 11
        Me.btnSuchen.Text = "Suchen"
        Me.btnSuchen.UseVisualStyleBackColor = True
        '
        'btnErsetzen
        '
        Me.btnErsetzen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnErsetzen.Location = New System.Drawing.Point(453, 101)
        Me.btnErsetzen.Name = "btnErsetzen"
        Me.btnErsetzen.Size = New System.Drawing.Size(116, 22)
        Me.btnErsetzen.TabIndex = 12
        Me.btnErsetzen.Text = "Ersetzen"
        Me.btnErsetzen.UseVisualStyleBackColor = True
        '
        'btnAlleErsetzen
        '
        Me.btnAlleErsetzen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAlleErsetzen.Location = New System.Drawing.Point(453, 129)
        Me.btnAlleErsetzen.Name = "btnAlleErsetzen"
        Me.btnAlleErsetzen.Size = New System.Drawing.Size(116, 22)
        Me.btnAlleErsetzen.TabIndex = 13
        Me.btnAlleErsetzen.Text = "alle ersetzen"
        Me.btnAlleErsetzen.UseVisualStyleBackColor = True
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbrechen.Location = New System.Drawing.Point(453, 188)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(116, 22)
        Me.btnAbbrechen.TabIndex = 14
        Me.btnAbbrechen.Text = "Abbrechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        '
        'chkCaseSensitiv
        '
        Me.chkCaseSensitiv.AutoSize = True
        Me.chkCaseSensitiv.Location = New System.Drawing.Point(89, 75)
        Me.chkCaseSensitiv.Name = "chkCaseSensitiv"
        Me.chkCaseSensitiv.Size = New System.Drawing.Size(180, 17)
        Me.chkCaseSensitiv.TabIndex = 15
        Me.chkCaseSensitiv.Text = "Groß-/Kleinschreibung beachten"
        Me.chkCaseSensitiv.UseVisualStyleBackColor = True
        '
        'btnAlleMarkieren
        '
        Me.btnAlleMarkieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAlleMarkieren.Location = New System.Drawing.Point(453, 73)
        Me.btnAlleMarkieren.Name = "btnAlleMarkieren"
        Me.btnAlleMarkieren.Size = New System.Drawing.Size(116, 22)
        Me.btnAlleMarkieren.TabIndex = 16
        Me.btnAlleMarkieren.Text = "alle markieren"
        Me.btnAlleMarkieren.UseVisualStyleBackColor = True
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 262)
        Me.Controls.Add(Me.btnAlleMarkieren)
        Me.Controls.Add(Me.chkCaseSensitiv)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnAlleErsetzen)
        Me.Controls.Add(Me.btnErsetzen)
        Me.Controls.Add(Me.btnSuchen)
        Me.Controls.Add(Me.txtZulAbwNumWert)
        Me.Controls.Add(Me.cboMatchType)
        Me.Controls.Add(Me.chkSucheAbCursorPos)
        Me.Controls.Add(Me.grbRichtung)
        Me.Controls.Add(Me.cboErsetzenMit)
        Me.Controls.Add(Me.cboSucheNach)
        Me.Controls.Add(Me.lblSucheInColText)
        Me.Controls.Add(Me.lblZulAbweichungNumWert)
        Me.Controls.Add(Me.lblErsetzenMit)
        Me.Controls.Add(Me.lblSucheNach)
        Me.Controls.Add(Me.lblSucheIn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(10000, 300)
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "frmSearch"
        Me.Text = "Suchen"
        Me.grbRichtung.ResumeLayout(False)
        Me.grbRichtung.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblSucheIn As System.Windows.Forms.Label
    Friend WithEvents lblSucheNach As System.Windows.Forms.Label
    Friend WithEvents lblErsetzenMit As System.Windows.Forms.Label
    Friend WithEvents lblZulAbweichungNumWert As System.Windows.Forms.Label
    Friend WithEvents lblSucheInColText As System.Windows.Forms.Label
    Friend WithEvents cboSucheNach As System.Windows.Forms.ComboBox
    Friend WithEvents cboErsetzenMit As System.Windows.Forms.ComboBox
    Friend WithEvents grbRichtung As System.Windows.Forms.GroupBox
    Friend WithEvents radVorwaerts As System.Windows.Forms.RadioButton
    Friend WithEvents radRueckwaerts As System.Windows.Forms.RadioButton
    Friend WithEvents chkSucheAbCursorPos As System.Windows.Forms.CheckBox
    Friend WithEvents cboMatchType As System.Windows.Forms.ComboBox
    Friend WithEvents txtZulAbwNumWert As System.Windows.Forms.TextBox
    Friend WithEvents btnSuchen As System.Windows.Forms.Button
    Friend WithEvents btnErsetzen As System.Windows.Forms.Button
    Friend WithEvents btnAlleErsetzen As System.Windows.Forms.Button
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents chkCaseSensitiv As System.Windows.Forms.CheckBox
    Friend WithEvents btnAlleMarkieren As System.Windows.Forms.Button

End Class
