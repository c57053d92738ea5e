<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLB_DIN_Auswahl
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLB_DIN_Auswahl))
        Me.grbAuswahl = New System.Windows.Forms.GroupBox()
        Me.chkDIN18 = New System.Windows.Forms.CheckBox()
        Me.chkAKS = New System.Windows.Forms.CheckBox()
        Me.chkFreieKG = New System.Windows.Forms.CheckBox()
        Me.chkDIN81 = New System.Windows.Forms.CheckBox()
        Me.chkDIN93 = New System.Windows.Forms.CheckBox()
        Me.chkDIN06 = New System.Windows.Forms.CheckBox()
        Me.chkLB = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grbAuswahl.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbAuswahl
        '
        Me.grbAuswahl.Controls.Add(Me.chkDIN18)
        Me.grbAuswahl.Controls.Add(Me.chkAKS)
        Me.grbAuswahl.Controls.Add(Me.chkFreieKG)
        Me.grbAuswahl.Controls.Add(Me.chkDIN81)
        Me.grbAuswahl.Controls.Add(Me.chkDIN93)
        Me.grbAuswahl.Controls.Add(Me.chkDIN06)
        Me.grbAuswahl.Controls.Add(Me.chkLB)
        Me.grbAuswahl.Location = New System.Drawing.Point(5, 12)
        Me.grbAuswahl.Name = "grbAuswahl"
        Me.grbAuswahl.Size = New System.Drawing.Size(203, 205)
        Me.grbAuswahl.TabIndex = 0
        Me.grbAuswahl.TabStop = False
        Me.grbAuswahl.Text = "Auswahl der Ansichten"
        '
        'chkDIN18
        '
        Me.chkDIN18.AutoSize = True
        Me.chkDIN18.Location = New System.Drawing.Point(22, 54)
        Me.chkDIN18.Name = "chkDIN18"
        Me.chkDIN18.Size = New System.Drawing.Size(120, 17)
        Me.chkDIN18.TabIndex = 6
        Me.chkDIN18.Text = "nach DIN 276:2018"
        Me.chkDIN18.UseVisualStyleBackColor = True
        '
        'chkAKS
        '
        Me.chkAKS.AutoSize = True
        Me.chkAKS.Location = New System.Drawing.Point(22, 176)
        Me.chkAKS.Name = "chkAKS"
        Me.chkAKS.Size = New System.Drawing.Size(74, 17)
        Me.chkAKS.TabIndex = 5
        Me.chkAKS.Text = "nach AKS"
        Me.chkAKS.UseVisualStyleBackColor = True
        '
        'chkFreieKG
        '
        Me.chkFreieKG.AutoSize = True
        Me.chkFreieKG.Location = New System.Drawing.Point(22, 153)
        Me.chkFreieKG.Name = "chkFreieKG"
        Me.chkFreieKG.Size = New System.Drawing.Size(148, 17)
        Me.chkFreieKG.TabIndex = 4
        Me.chkFreieKG.Text = "nach Freier Kostengruppe"
        Me.chkFreieKG.UseVisualStyleBackColor = True
        '
        'chkDIN81
        '
        Me.chkDIN81.AutoSize = True
        Me.chkDIN81.Location = New System.Drawing.Point(22, 130)
        Me.chkDIN81.Name = "chkDIN81"
        Me.chkDIN81.Size = New System.Drawing.Size(120, 17)
        Me.chkDIN81.TabIndex = 3
        Me.chkDIN81.Text = "nach DIN 276:1981"
        Me.chkDIN81.UseVisualStyleBackColor = True
        '
        'chkDIN93
        '
        Me.chkDIN93.AutoSize = True
        Me.chkDIN93.Location = New System.Drawing.Point(22, 107)
        Me.chkDIN93.Name = "chkDIN93"
        Me.chkDIN93.Size = New System.Drawing.Size(120, 17)
        Me.chkDIN93.TabIndex = 2
        Me.chkDIN93.Text = "nach DIN 276:1993"
        Me.chkDIN93.UseVisualStyleBackColor = True
        '
        'chkDIN06
        '
        Me.chkDIN06.AutoSize = True
        Me.chkDIN06.Location = New System.Drawing.Point(22, 84)
        Me.chkDIN06.Name = "chkDIN06"
        Me.chkDIN06.Size = New System.Drawing.Size(120, 17)
        Me.chkDIN06.TabIndex = 1
        Me.chkDIN06.Text = "nach DIN 276:2008"
        Me.chkDIN06.UseVisualStyleBackColor = True
        '
        'chkLB
        '
        Me.chkLB.AutoSize = True
        Me.chkLB.Location = New System.Drawing.Point(22, 31)
        Me.chkLB.Name = "chkLB"
        Me.chkLB.Size = New System.Drawing.Size(133, 17)
        Me.chkLB.TabIndex = 0
        Me.chkLB.Text = "nach Leistungsbereich"
        Me.chkLB.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(27, 223)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 24)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(115, 223)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Abbruch"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmLB_DIN_Auswahl
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(214, 261)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grbAuswahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(230, 300)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(230, 300)
        Me.Name = "frmLB_DIN_Auswahl"
        Me.Text = "Ansichten"
        Me.grbAuswahl.ResumeLayout(False)
        Me.grbAuswahl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbAuswahl As System.Windows.Forms.GroupBox
    Friend WithEvents chkLB As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkAKS As System.Windows.Forms.CheckBox
    Friend WithEvents chkFreieKG As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN81 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN93 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN06 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN18 As System.Windows.Forms.CheckBox
End Class
