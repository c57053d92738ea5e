<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoeschenDialog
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnNurKategorie = New System.Windows.Forms.Button()
        Me.btnMitAdressbezuegen = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Kategorie löschen?"
        '
        'btnNurKategorie
        '
        Me.btnNurKategorie.Location = New System.Drawing.Point(26, 47)
        Me.btnNurKategorie.Name = "btnNurKategorie"
        Me.btnNurKategorie.Size = New System.Drawing.Size(120, 27)
        Me.btnNurKategorie.TabIndex = 1
        Me.btnNurKategorie.Tag = "1"
        Me.btnNurKategorie.Text = "nur Kategorie"
        Me.btnNurKategorie.UseVisualStyleBackColor = True
        '
        'btnMitAdressbezuegen
        '
        Me.btnMitAdressbezuegen.Location = New System.Drawing.Point(152, 47)
        Me.btnMitAdressbezuegen.Name = "btnMitAdressbezuegen"
        Me.btnMitAdressbezuegen.Size = New System.Drawing.Size(120, 27)
        Me.btnMitAdressbezuegen.TabIndex = 2
        Me.btnMitAdressbezuegen.Tag = "2"
        Me.btnMitAdressbezuegen.Text = "mit Adressbezügen"
        Me.btnMitAdressbezuegen.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(278, 47)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(120, 27)
        Me.btnAbbruch.TabIndex = 3
        Me.btnAbbruch.Tag = "3"
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'frmLoeschenDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 100)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnMitAdressbezuegen)
        Me.Controls.Add(Me.btnNurKategorie)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoeschenDialog"
        Me.Text = "Kategorie löschen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnNurKategorie As System.Windows.Forms.Button
    Friend WithEvents btnMitAdressbezuegen As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
End Class
