<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNeueHierarchie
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
        Me.lblHierachieBezeichnung = New System.Windows.Forms.Label
        Me.txtHierarchieBez = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.chkVorAktuellerPosition = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblHierachieBezeichnung
        '
        Me.lblHierachieBezeichnung.AutoSize = True
        Me.lblHierachieBezeichnung.Location = New System.Drawing.Point(12, 21)
        Me.lblHierachieBezeichnung.Name = "lblHierachieBezeichnung"
        Me.lblHierachieBezeichnung.Size = New System.Drawing.Size(69, 13)
        Me.lblHierachieBezeichnung.TabIndex = 0
        Me.lblHierachieBezeichnung.Text = "Bezeichnung"
        '
        'txtHierarchieBez
        '
        Me.txtHierarchieBez.Location = New System.Drawing.Point(87, 18)
        Me.txtHierarchieBez.MaxLength = 60
        Me.txtHierarchieBez.Name = "txtHierarchieBez"
        Me.txtHierarchieBez.Size = New System.Drawing.Size(347, 20)
        Me.txtHierarchieBez.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(300, 44)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(64, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(370, 44)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(64, 23)
        Me.btnAbbruch.TabIndex = 3
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'chkVorAktuellerPosition
        '
        Me.chkVorAktuellerPosition.AutoSize = True
        Me.chkVorAktuellerPosition.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkVorAktuellerPosition.Location = New System.Drawing.Point(87, 48)
        Me.chkVorAktuellerPosition.Name = "chkVorAktuellerPosition"
        Me.chkVorAktuellerPosition.Size = New System.Drawing.Size(169, 17)
        Me.chkVorAktuellerPosition.TabIndex = 4
        Me.chkVorAktuellerPosition.Text = "Vor aktueller Position einfügen"
        Me.chkVorAktuellerPosition.UseVisualStyleBackColor = True
        '
        'frmNeueHierarchie
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(446, 81)
        Me.Controls.Add(Me.chkVorAktuellerPosition)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtHierarchieBez)
        Me.Controls.Add(Me.lblHierachieBezeichnung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNeueHierarchie"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Neue Hierachie erstellen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHierachieBezeichnung As System.Windows.Forms.Label
    Friend WithEvents txtHierarchieBez As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents chkVorAktuellerPosition As System.Windows.Forms.CheckBox
End Class
