<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNeuKostengruppe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNeuKostengruppe))
        Me.lblKoGrpName = New System.Windows.Forms.Label()
        Me.lblKoGrpBez = New System.Windows.Forms.Label()
        Me.txtKoGrpBez = New System.Windows.Forms.TextBox()
        Me.lblKoStrukTiefe = New System.Windows.Forms.Label()
        Me.nudKoStrukTiefe = New System.Windows.Forms.NumericUpDown()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnStartDetails = New System.Windows.Forms.Button()
        Me.cboKoGrpName = New System.Windows.Forms.ComboBox()
        Me.btnLoeschen = New System.Windows.Forms.Button()
        CType(Me.nudKoStrukTiefe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblKoGrpName
        '
        Me.lblKoGrpName.AutoSize = True
        Me.lblKoGrpName.Location = New System.Drawing.Point(14, 16)
        Me.lblKoGrpName.Name = "lblKoGrpName"
        Me.lblKoGrpName.Size = New System.Drawing.Size(105, 13)
        Me.lblKoGrpName.TabIndex = 0
        Me.lblKoGrpName.Text = "Kostengruppenname"
        '
        'lblKoGrpBez
        '
        Me.lblKoGrpBez.AutoSize = True
        Me.lblKoGrpBez.Location = New System.Drawing.Point(14, 45)
        Me.lblKoGrpBez.Name = "lblKoGrpBez"
        Me.lblKoGrpBez.Size = New System.Drawing.Size(69, 13)
        Me.lblKoGrpBez.TabIndex = 2
        Me.lblKoGrpBez.Text = "Bezeichnung"
        '
        'txtKoGrpBez
        '
        Me.txtKoGrpBez.Location = New System.Drawing.Point(125, 42)
        Me.txtKoGrpBez.Name = "txtKoGrpBez"
        Me.txtKoGrpBez.Size = New System.Drawing.Size(340, 20)
        Me.txtKoGrpBez.TabIndex = 3
        '
        'lblKoStrukTiefe
        '
        Me.lblKoStrukTiefe.AutoSize = True
        Me.lblKoStrukTiefe.Location = New System.Drawing.Point(14, 79)
        Me.lblKoStrukTiefe.Name = "lblKoStrukTiefe"
        Me.lblKoStrukTiefe.Size = New System.Drawing.Size(362, 13)
        Me.lblKoStrukTiefe.TabIndex = 4
        Me.lblKoStrukTiefe.Text = "Strukturtiefe bis zu der die Kostengruppennummern analysiert werden sollen"
        '
        'nudKoStrukTiefe
        '
        Me.nudKoStrukTiefe.Location = New System.Drawing.Point(382, 77)
        Me.nudKoStrukTiefe.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudKoStrukTiefe.Name = "nudKoStrukTiefe"
        Me.nudKoStrukTiefe.Size = New System.Drawing.Size(83, 20)
        Me.nudKoStrukTiefe.TabIndex = 5
        Me.nudKoStrukTiefe.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(125, 114)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 26)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(17, 114)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(102, 26)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnStartDetails
        '
        Me.btnStartDetails.Location = New System.Drawing.Point(287, 12)
        Me.btnStartDetails.Name = "btnStartDetails"
        Me.btnStartDetails.Size = New System.Drawing.Size(178, 21)
        Me.btnStartDetails.TabIndex = 8
        Me.btnStartDetails.Text = "Details bearbeiten ..."
        Me.btnStartDetails.UseVisualStyleBackColor = True
        '
        'cboKoGrpName
        '
        Me.cboKoGrpName.FormattingEnabled = True
        Me.cboKoGrpName.Location = New System.Drawing.Point(125, 12)
        Me.cboKoGrpName.MaxLength = 8
        Me.cboKoGrpName.Name = "cboKoGrpName"
        Me.cboKoGrpName.Size = New System.Drawing.Size(156, 21)
        Me.cboKoGrpName.TabIndex = 9
        '
        'btnLoeschen
        '
        Me.btnLoeschen.Location = New System.Drawing.Point(370, 115)
        Me.btnLoeschen.Name = "btnLoeschen"
        Me.btnLoeschen.Size = New System.Drawing.Size(95, 25)
        Me.btnLoeschen.TabIndex = 10
        Me.btnLoeschen.Text = "Löschen"
        Me.btnLoeschen.UseVisualStyleBackColor = True
        '
        'frmNeuKostengruppe
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 153)
        Me.Controls.Add(Me.btnLoeschen)
        Me.Controls.Add(Me.cboKoGrpName)
        Me.Controls.Add(Me.btnStartDetails)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.nudKoStrukTiefe)
        Me.Controls.Add(Me.lblKoStrukTiefe)
        Me.Controls.Add(Me.txtKoGrpBez)
        Me.Controls.Add(Me.lblKoGrpBez)
        Me.Controls.Add(Me.lblKoGrpName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNeuKostengruppe"
        Me.Text = "Kostengruppe anlegen / bearbeiten / löschen"
        CType(Me.nudKoStrukTiefe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblKoGrpName As System.Windows.Forms.Label
    Friend WithEvents lblKoGrpBez As System.Windows.Forms.Label
    Friend WithEvents txtKoGrpBez As System.Windows.Forms.TextBox
    Friend WithEvents lblKoStrukTiefe As System.Windows.Forms.Label
    Friend WithEvents nudKoStrukTiefe As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnStartDetails As System.Windows.Forms.Button
    Friend WithEvents cboKoGrpName As System.Windows.Forms.ComboBox
    Friend WithEvents btnLoeschen As Button
End Class
