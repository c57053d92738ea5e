<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNeuLosBauteil
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNeuLosBauteil))
        Me.txtNr = New System.Windows.Forms.TextBox()
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.lblNr = New System.Windows.Forms.Label()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNeuWeiter = New System.Windows.Forms.Button()
        Me.btnLangtext = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtNr
        '
        Me.txtNr.Location = New System.Drawing.Point(19, 30)
        Me.txtNr.Name = "txtNr"
        Me.txtNr.Size = New System.Drawing.Size(103, 20)
        Me.txtNr.TabIndex = 0
        '
        'txtBez
        '
        Me.txtBez.Location = New System.Drawing.Point(128, 30)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(284, 20)
        Me.txtBez.TabIndex = 1
        '
        'lblNr
        '
        Me.lblNr.AutoSize = True
        Me.lblNr.Location = New System.Drawing.Point(16, 9)
        Me.lblNr.Name = "lblNr"
        Me.lblNr.Size = New System.Drawing.Size(46, 13)
        Me.lblNr.TabIndex = 2
        Me.lblNr.Text = "Nummer"
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Location = New System.Drawing.Point(125, 9)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(69, 13)
        Me.lblBez.TabIndex = 3
        Me.lblBez.Text = "Bezeichnung"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(240, 56)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(83, 26)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(329, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(83, 26)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNeuWeiter
        '
        Me.btnNeuWeiter.Location = New System.Drawing.Point(151, 56)
        Me.btnNeuWeiter.Name = "btnNeuWeiter"
        Me.btnNeuWeiter.Size = New System.Drawing.Size(83, 26)
        Me.btnNeuWeiter.TabIndex = 6
        Me.btnNeuWeiter.Text = "&Neu weiter"
        Me.btnNeuWeiter.UseVisualStyleBackColor = True
        '
        'btnLangtext
        '
        Me.btnLangtext.Location = New System.Drawing.Point(272, 3)
        Me.btnLangtext.Name = "btnLangtext"
        Me.btnLangtext.Size = New System.Drawing.Size(140, 24)
        Me.btnLangtext.TabIndex = 7
        Me.btnLangtext.Text = "LBNr, Langtexteingabe ..."
        Me.btnLangtext.UseVisualStyleBackColor = True
        '
        'frmNeuLosBauteil
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 94)
        Me.Controls.Add(Me.btnLangtext)
        Me.Controls.Add(Me.btnNeuWeiter)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.lblNr)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.txtNr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNeuLosBauteil"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNr As System.Windows.Forms.TextBox
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents lblNr As System.Windows.Forms.Label
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNeuWeiter As System.Windows.Forms.Button
    Friend WithEvents btnLangtext As System.Windows.Forms.Button
End Class
