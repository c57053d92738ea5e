<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNeuKategorie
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
        Me.txtBezHauptKat = New System.Windows.Forms.TextBox()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtBezHauptKat
        '
        Me.txtBezHauptKat.Location = New System.Drawing.Point(84, 12)
        Me.txtBezHauptKat.MaxLength = 50
        Me.txtBezHauptKat.Name = "txtBezHauptKat"
        Me.txtBezHauptKat.Size = New System.Drawing.Size(362, 20)
        Me.txtBezHauptKat.TabIndex = 0
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Location = New System.Drawing.Point(12, 15)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(69, 13)
        Me.lblBez.TabIndex = 1
        Me.lblBez.Text = "Bezeichnung"
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(388, 37)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(58, 22)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(324, 37)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(58, 22)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmNeuKategorie
        '
        Me.AcceptButton = Me.btnOk
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(458, 71)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.txtBezHauptKat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNeuKategorie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Neue Haupt-/Unterkategorie"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBezHauptKat As System.Windows.Forms.TextBox
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
