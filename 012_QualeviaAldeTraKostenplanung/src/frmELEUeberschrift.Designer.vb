<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmELEUeberschrift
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
        Me.lblBezeichnung = New System.Windows.Forms.Label()
        Me.txtBezeichnung = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancle = New System.Windows.Forms.Button()
        Me.lblAktuellePosition = New System.Windows.Forms.Label()
        Me.grbUeberschriftPosition = New System.Windows.Forms.GroupBox()
        Me.radUNTERGEORDNET = New System.Windows.Forms.RadioButton()
        Me.radVOR = New System.Windows.Forms.RadioButton()
        Me.radNACH = New System.Windows.Forms.RadioButton()
        Me.grbUeberschriftPosition.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBezeichnung
        '
        Me.lblBezeichnung.AutoSize = True
        Me.lblBezeichnung.Location = New System.Drawing.Point(20, 21)
        Me.lblBezeichnung.Name = "lblBezeichnung"
        Me.lblBezeichnung.Size = New System.Drawing.Size(58, 13)
        Me.lblBezeichnung.TabIndex = 0
        Me.lblBezeichnung.Text = "Überschrift"
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Location = New System.Drawing.Point(95, 18)
        Me.txtBezeichnung.MaxLength = 255
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(374, 20)
        Me.txtBezeichnung.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(302, 170)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 24)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancle
        '
        Me.btnCancle.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancle.Location = New System.Drawing.Point(388, 170)
        Me.btnCancle.Name = "btnCancle"
        Me.btnCancle.Size = New System.Drawing.Size(80, 24)
        Me.btnCancle.TabIndex = 3
        Me.btnCancle.Text = "Abbruch"
        Me.btnCancle.UseVisualStyleBackColor = True
        '
        'lblAktuellePosition
        '
        Me.lblAktuellePosition.AutoSize = True
        Me.lblAktuellePosition.Location = New System.Drawing.Point(20, 53)
        Me.lblAktuellePosition.Name = "lblAktuellePosition"
        Me.lblAktuellePosition.Size = New System.Drawing.Size(92, 13)
        Me.lblAktuellePosition.TabIndex = 4
        Me.lblAktuellePosition.Text = "lblAktuellePosition"
        '
        'grbUeberschriftPosition
        '
        Me.grbUeberschriftPosition.Controls.Add(Me.radUNTERGEORDNET)
        Me.grbUeberschriftPosition.Controls.Add(Me.radVOR)
        Me.grbUeberschriftPosition.Controls.Add(Me.radNACH)
        Me.grbUeberschriftPosition.Location = New System.Drawing.Point(24, 79)
        Me.grbUeberschriftPosition.Name = "grbUeberschriftPosition"
        Me.grbUeberschriftPosition.Size = New System.Drawing.Size(444, 67)
        Me.grbUeberschriftPosition.TabIndex = 5
        Me.grbUeberschriftPosition.TabStop = False
        Me.grbUeberschriftPosition.Text = "Position der Überschrift relativ zur aktuellen Position"
        '
        'radUNTERGEORDNET
        '
        Me.radUNTERGEORDNET.AutoSize = True
        Me.radUNTERGEORDNET.Location = New System.Drawing.Point(308, 30)
        Me.radUNTERGEORDNET.Name = "radUNTERGEORDNET"
        Me.radUNTERGEORDNET.Size = New System.Drawing.Size(130, 17)
        Me.radUNTERGEORDNET.TabIndex = 2
        Me.radUNTERGEORDNET.TabStop = True
        Me.radUNTERGEORDNET.Text = "UNTER aktueller Pos."
        Me.radUNTERGEORDNET.UseVisualStyleBackColor = True
        '
        'radVOR
        '
        Me.radVOR.AutoSize = True
        Me.radVOR.Location = New System.Drawing.Point(163, 30)
        Me.radVOR.Name = "radVOR"
        Me.radVOR.Size = New System.Drawing.Size(115, 17)
        Me.radVOR.TabIndex = 1
        Me.radVOR.TabStop = True
        Me.radVOR.Text = "VOR aktueller Pos."
        Me.radVOR.UseVisualStyleBackColor = True
        '
        'radNACH
        '
        Me.radNACH.AutoSize = True
        Me.radNACH.Location = New System.Drawing.Point(17, 30)
        Me.radNACH.Name = "radNACH"
        Me.radNACH.Size = New System.Drawing.Size(122, 17)
        Me.radNACH.TabIndex = 0
        Me.radNACH.TabStop = True
        Me.radNACH.Text = "NACH aktueller Pos."
        Me.radNACH.UseVisualStyleBackColor = True
        '
        'frmELEUeberschrift
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancle
        Me.ClientSize = New System.Drawing.Size(487, 207)
        Me.Controls.Add(Me.grbUeberschriftPosition)
        Me.Controls.Add(Me.lblAktuellePosition)
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtBezeichnung)
        Me.Controls.Add(Me.lblBezeichnung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmELEUeberschrift"
        Me.Text = "Überschrift hinzufügen"
        Me.grbUeberschriftPosition.ResumeLayout(False)
        Me.grbUeberschriftPosition.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBezeichnung As System.Windows.Forms.Label
    Friend WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancle As System.Windows.Forms.Button
    Friend WithEvents lblAktuellePosition As Label
    Friend WithEvents grbUeberschriftPosition As GroupBox
    Friend WithEvents radVOR As RadioButton
    Friend WithEvents radNACH As RadioButton
    Friend WithEvents radUNTERGEORDNET As RadioButton
End Class
