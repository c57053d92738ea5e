<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGrundBezug
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelBezugsdatumGrund = New System.Windows.Forms.Label
        Me.txtBezugsdatumGrund = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnAbbrechen = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelBezugsdatumGrund
        '
        Me.LabelBezugsdatumGrund.AutoSize = True
        Me.LabelBezugsdatumGrund.Location = New System.Drawing.Point(12, 15)
        Me.LabelBezugsdatumGrund.Name = "LabelBezugsdatumGrund"
        Me.LabelBezugsdatumGrund.Size = New System.Drawing.Size(160, 13)
        Me.LabelBezugsdatumGrund.TabIndex = 0
        Me.LabelBezugsdatumGrund.Text = "Grund-Bezugsdatum (Quartal/Jahr)"
        '
        'txtBezugsdatumGrund
        '
        Me.txtBezugsdatumGrund.Location = New System.Drawing.Point(200, 12)
        Me.txtBezugsdatumGrund.Name = "txtBezugsdatumGrund"
        Me.txtBezugsdatumGrund.Size = New System.Drawing.Size(80, 20)
        Me.txtBezugsdatumGrund.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(124, 45)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbrechen.Location = New System.Drawing.Point(205, 45)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(75, 23)
        Me.btnAbbrechen.TabIndex = 3
        Me.btnAbbrechen.Text = "Abbrechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        '
        'FormGrundBezug
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbrechen
        Me.ClientSize = New System.Drawing.Size(292, 80)
        Me.Controls.Add(Me.LabelBezugsdatumGrund)
        Me.Controls.Add(Me.txtBezugsdatumGrund)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGrundBezug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Grund-Bezugsdatum"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelBezugsdatumGrund As System.Windows.Forms.Label
    Friend WithEvents txtBezugsdatumGrund As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
End Class
