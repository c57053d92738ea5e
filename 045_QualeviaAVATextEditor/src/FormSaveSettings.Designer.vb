<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSaveSettings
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
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.TextBoxBreite = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxFonts = New System.Windows.Forms.ComboBox
        Me.CheckBoxTextbreite = New System.Windows.Forms.CheckBox
        Me.CheckBoxSchrift = New System.Windows.Forms.CheckBox
        Me.CheckBoxTabs = New System.Windows.Forms.CheckBox
        Me.CheckBoxStyles = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.ComboBoxFontSize = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(246, 135)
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
        Me.ButtonOk.Location = New System.Drawing.Point(142, 135)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(86, 26)
        Me.ButtonOk.TabIndex = 14
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TextBoxBreite
        '
        Me.TextBoxBreite.Location = New System.Drawing.Point(132, 22)
        Me.TextBoxBreite.Name = "TextBoxBreite"
        Me.TextBoxBreite.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxBreite.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "mm"
        '
        'ComboBoxFonts
        '
        Me.ComboBoxFonts.FormattingEnabled = True
        Me.ComboBoxFonts.Location = New System.Drawing.Point(132, 48)
        Me.ComboBoxFonts.Name = "ComboBoxFonts"
        Me.ComboBoxFonts.Size = New System.Drawing.Size(129, 21)
        Me.ComboBoxFonts.TabIndex = 19
        '
        'CheckBoxTextbreite
        '
        Me.CheckBoxTextbreite.AutoSize = True
        Me.CheckBoxTextbreite.Checked = True
        Me.CheckBoxTextbreite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTextbreite.Location = New System.Drawing.Point(26, 24)
        Me.CheckBoxTextbreite.Name = "CheckBoxTextbreite"
        Me.CheckBoxTextbreite.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxTextbreite.TabIndex = 23
        Me.CheckBoxTextbreite.Text = "Textbreite"
        Me.CheckBoxTextbreite.UseVisualStyleBackColor = True
        '
        'CheckBoxSchrift
        '
        Me.CheckBoxSchrift.AutoSize = True
        Me.CheckBoxSchrift.Checked = True
        Me.CheckBoxSchrift.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSchrift.Location = New System.Drawing.Point(26, 50)
        Me.CheckBoxSchrift.Name = "CheckBoxSchrift"
        Me.CheckBoxSchrift.Size = New System.Drawing.Size(56, 17)
        Me.CheckBoxSchrift.TabIndex = 24
        Me.CheckBoxSchrift.Text = "Schrift"
        Me.CheckBoxSchrift.UseVisualStyleBackColor = True
        '
        'CheckBoxTabs
        '
        Me.CheckBoxTabs.AutoSize = True
        Me.CheckBoxTabs.Checked = True
        Me.CheckBoxTabs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTabs.Location = New System.Drawing.Point(26, 77)
        Me.CheckBoxTabs.Name = "CheckBoxTabs"
        Me.CheckBoxTabs.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxTabs.TabIndex = 25
        Me.CheckBoxTabs.Text = "Tabulatoren"
        Me.CheckBoxTabs.UseVisualStyleBackColor = True
        '
        'CheckBoxStyles
        '
        Me.CheckBoxStyles.AutoSize = True
        Me.CheckBoxStyles.Location = New System.Drawing.Point(26, 103)
        Me.CheckBoxStyles.Name = "CheckBoxStyles"
        Me.CheckBoxStyles.Size = New System.Drawing.Size(99, 17)
        Me.CheckBoxStyles.TabIndex = 26
        Me.CheckBoxStyles.Text = "Formatvorlagen"
        Me.CheckBoxStyles.UseVisualStyleBackColor = True
        Me.CheckBoxStyles.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(132, 75)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(129, 23)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "Tabulatoren einstellen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ComboBoxFontSize
        '
        Me.ComboBoxFontSize.FormattingEnabled = True
        Me.ComboBoxFontSize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"})
        Me.ComboBoxFontSize.Location = New System.Drawing.Point(267, 48)
        Me.ComboBoxFontSize.Name = "ComboBoxFontSize"
        Me.ComboBoxFontSize.Size = New System.Drawing.Size(53, 21)
        Me.ComboBoxFontSize.TabIndex = 28
        '
        'FormSaveSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(343, 173)
        Me.Controls.Add(Me.ComboBoxFontSize)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBoxStyles)
        Me.Controls.Add(Me.CheckBoxTabs)
        Me.Controls.Add(Me.CheckBoxSchrift)
        Me.Controls.Add(Me.CheckBoxTextbreite)
        Me.Controls.Add(Me.ComboBoxFonts)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxBreite)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSaveSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Einstellungen als Standard speichern"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TextBoxBreite As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFonts As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxTextbreite As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSchrift As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTabs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxStyles As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBoxFontSize As System.Windows.Forms.ComboBox
End Class
