<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAllgMeter
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllgMeter))
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.lblAMText = New System.Windows.Forms.Label()
        Me.cmdEnde = New System.Windows.Forms.Button()
        Me.LabelSeite = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(12, 35)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(268, 26)
        Me.PBar.TabIndex = 0
        '
        'lblAMText
        '
        Me.lblAMText.AutoSize = True
        Me.lblAMText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAMText.Location = New System.Drawing.Point(12, 9)
        Me.lblAMText.Name = "lblAMText"
        Me.lblAMText.Size = New System.Drawing.Size(120, 13)
        Me.lblAMText.TabIndex = 1
        Me.lblAMText.Text = "Ablaufanzeige läuft!"
        '
        'cmdEnde
        '
        Me.cmdEnde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEnde.Location = New System.Drawing.Point(159, 79)
        Me.cmdEnde.Name = "cmdEnde"
        Me.cmdEnde.Size = New System.Drawing.Size(121, 27)
        Me.cmdEnde.TabIndex = 2
        Me.cmdEnde.Text = "A&bbrechen"
        Me.cmdEnde.UseVisualStyleBackColor = True
        '
        'LabelSeite
        '
        Me.LabelSeite.AutoSize = True
        Me.LabelSeite.Location = New System.Drawing.Point(12, 79)
        Me.LabelSeite.Name = "LabelSeite"
        Me.LabelSeite.Size = New System.Drawing.Size(0, 13)
        Me.LabelSeite.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(217, -6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(79, 35)
        Me.Panel1.TabIndex = 13
        '
        'frmAllgMeter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(292, 118)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelSeite)
        Me.Controls.Add(Me.cmdEnde)
        Me.Controls.Add(Me.lblAMText)
        Me.Controls.Add(Me.PBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAllgMeter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblAMText As System.Windows.Forms.Label
    Friend WithEvents cmdEnde As System.Windows.Forms.Button
    Friend WithEvents LabelSeite As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
