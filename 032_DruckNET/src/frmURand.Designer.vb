<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmURand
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtWert As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdEnde As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmURand))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtWert = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdEnde = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWertOben = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtWert
        '
        Me.txtWert.AcceptsReturn = True
        Me.txtWert.BackColor = System.Drawing.SystemColors.Window
        Me.txtWert.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWert.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWert.Location = New System.Drawing.Point(304, 37)
        Me.txtWert.MaxLength = 0
        Me.txtWert.Name = "txtWert"
        Me.txtWert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWert.Size = New System.Drawing.Size(67, 21)
        Me.txtWert.TabIndex = 3
        Me.txtWert.Text = "0"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(178, 68)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(93, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdEnde
        '
        Me.cmdEnde.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnde.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnde.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnde.Location = New System.Drawing.Point(278, 68)
        Me.cmdEnde.Name = "cmdEnde"
        Me.cmdEnde.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnde.Size = New System.Drawing.Size(93, 25)
        Me.cmdEnde.TabIndex = 0
        Me.cmdEnde.Text = "Ab&brechen"
        Me.cmdEnde.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(266, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Abstand unterer Rand zu Druckende in mm (max. 35):"
        '
        'txtWertOben
        '
        Me.txtWertOben.AcceptsReturn = True
        Me.txtWertOben.BackColor = System.Drawing.SystemColors.Window
        Me.txtWertOben.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWertOben.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWertOben.Location = New System.Drawing.Point(304, 10)
        Me.txtWertOben.MaxLength = 0
        Me.txtWertOben.Name = "txtWertOben"
        Me.txtWertOben.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWertOben.Size = New System.Drawing.Size(67, 21)
        Me.txtWertOben.TabIndex = 5
        Me.txtWertOben.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(240, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Abstand oberer Rand zu Druckbeginn (max. 35):"
        '
        'frmURand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(383, 98)
        Me.Controls.Add(Me.txtWertOben)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWert)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdEnde)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(211, 443)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmURand"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Einstellung  Ränder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtWertOben As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
#End Region
End Class
