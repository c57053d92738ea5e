<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSkizze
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
        Me.PictureBoxSkizze1 = New torviNex.PictureBoxSkizze
        CType(Me.PictureBoxSkizze1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxSkizze1
        '
        Me.PictureBoxSkizze1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxSkizze1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxSkizze1.Name = "PictureBoxSkizze1"
        Me.PictureBoxSkizze1.Size = New System.Drawing.Size(600, 450)
        Me.PictureBoxSkizze1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxSkizze1.TabIndex = 0
        Me.PictureBoxSkizze1.TabStop = False
        '
        'FormSkizze
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 450)
        Me.Controls.Add(Me.PictureBoxSkizze1)
        Me.Name = "FormSkizze"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Skizze"
        CType(Me.PictureBoxSkizze1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxSkizze1 As torviNex.PictureBoxSkizze
End Class
