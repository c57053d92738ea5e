<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSirADosOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSirADosOptions))
        Me.grbOptionen = New System.Windows.Forms.GroupBox()
        Me.ckbLBSchaetzungErstellen = New System.Windows.Forms.CheckBox()
        Me.ckbKGSchaetzungErstellen = New System.Windows.Forms.CheckBox()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grbOptionen.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbOptionen
        '
        Me.grbOptionen.Controls.Add(Me.ckbLBSchaetzungErstellen)
        Me.grbOptionen.Controls.Add(Me.ckbKGSchaetzungErstellen)
        Me.grbOptionen.Location = New System.Drawing.Point(12, 12)
        Me.grbOptionen.Name = "grbOptionen"
        Me.grbOptionen.Size = New System.Drawing.Size(257, 76)
        Me.grbOptionen.TabIndex = 6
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
        'ckbKGSchaetzungErstellen
        '
        Me.ckbKGSchaetzungErstellen.AutoSize = True
        Me.ckbKGSchaetzungErstellen.Location = New System.Drawing.Point(10, 21)
        Me.ckbKGSchaetzungErstellen.Name = "ckbKGSchaetzungErstellen"
        Me.ckbKGSchaetzungErstellen.Size = New System.Drawing.Size(219, 17)
        Me.ckbKGSchaetzungErstellen.TabIndex = 0
        Me.ckbKGSchaetzungErstellen.Text = "KG Schätzung erstellen nach DIN276-08"
        Me.ckbKGSchaetzungErstellen.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(183, 104)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(86, 26)
        Me.btnAbbruch.TabIndex = 5
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(91, 104)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 26)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmSirADosOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 146)
        Me.Controls.Add(Me.grbOptionen)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSirADosOptions"
        Me.Text = "Import aus sirAdos (MDI)"
        Me.grbOptionen.ResumeLayout(False)
        Me.grbOptionen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbOptionen As System.Windows.Forms.GroupBox
    Friend WithEvents ckbLBSchaetzungErstellen As System.Windows.Forms.CheckBox
    Friend WithEvents ckbKGSchaetzungErstellen As System.Windows.Forms.CheckBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
