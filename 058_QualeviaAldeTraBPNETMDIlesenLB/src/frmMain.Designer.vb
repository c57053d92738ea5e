<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.TextBox1 = New System.Windows.Forms.TextBox()
		Me.cmdDateiwahl = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
		Me.RoedelMeter = New System.Windows.Forms.ToolStripProgressBar()
		Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
		Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.optTextUpdate = New System.Windows.Forms.RadioButton()
		Me.optTextNeu = New System.Windows.Forms.RadioButton()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.cmdAuswahl = New System.Windows.Forms.Button()
		Me.lblPfad1 = New System.Windows.Forms.Label()
		Me.chkSkizzenKopieren = New System.Windows.Forms.CheckBox()
		Me.txtQuelle = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.optWMF = New System.Windows.Forms.RadioButton()
		Me.optBMP = New System.Windows.Forms.RadioButton()
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.optAnsi = New System.Windows.Forms.RadioButton()
		Me.optAscii = New System.Windows.Forms.RadioButton()
		Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
		Me.Axbp_HE1 = New AxbpHE.Axbp_HE()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.lblPfad = New System.Windows.Forms.TextBox()
		Me.StatusStrip1.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel3.SuspendLayout()
		CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TextBox1
		'
		Me.TextBox1.Location = New System.Drawing.Point(10, 272)
		Me.TextBox1.Multiline = True
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.ReadOnly = True
		Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.TextBox1.Size = New System.Drawing.Size(776, 186)
		Me.TextBox1.TabIndex = 0
		'
		'cmdDateiwahl
		'
		Me.cmdDateiwahl.Location = New System.Drawing.Point(514, 464)
		Me.cmdDateiwahl.Name = "cmdDateiwahl"
		Me.cmdDateiwahl.Size = New System.Drawing.Size(133, 28)
		Me.cmdDateiwahl.TabIndex = 2
		Me.cmdDateiwahl.Text = "&Dateiwahl"
		Me.cmdDateiwahl.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(653, 464)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(133, 28)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "&Schließen"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'StatusStrip1
		'
		Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RoedelMeter, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
		Me.StatusStrip1.Location = New System.Drawing.Point(0, 500)
		Me.StatusStrip1.Name = "StatusStrip1"
		Me.StatusStrip1.Size = New System.Drawing.Size(798, 22)
		Me.StatusStrip1.TabIndex = 4
		Me.StatusStrip1.Text = "StatusStrip1"
		'
		'RoedelMeter
		'
		Me.RoedelMeter.Name = "RoedelMeter"
		Me.RoedelMeter.Size = New System.Drawing.Size(200, 16)
		'
		'ToolStripStatusLabel1
		'
		Me.ToolStripStatusLabel1.AutoSize = False
		Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
		Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(300, 17)
		Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ToolStripStatusLabel2
		'
		Me.ToolStripStatusLabel2.AutoSize = False
		Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
		Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(50, 17)
		Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(10, 253)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(24, 16)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "LB"
		'
		'Panel1
		'
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel1.Controls.Add(Me.optTextUpdate)
		Me.Panel1.Controls.Add(Me.optTextNeu)
		Me.Panel1.Location = New System.Drawing.Point(10, 203)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(771, 33)
		Me.Panel1.TabIndex = 6
		'
		'optTextUpdate
		'
		Me.optTextUpdate.AutoSize = True
		Me.optTextUpdate.Location = New System.Drawing.Point(3, 8)
		Me.optTextUpdate.Name = "optTextUpdate"
		Me.optTextUpdate.Size = New System.Drawing.Size(116, 17)
		Me.optTextUpdate.TabIndex = 1
		Me.optTextUpdate.Text = "Stammtext updaten"
		Me.optTextUpdate.UseVisualStyleBackColor = True
		'
		'optTextNeu
		'
		Me.optTextNeu.AutoSize = True
		Me.optTextNeu.Checked = True
		Me.optTextNeu.Location = New System.Drawing.Point(359, 8)
		Me.optTextNeu.Name = "optTextNeu"
		Me.optTextNeu.Size = New System.Drawing.Size(144, 17)
		Me.optTextNeu.TabIndex = 0
		Me.optTextNeu.TabStop = True
		Me.optTextNeu.Text = "Stammtext überschreiben"
		Me.optTextNeu.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(328, 12)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(132, 37)
		Me.Label2.TabIndex = 9
		Me.Label2.Text = "sirAdos"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(308, 91)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(178, 37)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "Qualevia"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.lblPfad)
		Me.GroupBox1.Controls.Add(Me.cmdAuswahl)
		Me.GroupBox1.Controls.Add(Me.lblPfad1)
		Me.GroupBox1.Controls.Add(Me.chkSkizzenKopieren)
		Me.GroupBox1.Controls.Add(Me.txtQuelle)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Panel2)
		Me.GroupBox1.Controls.Add(Me.Panel3)
		Me.GroupBox1.Location = New System.Drawing.Point(10, 131)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(771, 66)
		Me.GroupBox1.TabIndex = 13
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Optionen"
		'
		'cmdAuswahl
		'
		Me.cmdAuswahl.Location = New System.Drawing.Point(376, 27)
		Me.cmdAuswahl.Name = "cmdAuswahl"
		Me.cmdAuswahl.Size = New System.Drawing.Size(28, 19)
		Me.cmdAuswahl.TabIndex = 19
		Me.cmdAuswahl.Text = "..."
		Me.cmdAuswahl.UseVisualStyleBackColor = True
		'
		'lblPfad1
		'
		Me.lblPfad1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblPfad1.Location = New System.Drawing.Point(130, -3)
		Me.lblPfad1.Name = "lblPfad1"
		Me.lblPfad1.Size = New System.Drawing.Size(240, 15)
		Me.lblPfad1.TabIndex = 18
		Me.lblPfad1.Visible = False
		'
		'chkSkizzenKopieren
		'
		Me.chkSkizzenKopieren.AutoSize = True
		Me.chkSkizzenKopieren.Location = New System.Drawing.Point(17, 29)
		Me.chkSkizzenKopieren.Name = "chkSkizzenKopieren"
		Me.chkSkizzenKopieren.Size = New System.Drawing.Size(107, 17)
		Me.chkSkizzenKopieren.TabIndex = 17
		Me.chkSkizzenKopieren.Text = "Ski&zzen kopieren"
		Me.chkSkizzenKopieren.UseVisualStyleBackColor = True
		'
		'txtQuelle
		'
		Me.txtQuelle.Location = New System.Drawing.Point(586, 26)
		Me.txtQuelle.MaxLength = 10
		Me.txtQuelle.Name = "txtQuelle"
		Me.txtQuelle.Size = New System.Drawing.Size(62, 20)
		Me.txtQuelle.TabIndex = 16
		Me.txtQuelle.Text = "HOC"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(540, 29)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(40, 13)
		Me.Label4.TabIndex = 15
		Me.Label4.Text = "Quelle:"
		'
		'Panel2
		'
		Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel2.Controls.Add(Me.optWMF)
		Me.Panel2.Controls.Add(Me.optBMP)
		Me.Panel2.Location = New System.Drawing.Point(430, 10)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(100, 50)
		Me.Panel2.TabIndex = 14
		'
		'optWMF
		'
		Me.optWMF.AutoSize = True
		Me.optWMF.Location = New System.Drawing.Point(9, 28)
		Me.optWMF.Name = "optWMF"
		Me.optWMF.Size = New System.Drawing.Size(51, 17)
		Me.optWMF.TabIndex = 1
		Me.optWMF.Text = "WMF"
		Me.optWMF.UseVisualStyleBackColor = True
		'
		'optBMP
		'
		Me.optBMP.AutoSize = True
		Me.optBMP.Checked = True
		Me.optBMP.Location = New System.Drawing.Point(9, 8)
		Me.optBMP.Name = "optBMP"
		Me.optBMP.Size = New System.Drawing.Size(48, 17)
		Me.optBMP.TabIndex = 0
		Me.optBMP.TabStop = True
		Me.optBMP.Text = "BMP"
		Me.optBMP.UseVisualStyleBackColor = True
		'
		'Panel3
		'
		Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel3.Controls.Add(Me.optAnsi)
		Me.Panel3.Controls.Add(Me.optAscii)
		Me.Panel3.Location = New System.Drawing.Point(667, 10)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(100, 50)
		Me.Panel3.TabIndex = 13
		'
		'optAnsi
		'
		Me.optAnsi.AutoSize = True
		Me.optAnsi.Checked = True
		Me.optAnsi.Location = New System.Drawing.Point(9, 28)
		Me.optAnsi.Name = "optAnsi"
		Me.optAnsi.Size = New System.Drawing.Size(50, 17)
		Me.optAnsi.TabIndex = 1
		Me.optAnsi.TabStop = True
		Me.optAnsi.Text = "ANSI"
		Me.optAnsi.UseVisualStyleBackColor = True
		'
		'optAscii
		'
		Me.optAscii.AutoSize = True
		Me.optAscii.Location = New System.Drawing.Point(9, 8)
		Me.optAscii.Name = "optAscii"
		Me.optAscii.Size = New System.Drawing.Size(52, 17)
		Me.optAscii.TabIndex = 0
		Me.optAscii.Text = "ASCII"
		Me.optAscii.UseVisualStyleBackColor = True
		'
		'RichTextBox1
		'
		Me.RichTextBox1.Location = New System.Drawing.Point(754, 242)
		Me.RichTextBox1.Name = "RichTextBox1"
		Me.RichTextBox1.Size = New System.Drawing.Size(27, 24)
		Me.RichTextBox1.TabIndex = 14
		Me.RichTextBox1.Text = ""
		Me.RichTextBox1.Visible = False
		'
		'Axbp_HE1
		'
		Me.Axbp_HE1.Enabled = True
		Me.Axbp_HE1.Location = New System.Drawing.Point(653, 242)
		Me.Axbp_HE1.Name = "Axbp_HE1"
		Me.Axbp_HE1.OcxState = CType(resources.GetObject("Axbp_HE1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.Axbp_HE1.Size = New System.Drawing.Size(50, 24)
		Me.Axbp_HE1.TabIndex = 15
		Me.Axbp_HE1.Visible = False
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = My.Resources.Resources.Sonnenschirm_RGB
		Me.PictureBox2.Location = New System.Drawing.Point(696, 12)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(81, 106)
		Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox2.TabIndex = 8
		Me.PictureBox2.TabStop = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = My.Resources.Resources.MDI_Logo
		Me.PictureBox1.Location = New System.Drawing.Point(10, 12)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(124, 116)
		Me.PictureBox1.TabIndex = 7
		Me.PictureBox1.TabStop = False
		'
		'lblPfad
		'
		Me.lblPfad.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.lblPfad.Location = New System.Drawing.Point(129, 26)
		Me.lblPfad.Name = "lblPfad"
		Me.lblPfad.ReadOnly = True
		Me.lblPfad.Size = New System.Drawing.Size(241, 20)
		Me.lblPfad.TabIndex = 20
		'
		'frmMain
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(798, 522)
		Me.Controls.Add(Me.Axbp_HE1)
		Me.Controls.Add(Me.RichTextBox1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.PictureBox2)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.StatusStrip1)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdDateiwahl)
		Me.Controls.Add(Me.TextBox1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(814, 561)
		Me.MinimumSize = New System.Drawing.Size(814, 561)
		Me.Name = "frmMain"
		Me.Text = "MDI lesen LB"
		Me.StatusStrip1.ResumeLayout(False)
		Me.StatusStrip1.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		CType(Me.Axbp_HE1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents cmdDateiwahl As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
	Friend WithEvents RoedelMeter As System.Windows.Forms.ToolStripProgressBar
	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents optTextUpdate As System.Windows.Forms.RadioButton
	Friend WithEvents optTextNeu As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents optAnsi As System.Windows.Forms.RadioButton
    Friend WithEvents optAscii As System.Windows.Forms.RadioButton
    Friend WithEvents txtQuelle As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents optWMF As System.Windows.Forms.RadioButton
    Friend WithEvents optBMP As System.Windows.Forms.RadioButton
    Friend WithEvents chkSkizzenKopieren As System.Windows.Forms.CheckBox
    Friend WithEvents lblPfad1 As System.Windows.Forms.Label
    Friend WithEvents cmdAuswahl As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Axbp_HE1 As AxbpHE.Axbp_HE
    Friend WithEvents lblPfad As System.Windows.Forms.TextBox
#End Region
End Class
