<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormOptionen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonCopyDeep = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCopyShallow = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonDragDropLink = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDragDropDeep = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDragDropShallow = New System.Windows.Forms.RadioButton()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonCopyDeep)
        Me.GroupBox1.Controls.Add(Me.RadioButtonCopyShallow)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(483, 72)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Element speichern unter"
        '
        'RadioButtonCopyDeep
        '
        Me.RadioButtonCopyDeep.AutoSize = True
        Me.RadioButtonCopyDeep.Location = New System.Drawing.Point(6, 42)
        Me.RadioButtonCopyDeep.Name = "RadioButtonCopyDeep"
        Me.RadioButtonCopyDeep.Size = New System.Drawing.Size(281, 17)
        Me.RadioButtonCopyDeep.TabIndex = 1
        Me.RadioButtonCopyDeep.Text = "Unterelemente werden ebenfalls als Kopie gespeichert"
        Me.RadioButtonCopyDeep.UseVisualStyleBackColor = True
        '
        'RadioButtonCopyShallow
        '
        Me.RadioButtonCopyShallow.AutoSize = True
        Me.RadioButtonCopyShallow.Checked = True
        Me.RadioButtonCopyShallow.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonCopyShallow.Name = "RadioButtonCopyShallow"
        Me.RadioButtonCopyShallow.Size = New System.Drawing.Size(235, 17)
        Me.RadioButtonCopyShallow.TabIndex = 0
        Me.RadioButtonCopyShallow.TabStop = True
        Me.RadioButtonCopyShallow.Text = "Unterelemente werden als Verweis eingefügt"
        Me.RadioButtonCopyShallow.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonDragDropLink)
        Me.GroupBox2.Controls.Add(Me.RadioButtonDragDropDeep)
        Me.GroupBox2.Controls.Add(Me.RadioButtonDragDropShallow)
        Me.GroupBox2.Location = New System.Drawing.Point(18, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(477, 96)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Drag and Drop"
        '
        'RadioButtonDragDropLink
        '
        Me.RadioButtonDragDropLink.AutoSize = True
        Me.RadioButtonDragDropLink.Checked = True
        Me.RadioButtonDragDropLink.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonDragDropLink.Name = "RadioButtonDragDropLink"
        Me.RadioButtonDragDropLink.Size = New System.Drawing.Size(104, 17)
        Me.RadioButtonDragDropLink.TabIndex = 4
        Me.RadioButtonDragDropLink.TabStop = True
        Me.RadioButtonDragDropLink.Text = "Verweis erstellen"
        Me.RadioButtonDragDropLink.UseVisualStyleBackColor = True
        '
        'RadioButtonDragDropDeep
        '
        Me.RadioButtonDragDropDeep.AutoSize = True
        Me.RadioButtonDragDropDeep.Location = New System.Drawing.Point(6, 65)
        Me.RadioButtonDragDropDeep.Name = "RadioButtonDragDropDeep"
        Me.RadioButtonDragDropDeep.Size = New System.Drawing.Size(281, 17)
        Me.RadioButtonDragDropDeep.TabIndex = 3
        Me.RadioButtonDragDropDeep.Text = "Unterelemente werden ebenfalls als Kopie gespeichert"
        Me.RadioButtonDragDropDeep.UseVisualStyleBackColor = True
        '
        'RadioButtonDragDropShallow
        '
        Me.RadioButtonDragDropShallow.AutoSize = True
        Me.RadioButtonDragDropShallow.Location = New System.Drawing.Point(6, 42)
        Me.RadioButtonDragDropShallow.Name = "RadioButtonDragDropShallow"
        Me.RadioButtonDragDropShallow.Size = New System.Drawing.Size(235, 17)
        Me.RadioButtonDragDropShallow.TabIndex = 2
        Me.RadioButtonDragDropShallow.Text = "Unterelemente werden als Verweis eingefügt"
        Me.RadioButtonDragDropShallow.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(410, 205)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 26)
        Me.ButtonCancel.TabIndex = 15
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(306, 205)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(86, 26)
        Me.ButtonOk.TabIndex = 14
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'FormOptionen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 243)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormOptionen"
        Me.Text = "Optionen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonCopyShallow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCopyDeep As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonDragDropDeep As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDragDropShallow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDragDropLink As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
End Class
