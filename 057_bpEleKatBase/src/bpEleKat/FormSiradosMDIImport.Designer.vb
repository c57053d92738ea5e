Namespace bpEleKat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSiradosMDIImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSiradosMDIImport))
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.GroupBoxPreisVorgabe = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPreis3 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPreis2 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPreis1 = New System.Windows.Forms.RadioButton()
        Me.TextBoxPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxWaehrung = New System.Windows.Forms.TextBox()
        Me.ComboBoxName = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonDatei = New System.Windows.Forms.Button()
        Me.ButtonVerzeichnis = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBoxUeberschreiben = New System.Windows.Forms.GroupBox()
        Me.RadioButtonUeberschreiben2 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonUeberschreiben1 = New System.Windows.Forms.RadioButton()
        Me.CheckBoxSkizzen = New System.Windows.Forms.CheckBox()
        Me.TextBoxSkizzenPfad = New System.Windows.Forms.TextBox()
        Me.ButtonSkizzenPfad = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxStamm = New System.Windows.Forms.TextBox()
        Me.GroupBoxPreisVorgabe.SuspendLayout
        Me.GroupBoxUeberschreiben.SuspendLayout
        Me.SuspendLayout
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(412, 339)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 26)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = true
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(268, 339)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(126, 26)
        Me.ButtonOk.TabIndex = 12
        Me.ButtonOk.Text = "Konvertierung starten"
        Me.ButtonOk.UseVisualStyleBackColor = true
        '
        'GroupBoxPreisVorgabe
        '
        Me.GroupBoxPreisVorgabe.Controls.Add(Me.RadioButtonPreis3)
        Me.GroupBoxPreisVorgabe.Controls.Add(Me.RadioButtonPreis2)
        Me.GroupBoxPreisVorgabe.Controls.Add(Me.RadioButtonPreis1)
        Me.GroupBoxPreisVorgabe.Location = New System.Drawing.Point(12, 178)
        Me.GroupBoxPreisVorgabe.Name = "GroupBoxPreisVorgabe"
        Me.GroupBoxPreisVorgabe.Size = New System.Drawing.Size(275, 44)
        Me.GroupBoxPreisVorgabe.TabIndex = 17
        Me.GroupBoxPreisVorgabe.TabStop = false
        Me.GroupBoxPreisVorgabe.Text = "Preisvorgabe"
        '
        'RadioButtonPreis3
        '
        Me.RadioButtonPreis3.AutoSize = true
        Me.RadioButtonPreis3.Location = New System.Drawing.Point(198, 19)
        Me.RadioButtonPreis3.Name = "RadioButtonPreis3"
        Me.RadioButtonPreis3.Size = New System.Drawing.Size(65, 17)
        Me.RadioButtonPreis3.TabIndex = 19
        Me.RadioButtonPreis3.Text = "Bis Preis"
        Me.RadioButtonPreis3.UseVisualStyleBackColor = true
        '
        'RadioButtonPreis2
        '
        Me.RadioButtonPreis2.AutoSize = true
        Me.RadioButtonPreis2.Checked = true
        Me.RadioButtonPreis2.Location = New System.Drawing.Point(102, 19)
        Me.RadioButtonPreis2.Name = "RadioButtonPreis2"
        Me.RadioButtonPreis2.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonPreis2.TabIndex = 18
        Me.RadioButtonPreis2.TabStop = true
        Me.RadioButtonPreis2.Text = "Mittel Preis"
        Me.RadioButtonPreis2.UseVisualStyleBackColor = true
        '
        'RadioButtonPreis1
        '
        Me.RadioButtonPreis1.AutoSize = true
        Me.RadioButtonPreis1.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonPreis1.Name = "RadioButtonPreis1"
        Me.RadioButtonPreis1.Size = New System.Drawing.Size(70, 17)
        Me.RadioButtonPreis1.TabIndex = 17
        Me.RadioButtonPreis1.Text = "Von Preis"
        Me.RadioButtonPreis1.UseVisualStyleBackColor = true
        '
        'TextBoxPath
        '
        Me.TextBoxPath.Enabled = false
        Me.TextBoxPath.Location = New System.Drawing.Point(12, 29)
        Me.TextBoxPath.Multiline = true
        Me.TextBoxPath.Name = "TextBoxPath"
        Me.TextBoxPath.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxPath.Size = New System.Drawing.Size(369, 64)
        Me.TextBoxPath.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(309, 199)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Währung Elementkatalog"
        '
        'TextBoxWaehrung
        '
        Me.TextBoxWaehrung.Enabled = false
        Me.TextBoxWaehrung.Location = New System.Drawing.Point(446, 196)
        Me.TextBoxWaehrung.Name = "TextBoxWaehrung"
        Me.TextBoxWaehrung.Size = New System.Drawing.Size(51, 20)
        Me.TextBoxWaehrung.TabIndex = 20
        Me.TextBoxWaehrung.Text = "EUR"
        '
        'ComboBoxName
        '
        Me.ComboBoxName.FormattingEnabled = true
        Me.ComboBoxName.Location = New System.Drawing.Point(12, 122)
        Me.ComboBoxName.Name = "ComboBoxName"
        Me.ComboBoxName.Size = New System.Drawing.Size(485, 21)
        Me.ComboBoxName.TabIndex = 21
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 310)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(485, 23)
        Me.ProgressBar1.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(12, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Anzeigename des Elementkatalogs"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(9, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Zu konvertierende Dateien"
        '
        'ButtonDatei
        '
        Me.ButtonDatei.Location = New System.Drawing.Point(387, 29)
        Me.ButtonDatei.Name = "ButtonDatei"
        Me.ButtonDatei.Size = New System.Drawing.Size(110, 26)
        Me.ButtonDatei.TabIndex = 25
        Me.ButtonDatei.Text = "Dateien wählen"
        Me.ButtonDatei.UseVisualStyleBackColor = true
        '
        'ButtonVerzeichnis
        '
        Me.ButtonVerzeichnis.Location = New System.Drawing.Point(387, 67)
        Me.ButtonVerzeichnis.Name = "ButtonVerzeichnis"
        Me.ButtonVerzeichnis.Size = New System.Drawing.Size(110, 26)
        Me.ButtonVerzeichnis.TabIndex = 26
        Me.ButtonVerzeichnis.Text = "Verzeichnis wählen"
        Me.ButtonVerzeichnis.UseVisualStyleBackColor = true
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "MDI|*.mdi"
        Me.OpenFileDialog1.Multiselect = true
        '
        'GroupBoxUeberschreiben
        '
        Me.GroupBoxUeberschreiben.Controls.Add(Me.RadioButtonUeberschreiben2)
        Me.GroupBoxUeberschreiben.Controls.Add(Me.RadioButtonUeberschreiben1)
        Me.GroupBoxUeberschreiben.Location = New System.Drawing.Point(12, 228)
        Me.GroupBoxUeberschreiben.Name = "GroupBoxUeberschreiben"
        Me.GroupBoxUeberschreiben.Size = New System.Drawing.Size(485, 44)
        Me.GroupBoxUeberschreiben.TabIndex = 27
        Me.GroupBoxUeberschreiben.TabStop = false
        '
        'RadioButtonUeberschreiben2
        '
        Me.RadioButtonUeberschreiben2.AutoSize = true
        Me.RadioButtonUeberschreiben2.Checked = true
        Me.RadioButtonUeberschreiben2.Location = New System.Drawing.Point(256, 19)
        Me.RadioButtonUeberschreiben2.Name = "RadioButtonUeberschreiben2"
        Me.RadioButtonUeberschreiben2.Size = New System.Drawing.Size(211, 17)
        Me.RadioButtonUeberschreiben2.TabIndex = 1
        Me.RadioButtonUeberschreiben2.TabStop = true
        Me.RadioButtonUeberschreiben2.Text = "Vorhandenen Elementkatalog loeschen"
        Me.RadioButtonUeberschreiben2.UseVisualStyleBackColor = true
        '
        'RadioButtonUeberschreiben1
        '
        Me.RadioButtonUeberschreiben1.AutoSize = true
        Me.RadioButtonUeberschreiben1.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonUeberschreiben1.Name = "RadioButtonUeberschreiben1"
        Me.RadioButtonUeberschreiben1.Size = New System.Drawing.Size(211, 17)
        Me.RadioButtonUeberschreiben1.TabIndex = 0
        Me.RadioButtonUeberschreiben1.Text = "Elemente an Elementkatalog anhängen"
        Me.RadioButtonUeberschreiben1.UseVisualStyleBackColor = true
        '
        'CheckBoxSkizzen
        '
        Me.CheckBoxSkizzen.AutoSize = true
        Me.CheckBoxSkizzen.Checked = true
        Me.CheckBoxSkizzen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSkizzen.Location = New System.Drawing.Point(18, 281)
        Me.CheckBoxSkizzen.Name = "CheckBoxSkizzen"
        Me.CheckBoxSkizzen.Size = New System.Drawing.Size(107, 17)
        Me.CheckBoxSkizzen.TabIndex = 28
        Me.CheckBoxSkizzen.Text = "Skizzen kopieren"
        Me.CheckBoxSkizzen.UseVisualStyleBackColor = true
        '
        'TextBoxSkizzenPfad
        '
        Me.TextBoxSkizzenPfad.Location = New System.Drawing.Point(132, 280)
        Me.TextBoxSkizzenPfad.Name = "TextBoxSkizzenPfad"
        Me.TextBoxSkizzenPfad.Size = New System.Drawing.Size(340, 20)
        Me.TextBoxSkizzenPfad.TabIndex = 29
        '
        'ButtonSkizzenPfad
        '
        Me.ButtonSkizzenPfad.Image = CType(resources.GetObject("ButtonSkizzenPfad.Image"),System.Drawing.Image)
        Me.ButtonSkizzenPfad.Location = New System.Drawing.Point(471, 278)
        Me.ButtonSkizzenPfad.Name = "ButtonSkizzenPfad"
        Me.ButtonSkizzenPfad.Size = New System.Drawing.Size(26, 24)
        Me.ButtonSkizzenPfad.TabIndex = 30
        Me.ButtonSkizzenPfad.UseVisualStyleBackColor = true
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(12, 149)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Stammquelle"
        '
        'TextBoxStamm
        '
        Me.TextBoxStamm.Location = New System.Drawing.Point(90, 146)
        Me.TextBoxStamm.Name = "TextBoxStamm"
        Me.TextBoxStamm.Size = New System.Drawing.Size(35, 20)
        Me.TextBoxStamm.TabIndex = 32
        Me.TextBoxStamm.Text = "HOC"
        '
        'FormSiradosMDIImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 379)
        Me.Controls.Add(Me.TextBoxStamm)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ButtonSkizzenPfad)
        Me.Controls.Add(Me.TextBoxSkizzenPfad)
        Me.Controls.Add(Me.CheckBoxSkizzen)
        Me.Controls.Add(Me.GroupBoxUeberschreiben)
        Me.Controls.Add(Me.ButtonVerzeichnis)
        Me.Controls.Add(Me.ButtonDatei)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ComboBoxName)
        Me.Controls.Add(Me.TextBoxWaehrung)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxPath)
        Me.Controls.Add(Me.GroupBoxPreisVorgabe)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "FormSiradosMDIImport"
        Me.Text = "Elementkatalog MDI Import"
        Me.GroupBoxPreisVorgabe.ResumeLayout(false)
        Me.GroupBoxPreisVorgabe.PerformLayout
        Me.GroupBoxUeberschreiben.ResumeLayout(false)
        Me.GroupBoxUeberschreiben.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents GroupBoxPreisVorgabe As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonPreis3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPreis2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPreis1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxWaehrung As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxName As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonDatei As System.Windows.Forms.Button
    Friend WithEvents ButtonVerzeichnis As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBoxUeberschreiben As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonUeberschreiben2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonUeberschreiben1 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxSkizzen As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxSkizzenPfad As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSkizzenPfad As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStamm As System.Windows.Forms.TextBox
End Class
End Namespace
