<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBezugsgroessenAbfrage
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
        Me.cobBezgroessenKuerzel = New System.Windows.Forms.ComboBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.lblZielBezugsgroesse = New System.Windows.Forms.Label()
        Me.lblQuellBezugsgroesse = New System.Windows.Forms.Label()
        Me.txtZielBezugsgroesseWert = New System.Windows.Forms.TextBox()
        Me.lblDimension = New System.Windows.Forms.Label()
        Me.txtQuellBezugsgroesseWert = New System.Windows.Forms.TextBox()
        Me.lblFaktor = New System.Windows.Forms.Label()
        Me.lblFaktorWert = New System.Windows.Forms.Label()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cobBezgroessenKuerzel
        '
        Me.cobBezgroessenKuerzel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobBezgroessenKuerzel.FormattingEnabled = True
        Me.cobBezgroessenKuerzel.Location = New System.Drawing.Point(12, 11)
        Me.cobBezgroessenKuerzel.Name = "cobBezgroessenKuerzel"
        Me.cobBezgroessenKuerzel.Size = New System.Drawing.Size(88, 21)
        Me.cobBezgroessenKuerzel.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(126, 105)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(81, 25)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'lblZielBezugsgroesse
        '
        Me.lblZielBezugsgroesse.Location = New System.Drawing.Point(154, 41)
        Me.lblZielBezugsgroesse.Name = "lblZielBezugsgroesse"
        Me.lblZielBezugsgroesse.Size = New System.Drawing.Size(28, 19)
        Me.lblZielBezugsgroesse.TabIndex = 11
        Me.lblZielBezugsgroesse.Text = "Ziel"
        Me.lblZielBezugsgroesse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblQuellBezugsgroesse
        '
        Me.lblQuellBezugsgroesse.Location = New System.Drawing.Point(145, 15)
        Me.lblQuellBezugsgroesse.Name = "lblQuellBezugsgroesse"
        Me.lblQuellBezugsgroesse.Size = New System.Drawing.Size(39, 13)
        Me.lblQuellBezugsgroesse.TabIndex = 12
        Me.lblQuellBezugsgroesse.Text = "Quelle"
        Me.lblQuellBezugsgroesse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZielBezugsgroesseWert
        '
        Me.txtZielBezugsgroesseWert.Location = New System.Drawing.Point(188, 38)
        Me.txtZielBezugsgroesseWert.Name = "txtZielBezugsgroesseWert"
        Me.txtZielBezugsgroesseWert.Size = New System.Drawing.Size(106, 20)
        Me.txtZielBezugsgroesseWert.TabIndex = 13
        Me.txtZielBezugsgroesseWert.Text = "0"
        Me.txtZielBezugsgroesseWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDimension
        '
        Me.lblDimension.Location = New System.Drawing.Point(106, 15)
        Me.lblDimension.Name = "lblDimension"
        Me.lblDimension.Size = New System.Drawing.Size(33, 17)
        Me.lblDimension.TabIndex = 14
        Me.lblDimension.Text = "lblDimension"
        '
        'txtQuellBezugsgroesseWert
        '
        Me.txtQuellBezugsgroesseWert.Location = New System.Drawing.Point(188, 12)
        Me.txtQuellBezugsgroesseWert.Name = "txtQuellBezugsgroesseWert"
        Me.txtQuellBezugsgroesseWert.Size = New System.Drawing.Size(106, 20)
        Me.txtQuellBezugsgroesseWert.TabIndex = 15
        Me.txtQuellBezugsgroesseWert.Text = "0"
        Me.txtQuellBezugsgroesseWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFaktor
        '
        Me.lblFaktor.Location = New System.Drawing.Point(138, 71)
        Me.lblFaktor.Name = "lblFaktor"
        Me.lblFaktor.Size = New System.Drawing.Size(44, 19)
        Me.lblFaktor.TabIndex = 16
        Me.lblFaktor.Text = "Faktor"
        Me.lblFaktor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFaktorWert
        '
        Me.lblFaktorWert.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFaktorWert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFaktorWert.Location = New System.Drawing.Point(188, 71)
        Me.lblFaktorWert.Name = "lblFaktorWert"
        Me.lblFaktorWert.Size = New System.Drawing.Size(106, 19)
        Me.lblFaktorWert.TabIndex = 17
        Me.lblFaktorWert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(213, 105)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(81, 25)
        Me.btnAbbruch.TabIndex = 18
        Me.btnAbbruch.Text = "&Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'frmBezugsgroessenAbfrage
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 142)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.lblFaktorWert)
        Me.Controls.Add(Me.lblFaktor)
        Me.Controls.Add(Me.txtQuellBezugsgroesseWert)
        Me.Controls.Add(Me.lblDimension)
        Me.Controls.Add(Me.txtZielBezugsgroesseWert)
        Me.Controls.Add(Me.lblQuellBezugsgroesse)
        Me.Controls.Add(Me.lblZielBezugsgroesse)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.cobBezgroessenKuerzel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBezugsgroessenAbfrage"
        Me.Text = " Ermittlung Umrechnungsfaktor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cobBezgroessenKuerzel As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblZielBezugsgroesse As System.Windows.Forms.Label
    Friend WithEvents lblQuellBezugsgroesse As System.Windows.Forms.Label
    Friend WithEvents txtZielBezugsgroesseWert As System.Windows.Forms.TextBox
    Friend WithEvents lblDimension As System.Windows.Forms.Label
    Friend WithEvents txtQuellBezugsgroesseWert As System.Windows.Forms.TextBox
    Friend WithEvents lblFaktor As System.Windows.Forms.Label
    Friend WithEvents lblFaktorWert As System.Windows.Forms.Label
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
End Class
