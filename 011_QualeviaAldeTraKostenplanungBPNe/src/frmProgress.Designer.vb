<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AktionAbbrechenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pboxQualeviaLogo = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.pboxQualeviaLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.AliceBlue
        Me.PB1.Location = New System.Drawing.Point(63, 18)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(451, 19)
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
        Me.pboxQualeviaLogo.BackgroundImage = CType(resources.GetObject("pboxQualeviaLogo.BackgroundImage"), System.Drawing.Image)
        Me.pboxQualeviaLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pboxQualeviaLogo.InitialImage = CType(resources.GetObject("pboxQualeviaLogo.InitialImage"), System.Drawing.Image)
        Me.pboxQualeviaLogo.Location = New System.Drawing.Point(5, 6)
        Me.pboxQualeviaLogo.Name = "pboxQualeviaLogo"
        Me.pboxQualeviaLogo.Size = New System.Drawing.Size(50, 37)
        Me.pboxQualeviaLogo.TabIndex = 1
        Me.pboxQualeviaLogo.TabStop = False
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(526, 54)
        Me.ControlBox = False
        Me.Controls.Add(Me.pboxQualeviaLogo)
        Me.Controls.Add(Me.PB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProgress"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProgress"
        Me.TopMost = True
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.pboxQualeviaLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents pboxQualeviaLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AktionAbbrechenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
