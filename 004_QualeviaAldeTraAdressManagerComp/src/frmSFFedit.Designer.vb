<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSFFedit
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_Feld = New System.Windows.Forms.Label
        Me.cmbFeld = New System.Windows.Forms.ComboBox
        Me.Label_Bedingung = New System.Windows.Forms.Label
        Me.cmbBedingung = New System.Windows.Forms.ComboBox
        Me.Label_Wert = New System.Windows.Forms.Label
        Me.cmbWert = New System.Windows.Forms.ComboBox
        Me.Label_Name = New System.Windows.Forms.Label
        Me.txtBox_FilterName = New System.Windows.Forms.TextBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label_Feld
        '
        Me.Label_Feld.AutoSize = True
        Me.Label_Feld.Location = New System.Drawing.Point(12, 15)
        Me.Label_Feld.Name = "Label_Feld"
        Me.Label_Feld.Text = ModAllgTranNet.Trt("Feld:")
        '
        'cmbFeld
        '
        Me.cmbFeld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFeld.DropDownHeight = 150
        Me.cmbFeld.Location = New System.Drawing.Point(110, 12)
        Me.cmbFeld.Name = "cmbFeld"
        Me.cmbFeld.Size = New System.Drawing.Size(250, 21)
        Me.cmbFeld.TabIndex = 0
        '
        'Label_Bedingung
        '
        Me.Label_Bedingung.AutoSize = True
        Me.Label_Bedingung.Location = New System.Drawing.Point(12, 42)
        Me.Label_Bedingung.Name = "Label_Bedingung"
        Me.Label_Bedingung.Text = ModAllgTranNet.Trt("Bedingung:")
        '
        'cmbBedingung
        '
        Me.cmbBedingung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBedingung.Location = New System.Drawing.Point(110, 39)
        Me.cmbBedingung.Name = "cmbBedingung"
        Me.cmbBedingung.Size = New System.Drawing.Size(100, 21)
        Me.cmbBedingung.TabIndex = 1
        '
        'Label_Wert
        '
        Me.Label_Wert.AutoSize = True
        Me.Label_Wert.Location = New System.Drawing.Point(12, 69)
        Me.Label_Wert.Name = "Label_Wert"
        Me.Label_Wert.Text = ModAllgTranNet.Trt("Wert:")
        '
        'cmbWert
        '
        Me.cmbWert.DropDownHeight = 250
        Me.cmbWert.Location = New System.Drawing.Point(110, 66)
        Me.cmbWert.Name = "cmbWert"
        Me.cmbWert.Size = New System.Drawing.Size(250, 21)
        Me.cmbWert.TabIndex = 2
        '
        'Label_Name
        '
        Me.Label_Name.AutoSize = True
        Me.Label_Name.Location = New System.Drawing.Point(12, 96)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Text = ModAllgTranNet.Trt("Filter-Bezeichnung:")
        '
        'txtBox_FilterName
        '
        Me.txtBox_FilterName.Location = New System.Drawing.Point(110, 93)
        Me.txtBox_FilterName.Name = "txtBox_FilterName"
        Me.txtBox_FilterName.Size = New System.Drawing.Size(250, 20)
        Me.txtBox_FilterName.TabIndex = 3
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(204, 126)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 4
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(285, 126)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Abbrechen"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'frmSFFedit
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(372, 161)
        Me.Controls.Add(Me.Label_Feld)
        Me.Controls.Add(Me.cmbFeld)
        Me.Controls.Add(Me.Label_Bedingung)
        Me.Controls.Add(Me.cmbBedingung)
        Me.Controls.Add(Me.Label_Wert)
        Me.Controls.Add(Me.cmbWert)
        Me.Controls.Add(Me.Label_Name)
        Me.Controls.Add(Me.txtBox_FilterName)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSFFedit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ModAllgTranNet.Trt("Filter nach Feld")
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label_Feld As System.Windows.Forms.Label
    Friend WithEvents cmbFeld As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bedingung As System.Windows.Forms.Label
    Friend WithEvents cmbBedingung As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Wert As System.Windows.Forms.Label
    Friend WithEvents cmbWert As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents txtBox_FilterName As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
End Class
