<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBDBIMLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBDBIMLogin))
        Me.lblBenutzername = New System.Windows.Forms.Label()
        Me.lblPasswort = New System.Windows.Forms.Label()
        Me.txtBenutzername = New System.Windows.Forms.TextBox()
        Me.txtPasswort = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.chkMerken = New System.Windows.Forms.CheckBox()
        Me.btnTogglePWvisible = New System.Windows.Forms.CheckBox()
        Me.ImageListToggleEys = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lblBenutzername
        '
        Me.lblBenutzername.AutoSize = True
        Me.lblBenutzername.Location = New System.Drawing.Point(40, 38)
        Me.lblBenutzername.Name = "lblBenutzername"
        Me.lblBenutzername.Size = New System.Drawing.Size(75, 13)
        Me.lblBenutzername.TabIndex = 0
        Me.lblBenutzername.Text = "Benutzername"
        '
        'lblPasswort
        '
        Me.lblPasswort.AutoSize = True
        Me.lblPasswort.Location = New System.Drawing.Point(40, 69)
        Me.lblPasswort.Name = "lblPasswort"
        Me.lblPasswort.Size = New System.Drawing.Size(50, 13)
        Me.lblPasswort.TabIndex = 1
        Me.lblPasswort.Text = "Passwort"
        '
        'txtBenutzername
        '
        Me.txtBenutzername.Location = New System.Drawing.Point(121, 35)
        Me.txtBenutzername.Name = "txtBenutzername"
        Me.txtBenutzername.Size = New System.Drawing.Size(316, 20)
        Me.txtBenutzername.TabIndex = 1
        '
        'txtPasswort
        '
        Me.txtPasswort.Location = New System.Drawing.Point(121, 66)
        Me.txtPasswort.Name = "txtPasswort"
        Me.txtPasswort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswort.Size = New System.Drawing.Size(313, 20)
        Me.txtPasswort.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(292, 96)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(68, 26)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Ok"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(366, 96)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(68, 26)
        Me.btnAbbruch.TabIndex = 5
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'chkMerken
        '
        Me.chkMerken.AutoSize = True
        Me.chkMerken.Location = New System.Drawing.Point(121, 102)
        Me.chkMerken.Name = "chkMerken"
        Me.chkMerken.Size = New System.Drawing.Size(133, 17)
        Me.chkMerken.TabIndex = 6
        Me.chkMerken.TabStop = False
        Me.chkMerken.Text = "Zugangsdaten merken"
        Me.chkMerken.UseVisualStyleBackColor = True
        '
        'btnTogglePWvisible
        '
        Me.btnTogglePWvisible.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTogglePWvisible.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTogglePWvisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTogglePWvisible.ImageKey = "imgShowPW"
        Me.btnTogglePWvisible.ImageList = Me.ImageListToggleEys
        Me.btnTogglePWvisible.Location = New System.Drawing.Point(438, 65)
        Me.btnTogglePWvisible.Name = "btnTogglePWvisible"
        Me.btnTogglePWvisible.Size = New System.Drawing.Size(20, 20)
        Me.btnTogglePWvisible.TabIndex = 3
        Me.btnTogglePWvisible.TabStop = False
        Me.btnTogglePWvisible.UseVisualStyleBackColor = True
        '
        'ImageListToggleEys
        '
        Me.ImageListToggleEys.ImageStream = CType(resources.GetObject("ImageListToggleEys.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListToggleEys.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListToggleEys.Images.SetKeyName(0, "imgShowPW")
        Me.ImageListToggleEys.Images.SetKeyName(1, "imgHidePW")
        '
        'frmDBDBIMLogin
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(470, 156)
        Me.Controls.Add(Me.btnTogglePWvisible)
        Me.Controls.Add(Me.chkMerken)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPasswort)
        Me.Controls.Add(Me.txtBenutzername)
        Me.Controls.Add(Me.lblPasswort)
        Me.Controls.Add(Me.lblBenutzername)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBDBIMLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DBD-BIM Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBenutzername As System.Windows.Forms.Label
    Friend WithEvents lblPasswort As System.Windows.Forms.Label
    Friend WithEvents txtBenutzername As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswort As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents chkMerken As System.Windows.Forms.CheckBox
    Friend WithEvents btnTogglePWvisible As System.Windows.Forms.CheckBox
    Friend WithEvents ImageListToggleEys As System.Windows.Forms.ImageList
End Class
