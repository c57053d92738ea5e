<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKatalogWahl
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
	Me.Label1 = New System.Windows.Forms.Label
	Me.ComboBoxKataloge = New System.Windows.Forms.ComboBox
	Me.ButtonOk = New System.Windows.Forms.Button
	Me.ButtonAbbruch = New System.Windows.Forms.Button
	Me.Panel1 = New System.Windows.Forms.Panel
	Me.Panel1.SuspendLayout()
	Me.SuspendLayout()
	'
	'Label1
	'
	Me.Label1.AutoSize = True
	Me.Label1.Location = New System.Drawing.Point(3, 11)
	Me.Label1.Name = "Label1"
	Me.Label1.Size = New System.Drawing.Size(99, 13)
	Me.Label1.TabIndex = 0
	Me.Label1.Text = "Installierte Kataloge"
	'
	'ComboBoxKataloge
	'
	Me.ComboBoxKataloge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.ComboBoxKataloge.Location = New System.Drawing.Point(6, 36)
	Me.ComboBoxKataloge.Name = "ComboBoxKataloge"
	Me.ComboBoxKataloge.Size = New System.Drawing.Size(245, 21)
	Me.ComboBoxKataloge.TabIndex = 1
	'
	'ButtonOk
	'
	Me.ButtonOk.Location = New System.Drawing.Point(11, 110)
	Me.ButtonOk.Name = "ButtonOk"
	Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
	Me.ButtonOk.TabIndex = 2
	Me.ButtonOk.Text = "Ok"
	'
	'ButtonAbbruch
	'
	Me.ButtonAbbruch.Location = New System.Drawing.Point(92, 111)
	Me.ButtonAbbruch.Name = "ButtonAbbruch"
	Me.ButtonAbbruch.Size = New System.Drawing.Size(75, 22)
	Me.ButtonAbbruch.TabIndex = 3
	Me.ButtonAbbruch.Text = "Abbruch"
	'
	'Panel1
	'
	Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
	Me.Panel1.Controls.Add(Me.ComboBoxKataloge)
	Me.Panel1.Controls.Add(Me.Label1)
	Me.Panel1.Location = New System.Drawing.Point(12, 12)
	Me.Panel1.Name = "Panel1"
	Me.Panel1.Size = New System.Drawing.Size(264, 81)
	Me.Panel1.TabIndex = 4
	'
	'frmKatalogWahl
	'
	Me.ClientSize = New System.Drawing.Size(292, 152)
	Me.Controls.Add(Me.Panel1)
	Me.Controls.Add(Me.ButtonAbbruch)
	Me.Controls.Add(Me.ButtonOk)
	Me.Name = "frmKatalogWahl"
	Me.Text = "Katalogwahl STLB-BauZ"
	Me.Panel1.ResumeLayout(False)
	Me.Panel1.PerformLayout()
	Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ComboBoxKataloge As System.Windows.Forms.ComboBox
  Friend WithEvents ButtonOk As System.Windows.Forms.Button
  Friend WithEvents ButtonAbbruch As System.Windows.Forms.Button
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
