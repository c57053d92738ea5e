<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxGUID = New System.Windows.Forms.TextBox()
        Me.CheckBoxFilter = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGUID = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNummer = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxNummer = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(64, 213)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(130, 27)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Start"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 22)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(253, 20)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "Raumbuch"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Receiver"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Alle", "Gebäudeelemente", "Makroelemente", "Grobelemente", "Feinelemente"})
        Me.ComboBox1.Location = New System.Drawing.Point(12, 74)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(229, 21)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.Text = "Alle"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Filter"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Selected Element GUID"
        '
        'TextBoxGUID
        '
        Me.TextBoxGUID.Location = New System.Drawing.Point(15, 127)
        Me.TextBoxGUID.Name = "TextBoxGUID"
        Me.TextBoxGUID.Size = New System.Drawing.Size(229, 20)
        Me.TextBoxGUID.TabIndex = 5
        Me.TextBoxGUID.Text = "a7bb4303-a825-48ca-8556-8bf9911852f7"
        '
        'CheckBoxFilter
        '
        Me.CheckBoxFilter.AutoSize = True
        Me.CheckBoxFilter.Location = New System.Drawing.Point(251, 78)
        Me.CheckBoxFilter.Name = "CheckBoxFilter"
        Me.CheckBoxFilter.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxFilter.TabIndex = 7
        Me.CheckBoxFilter.UseVisualStyleBackColor = True
        '
        'CheckBoxGUID
        '
        Me.CheckBoxGUID.AutoSize = True
        Me.CheckBoxGUID.Location = New System.Drawing.Point(250, 130)
        Me.CheckBoxGUID.Name = "CheckBoxGUID"
        Me.CheckBoxGUID.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxGUID.TabIndex = 8
        Me.CheckBoxGUID.UseVisualStyleBackColor = True
        '
        'CheckBoxNummer
        '
        Me.CheckBoxNummer.AutoSize = True
        Me.CheckBoxNummer.Location = New System.Drawing.Point(250, 179)
        Me.CheckBoxNummer.Name = "CheckBoxNummer"
        Me.CheckBoxNummer.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxNummer.TabIndex = 11
        Me.CheckBoxNummer.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Selected Element Nummer"
        '
        'TextBoxNummer
        '
        Me.TextBoxNummer.Location = New System.Drawing.Point(15, 176)
        Me.TextBoxNummer.Name = "TextBoxNummer"
        Me.TextBoxNummer.Size = New System.Drawing.Size(229, 20)
        Me.TextBoxNummer.TabIndex = 9
        Me.TextBoxNummer.Text = "131117211"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 252)
        Me.Controls.Add(Me.CheckBoxNummer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxNummer)
        Me.Controls.Add(Me.CheckBoxGUID)
        Me.Controls.Add(Me.CheckBoxFilter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxGUID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "ElementKatalog Start Form"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxGUID As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxFilter As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGUID As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNummer As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNummer As System.Windows.Forms.TextBox

End Class
