<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLangtextEingabe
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLangtextEingabe))
		Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
		Me.TSBOk = New System.Windows.Forms.ToolStripButton()
		Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
		Me.ToolStripTextBoxLB = New System.Windows.Forms.ToolStripTextBox()
		Me.ToolStripButtonLB = New System.Windows.Forms.ToolStripButton()
		Me.Axbp_HE1 = New AxbpHE.Axbp_HE()
		Me.ToolStrip1.SuspendLayout()
		CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ToolStrip1
		'
		Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.ToolStripTextBoxLB, Me.ToolStripButtonLB})
		Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
		Me.ToolStrip1.Name = "ToolStrip1"
		Me.ToolStrip1.Size = New System.Drawing.Size(417, 25)
		Me.ToolStrip1.TabIndex = 0
		Me.ToolStrip1.Text = "ToolStrip1"
		'
		'TSBOk
		'
		Me.TSBOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.TSBOk.Image = CType(resources.GetObject("TSBOk.Image"), System.Drawing.Image)
		Me.TSBOk.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.TSBOk.Name = "TSBOk"
		Me.TSBOk.Size = New System.Drawing.Size(23, 22)
		Me.TSBOk.Text = "Ok"
		'
		'TSBCloseApp
		'
		Me.TSBCloseApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.TSBCloseApp.Image = CType(resources.GetObject("TSBCloseApp.Image"), System.Drawing.Image)
		Me.TSBCloseApp.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.TSBCloseApp.Name = "TSBCloseApp"
		Me.TSBCloseApp.Size = New System.Drawing.Size(23, 22)
		Me.TSBCloseApp.Text = "TSBCloseApp"
		Me.TSBCloseApp.ToolTipText = "Anwendung beenden"
		'
		'ToolStripSeparator1
		'
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
		'
		'ToolStripLabel1
		'
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
		Me.ToolStripLabel1.Size = New System.Drawing.Size(96, 22)
		Me.ToolStripLabel1.Text = "Leistungsbereich"
		'
		'ToolStripTextBoxLB
		'
		Me.ToolStripTextBoxLB.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.ToolStripTextBoxLB.Name = "ToolStripTextBoxLB"
		Me.ToolStripTextBoxLB.Size = New System.Drawing.Size(100, 25)
		'
		'ToolStripButtonLB
		'
		Me.ToolStripButtonLB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ToolStripButtonLB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
		Me.ToolStripButtonLB.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButtonLB.Margin = New System.Windows.Forms.Padding(1)
		Me.ToolStripButtonLB.Name = "ToolStripButtonLB"
		Me.ToolStripButtonLB.Size = New System.Drawing.Size(23, 23)
		Me.ToolStripButtonLB.Text = "..."
		Me.ToolStripButtonLB.ToolTipText = "Leistungsbereiche"
		'
		'Axbp_HE1
		'
		Me.Axbp_HE1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Axbp_HE1.Enabled = True
		Me.Axbp_HE1.Location = New System.Drawing.Point(0, 25)
		Me.Axbp_HE1.Name = "Axbp_HE1"
		Me.Axbp_HE1.OcxState = CType(resources.GetObject("Axbp_HE1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.Axbp_HE1.Size = New System.Drawing.Size(417, 241)
		Me.Axbp_HE1.TabIndex = 1
		'
		'frmLangtextEingabe
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(417, 266)
		Me.Controls.Add(Me.Axbp_HE1)
		Me.Controls.Add(Me.ToolStrip1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmLangtextEingabe"
		Me.Text = "Langtexteingabe"
		Me.ToolStrip1.ResumeLayout(False)
		Me.ToolStrip1.PerformLayout()
		CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
	Friend WithEvents TSBOk As System.Windows.Forms.ToolStripButton
	Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents ToolStripTextBoxLB As System.Windows.Forms.ToolStripTextBox
	Friend WithEvents ToolStripButtonLB As System.Windows.Forms.ToolStripButton
	Friend WithEvents Axbp_HE1 As AxbpHE.Axbp_HE
End Class
