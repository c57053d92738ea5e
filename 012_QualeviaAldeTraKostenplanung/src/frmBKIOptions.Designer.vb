<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBKIOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBKIOptions))
        Me.lblImportWas = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.grbOptionen = New System.Windows.Forms.GroupBox()
        Me.ckbLBSchaetzungErstellen = New System.Windows.Forms.CheckBox()
        Me.cboBisStufe = New System.Windows.Forms.ComboBox()
        Me.lblBisStufe = New System.Windows.Forms.Label()
        Me.cboNachLBoderDIN = New System.Windows.Forms.ComboBox()
        Me.ckbKGSchaetzungErstellen = New System.Windows.Forms.CheckBox()
        Me.grbOptionen.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblImportWas
        '
        Me.lblImportWas.Location = New System.Drawing.Point(12, 9)
        Me.lblImportWas.Name = "lblImportWas"
        Me.lblImportWas.Size = New System.Drawing.Size(435, 52)
        Me.lblImportWas.TabIndex = 0
        Me.lblImportWas.Text = "lblImportWas"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(269, 159)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 26)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(361, 159)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(86, 26)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'grbOptionen
        '
        Me.grbOptionen.Controls.Add(Me.ckbLBSchaetzungErstellen)
        Me.grbOptionen.Controls.Add(Me.cboBisStufe)
        Me.grbOptionen.Controls.Add(Me.lblBisStufe)
        Me.grbOptionen.Controls.Add(Me.cboNachLBoderDIN)
        Me.grbOptionen.Controls.Add(Me.ckbKGSchaetzungErstellen)
        Me.grbOptionen.Location = New System.Drawing.Point(9, 64)
        Me.grbOptionen.Name = "grbOptionen"
        Me.grbOptionen.Size = New System.Drawing.Size(438, 76)
        Me.grbOptionen.TabIndex = 3
        Me.grbOptionen.TabStop = False
        Me.grbOptionen.Text = "Optionen"
        '
        'ckbLBSchaetzungErstellen
        '
        Me.ckbLBSchaetzungErstellen.AutoSize = True
        Me.ckbLBSchaetzungErstellen.Location = New System.Drawing.Point(10, 44)
        Me.ckbLBSchaetzungErstellen.Name = "ckbLBSchaetzungErstellen"
        Me.ckbLBSchaetzungErstellen.Size = New System.Drawing.Size(135, 17)
        Me.ckbLBSchaetzungErstellen.TabIndex = 4
        Me.ckbLBSchaetzungErstellen.Text = "LB Schätzung erstellen"
        Me.ckbLBSchaetzungErstellen.UseVisualStyleBackColor = True
        '
        'cboBisStufe
        '
        Me.cboBisStufe.FormattingEnabled = True
        Me.cboBisStufe.Location = New System.Drawing.Point(372, 20)
        Me.cboBisStufe.Name = "cboBisStufe"
        Me.cboBisStufe.Size = New System.Drawing.Size(51, 21)
        Me.cboBisStufe.TabIndex = 3
        '
        'lblBisStufe
        '
        Me.lblBisStufe.AutoSize = True
        Me.lblBisStufe.Location = New System.Drawing.Point(318, 22)
        Me.lblBisStufe.Name = "lblBisStufe"
        Me.lblBisStufe.Size = New System.Drawing.Size(48, 13)
        Me.lblBisStufe.TabIndex = 2
        Me.lblBisStufe.Text = "bis Stufe"
        '
        'cboNachLBoderDIN
        '
        Me.cboNachLBoderDIN.FormattingEnabled = True
        Me.cboNachLBoderDIN.Location = New System.Drawing.Point(180, 19)
        Me.cboNachLBoderDIN.Name = "cboNachLBoderDIN"
        Me.cboNachLBoderDIN.Size = New System.Drawing.Size(123, 21)
        Me.cboNachLBoderDIN.TabIndex = 1
        '
        'ckbKGSchaetzungErstellen
        '
        Me.ckbKGSchaetzungErstellen.AutoSize = True
        Me.ckbKGSchaetzungErstellen.Location = New System.Drawing.Point(10, 21)
        Me.ckbKGSchaetzungErstellen.Name = "ckbKGSchaetzungErstellen"
        Me.ckbKGSchaetzungErstellen.Size = New System.Drawing.Size(164, 17)
        Me.ckbKGSchaetzungErstellen.TabIndex = 0
        Me.ckbKGSchaetzungErstellen.Text = "KG Schätzung erstellen nach"
        Me.ckbKGSchaetzungErstellen.UseVisualStyleBackColor = True
        '
        'frmBKIOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(459, 197)
        Me.Controls.Add(Me.grbOptionen)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblImportWas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBKIOptions"
        Me.Text = "Import aus BKI"
        Me.grbOptionen.ResumeLayout(False)
        Me.grbOptionen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblImportWas As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents grbOptionen As System.Windows.Forms.GroupBox
    Friend WithEvents cboNachLBoderDIN As System.Windows.Forms.ComboBox
    Friend WithEvents ckbKGSchaetzungErstellen As System.Windows.Forms.CheckBox
    Friend WithEvents lblBisStufe As System.Windows.Forms.Label
    Friend WithEvents ckbLBSchaetzungErstellen As System.Windows.Forms.CheckBox
    Friend WithEvents cboBisStufe As System.Windows.Forms.ComboBox
End Class
