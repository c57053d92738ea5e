<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress2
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress2))
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AktionAbbrechenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pboxQualeviaLogo = New System.Windows.Forms.PictureBox()
        Me.PB2 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.pboxQualeviaLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.AliceBlue
        Me.PB1.Location = New System.Drawing.Point(63, 31)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(451, 12)
        Me.PB1.Step = 1
        Me.PB1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktionAbbrechenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(169, 26)
        '
        'AktionAbbrechenToolStripMenuItem
        '
        Me.AktionAbbrechenToolStripMenuItem.Name = "AktionAbbrechenToolStripMenuItem"
        Me.AktionAbbrechenToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.AktionAbbrechenToolStripMenuItem.Text = "Aktion abbrechen"
        '
        'pboxQualeviaLogo
        '
        Me.pboxQualeviaLogo.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.pboxQualeviaLogo.BackgroundImage = CType(resources.GetObject("pboxQualeviaLogo.BackgroundImage"), System.Drawing.Image)
        Me.pboxQualeviaLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pboxQualeviaLogo.InitialImage = CType(resources.GetObject("pboxQualeviaLogo.InitialImage"), System.Drawing.Image)
        Me.pboxQualeviaLogo.Location = New System.Drawing.Point(4, 25)
        Me.pboxQualeviaLogo.Name = "pboxQualeviaLogo"
        Me.pboxQualeviaLogo.Size = New System.Drawing.Size(50, 37)
        Me.pboxQualeviaLogo.TabIndex = 1
        Me.pboxQualeviaLogo.TabStop = False
        '
        'PB2
        '
        Me.PB2.BackColor = System.Drawing.Color.AliceBlue
        Me.PB2.Location = New System.Drawing.Point(63, 65)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(451, 13)
        Me.PB2.Step = 1
        Me.PB2.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(60, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(60, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Label2"
        '
        'frmProgress2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(526, 90)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PB2)
        Me.Controls.Add(Me.pboxQualeviaLogo)
        Me.Controls.Add(Me.PB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProgress2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProgress"
        Me.TopMost = True
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.pboxQualeviaLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents pboxQualeviaLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AktionAbbrechenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PB2 As ProgressBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
End Class
