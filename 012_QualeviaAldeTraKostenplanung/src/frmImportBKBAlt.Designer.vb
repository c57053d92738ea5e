<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportBKBAlt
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkLB = New System.Windows.Forms.CheckBox()
        Me.chkAKS = New System.Windows.Forms.CheckBox()
        Me.chkDIN06 = New System.Windows.Forms.CheckBox()
        Me.chkDIN93 = New System.Windows.Forms.CheckBox()
        Me.chkDIN81 = New System.Windows.Forms.CheckBox()
        Me.chkAlle = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbrechen = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.chkDIN18 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDIN18)
        Me.GroupBox1.Controls.Add(Me.chkLB)
        Me.GroupBox1.Controls.Add(Me.chkAKS)
        Me.GroupBox1.Controls.Add(Me.chkDIN06)
        Me.GroupBox1.Controls.Add(Me.chkDIN93)
        Me.GroupBox1.Controls.Add(Me.chkDIN81)
        Me.GroupBox1.Controls.Add(Me.chkAlle)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(316, 162)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Schätzungsauswahl"
        '
        'chkLB
        '
        Me.chkLB.AutoSize = True
        Me.chkLB.Location = New System.Drawing.Point(162, 85)
        Me.chkLB.Name = "chkLB"
        Me.chkLB.Size = New System.Drawing.Size(39, 17)
        Me.chkLB.TabIndex = 5
        Me.chkLB.Text = "LB"
        Me.chkLB.UseVisualStyleBackColor = True
        '
        'chkAKS
        '
        Me.chkAKS.AutoSize = True
        Me.chkAKS.Location = New System.Drawing.Point(162, 62)
        Me.chkAKS.Name = "chkAKS"
        Me.chkAKS.Size = New System.Drawing.Size(47, 17)
        Me.chkAKS.TabIndex = 4
        Me.chkAKS.Text = "AKS"
        Me.chkAKS.UseVisualStyleBackColor = True
        '
        'chkDIN06
        '
        Me.chkDIN06.AutoSize = True
        Me.chkDIN06.Location = New System.Drawing.Point(34, 108)
        Me.chkDIN06.Name = "chkDIN06"
        Me.chkDIN06.Size = New System.Drawing.Size(93, 17)
        Me.chkDIN06.TabIndex = 3
        Me.chkDIN06.Text = "DIN 276:2008"
        Me.chkDIN06.UseVisualStyleBackColor = True
        '
        'chkDIN93
        '
        Me.chkDIN93.AutoSize = True
        Me.chkDIN93.Location = New System.Drawing.Point(34, 85)
        Me.chkDIN93.Name = "chkDIN93"
        Me.chkDIN93.Size = New System.Drawing.Size(93, 17)
        Me.chkDIN93.TabIndex = 2
        Me.chkDIN93.Text = "DIN 276:1993"
        Me.chkDIN93.UseVisualStyleBackColor = True
        '
        'chkDIN81
        '
        Me.chkDIN81.AutoSize = True
        Me.chkDIN81.Location = New System.Drawing.Point(34, 62)
        Me.chkDIN81.Name = "chkDIN81"
        Me.chkDIN81.Size = New System.Drawing.Size(93, 17)
        Me.chkDIN81.TabIndex = 1
        Me.chkDIN81.Text = "DIN 276:1981"
        Me.chkDIN81.UseVisualStyleBackColor = True
        '
        'chkAlle
        '
        Me.chkAlle.AutoSize = True
        Me.chkAlle.Location = New System.Drawing.Point(16, 30)
        Me.chkAlle.Name = "chkAlle"
        Me.chkAlle.Size = New System.Drawing.Size(43, 17)
        Me.chkAlle.TabIndex = 0
        Me.chkAlle.Text = "Alle"
        Me.chkAlle.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(175, 268)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(74, 24)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.Location = New System.Drawing.Point(255, 268)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(74, 24)
        Me.btnAbbrechen.TabIndex = 2
        Me.btnAbbrechen.Text = "Abbrechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPrefix)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 192)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 58)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Prefix vor Standardname"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(15, 24)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(286, 20)
        Me.txtPrefix.TabIndex = 0
        '
        'chkDIN18
        '
        Me.chkDIN18.AutoSize = True
        Me.chkDIN18.Location = New System.Drawing.Point(34, 131)
        Me.chkDIN18.Name = "chkDIN18"
        Me.chkDIN18.Size = New System.Drawing.Size(93, 17)
        Me.chkDIN18.TabIndex = 6
        Me.chkDIN18.Text = "DIN 276:2018"
        Me.chkDIN18.UseVisualStyleBackColor = True
        '
        'frmImportBKBAlt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 306)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmImportBKBAlt"
        Me.ShowIcon = False
        Me.Text = "Import aus AldeTra Kostenschätzung"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDIN06 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN93 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIN81 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlle As System.Windows.Forms.CheckBox
    Friend WithEvents chkLB As System.Windows.Forms.CheckBox
    Friend WithEvents chkAKS As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents chkDIN18 As System.Windows.Forms.CheckBox
End Class
