<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAskForVar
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
        Me.lblCaptionUndUnit = New System.Windows.Forms.Label()
        Me.txtVariblenWert = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCaptionUndUnit
        '
        Me.lblCaptionUndUnit.AutoSize = True
        Me.lblCaptionUndUnit.Location = New System.Drawing.Point(24, 21)
        Me.lblCaptionUndUnit.Name = "lblCaptionUndUnit"
        Me.lblCaptionUndUnit.Size = New System.Drawing.Size(152, 13)
        Me.lblCaptionUndUnit.TabIndex = 0
        Me.lblCaptionUndUnit.Text = "VariableCaption in VariableUnit"
        '
        'txtVariblenWert
        '
        Me.txtVariblenWert.Location = New System.Drawing.Point(27, 40)
        Me.txtVariblenWert.Name = "txtVariblenWert"
        Me.txtVariblenWert.Size = New System.Drawing.Size(85, 20)
        Me.txtVariblenWert.TabIndex = 1
        Me.txtVariblenWert.Text = "1"
        Me.txtVariblenWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(227, 40)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(83, 20)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmAskForVar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 80)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtVariblenWert)
        Me.Controls.Add(Me.lblCaptionUndUnit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAskForVar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAskForVar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaptionUndUnit As System.Windows.Forms.Label
    Friend WithEvents txtVariblenWert As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
