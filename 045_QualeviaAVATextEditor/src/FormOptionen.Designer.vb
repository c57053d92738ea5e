<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptionen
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
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TextBoxBreite = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxSave = New System.Windows.Forms.CheckBox()
        Me.TabControlSettings = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.CheckBoxWmf = New System.Windows.Forms.CheckBox()
        Me.CheckBoxChar = New System.Windows.Forms.CheckBox()
        Me.CheckBoxScale = New System.Windows.Forms.CheckBox()
        Me.TabControlSettings.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(225, 117)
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
        Me.ButtonOk.Location = New System.Drawing.Point(121, 117)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(86, 26)
        Me.ButtonOk.TabIndex = 14
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TextBoxBreite
        '
        Me.TextBoxBreite.Location = New System.Drawing.Point(88, 12)
        Me.TextBoxBreite.Name = "TextBoxBreite"
        Me.TextBoxBreite.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxBreite.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Textbreite"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(194, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "mm"
        '
        'CheckBoxSave
        '
        Me.CheckBoxSave.AutoSize = True
        Me.CheckBoxSave.Location = New System.Drawing.Point(11, 38)
        Me.CheckBoxSave.Name = "CheckBoxSave"
        Me.CheckBoxSave.Size = New System.Drawing.Size(188, 17)
        Me.CheckBoxSave.TabIndex = 19
        Me.CheckBoxSave.Text = "Einstellung als Standard speichern"
        Me.CheckBoxSave.UseVisualStyleBackColor = True
        '
        'TabControlSettings
        '
        Me.TabControlSettings.Controls.Add(Me.TabPage1)
        Me.TabControlSettings.Controls.Add(Me.TabPage2)
        Me.TabControlSettings.Location = New System.Drawing.Point(-3, 2)
        Me.TabControlSettings.Name = "TabControlSettings"
        Me.TabControlSettings.SelectedIndex = 0
        Me.TabControlSettings.Size = New System.Drawing.Size(327, 105)
        Me.TabControlSettings.TabIndex = 20
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.CheckBoxSave)
        Me.TabPage1.Controls.Add(Me.TextBoxBreite)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(319, 79)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Textbreite"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CheckBoxWmf)
        Me.TabPage2.Controls.Add(Me.CheckBoxChar)
        Me.TabPage2.Controls.Add(Me.CheckBoxScale)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(319, 79)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Grafiken"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CheckBoxWmf
        '
        Me.CheckBoxWmf.AutoSize = True
        Me.CheckBoxWmf.Location = New System.Drawing.Point(11, 12)
        Me.CheckBoxWmf.Name = "CheckBoxWmf"
        Me.CheckBoxWmf.Size = New System.Drawing.Size(158, 17)
        Me.CheckBoxWmf.TabIndex = 2
        Me.CheckBoxWmf.Text = "Grafiken als WMF einbetten"
        Me.CheckBoxWmf.UseVisualStyleBackColor = True
        '
        'CheckBoxChar
        '
        Me.CheckBoxChar.AutoSize = True
        Me.CheckBoxChar.Location = New System.Drawing.Point(11, 35)
        Me.CheckBoxChar.Name = "CheckBoxChar"
        Me.CheckBoxChar.Size = New System.Drawing.Size(168, 17)
        Me.CheckBoxChar.TabIndex = 1
        Me.CheckBoxChar.Text = "Grafiken als Zeichen einfügen"
        Me.CheckBoxChar.UseVisualStyleBackColor = True
        '
        'CheckBoxScale
        '
        Me.CheckBoxScale.AutoSize = True
        Me.CheckBoxScale.Location = New System.Drawing.Point(11, 58)
        Me.CheckBoxScale.Name = "CheckBoxScale"
        Me.CheckBoxScale.Size = New System.Drawing.Size(166, 17)
        Me.CheckBoxScale.TabIndex = 0
        Me.CheckBoxScale.Text = "Sehr große Grafiken skalieren"
        Me.CheckBoxScale.UseVisualStyleBackColor = True
        '
        'FormOptionen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 150)
        Me.Controls.Add(Me.TabControlSettings)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOptionen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Optionen"
        Me.TabControlSettings.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TextBoxBreite As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSave As System.Windows.Forms.CheckBox
    Friend WithEvents TabControlSettings As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxChar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxScale As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxWmf As System.Windows.Forms.CheckBox
End Class
