<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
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
        Me.lblInteropWrapper = New System.Windows.Forms.Label()
        Me.lblActualInteropWrapper = New System.Windows.Forms.Label()
        Me.txtErrorProtokoll = New System.Windows.Forms.TextBox()
        Me.btnShowErrors = New System.Windows.Forms.Button()
        Me.btnEmail = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInteropWrapper
        '
        Me.lblInteropWrapper.AutoSize = True
        Me.lblInteropWrapper.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInteropWrapper.Location = New System.Drawing.Point(9, 26)
        Me.lblInteropWrapper.Name = "lblInteropWrapper"
        Me.lblInteropWrapper.Size = New System.Drawing.Size(133, 19)
        Me.lblInteropWrapper.TabIndex = 3
        Me.lblInteropWrapper.Text = "Interop-Wrapper:"
        '
        'lblActualInteropWrapper
        '
        Me.lblActualInteropWrapper.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActualInteropWrapper.Location = New System.Drawing.Point(148, 30)
        Me.lblActualInteropWrapper.Name = "lblActualInteropWrapper"
        Me.lblActualInteropWrapper.Size = New System.Drawing.Size(824, 14)
        Me.lblActualInteropWrapper.TabIndex = 4
        Me.lblActualInteropWrapper.Text = "ActualInteropWrapper"
        '
        'txtErrorProtokoll
        '
        Me.txtErrorProtokoll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorProtokoll.Location = New System.Drawing.Point(12, 107)
        Me.txtErrorProtokoll.Multiline = True
        Me.txtErrorProtokoll.Name = "txtErrorProtokoll"
        Me.txtErrorProtokoll.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrorProtokoll.Size = New System.Drawing.Size(960, 383)
        Me.txtErrorProtokoll.TabIndex = 5
        '
        'btnShowErrors
        '
        Me.btnShowErrors.Location = New System.Drawing.Point(12, 55)
        Me.btnShowErrors.Name = "btnShowErrors"
        Me.btnShowErrors.Size = New System.Drawing.Size(129, 25)
        Me.btnShowErrors.TabIndex = 6
        Me.btnShowErrors.Text = "Show Errors"
        Me.btnShowErrors.UseVisualStyleBackColor = True
        '
        'btnEmail
        '
        Me.btnEmail.Location = New System.Drawing.Point(154, 56)
        Me.btnEmail.Name = "btnEmail"
        Me.btnEmail.Size = New System.Drawing.Size(154, 23)
        Me.btnEmail.TabIndex = 7
        Me.btnEmail.Text = "Copy Errors to Clipboard"
        Me.btnEmail.UseVisualStyleBackColor = True
        '
        'frmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 502)
        Me.Controls.Add(Me.btnEmail)
        Me.Controls.Add(Me.btnShowErrors)
        Me.Controls.Add(Me.txtErrorProtokoll)
        Me.Controls.Add(Me.lblActualInteropWrapper)
        Me.Controls.Add(Me.lblInteropWrapper)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimumSize = New System.Drawing.Size(400, 140)
        Me.Name = "frmStart"
        Me.ShowIcon = False
        Me.Text = "Interop-Wrapper-Tester"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInteropWrapper As Label
    Friend WithEvents lblActualInteropWrapper As Label
    Friend WithEvents txtErrorProtokoll As TextBox
    Friend WithEvents btnShowErrors As Button
    Friend WithEvents btnEmail As Button
End Class
