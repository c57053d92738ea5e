<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNeuesElement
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNeuesElement))
        Me.TextBoxNummer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxKurztext = New System.Windows.Forms.TextBox()
        Me.ComboBoxElementtyp = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.C1ComboDimension = New C1.Win.C1List.C1Combo()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.C1Combo2 = New C1.Win.C1List.C1Combo()
        CType(Me.C1ComboDimension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Combo2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBoxNummer
        '
        Me.TextBoxNummer.Location = New System.Drawing.Point(12, 27)
        Me.TextBoxNummer.Name = "TextBoxNummer"
        Me.TextBoxNummer.Size = New System.Drawing.Size(134, 20)
        Me.TextBoxNummer.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Nummer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(152, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Dimension"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(238, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Kurztext"
        '
        'TextBoxKurztext
        '
        Me.TextBoxKurztext.Location = New System.Drawing.Point(238, 27)
        Me.TextBoxKurztext.Name = "TextBoxKurztext"
        Me.TextBoxKurztext.Size = New System.Drawing.Size(304, 20)
        Me.TextBoxKurztext.TabIndex = 2
        '
        'ComboBoxElementtyp
        '
        Me.ComboBoxElementtyp.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxElementtyp.FormattingEnabled = True
        Me.ComboBoxElementtyp.ItemHeight = 16
        Me.ComboBoxElementtyp.Items.AddRange(New Object() {"Gebäudeelement", "Makroelement", "Grobelement", "Feinelement"})
        Me.ComboBoxElementtyp.Location = New System.Drawing.Point(12, 79)
        Me.ComboBoxElementtyp.Name = "ComboBoxElementtyp"
        Me.ComboBoxElementtyp.Size = New System.Drawing.Size(134, 22)
        Me.ComboBoxElementtyp.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Elementtyp"
        '
        'C1ComboDimension
        '
        Me.C1ComboDimension.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.C1ComboDimension.Caption = ""
        Me.C1ComboDimension.CaptionHeight = 17
        Me.C1ComboDimension.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.C1ComboDimension.ColumnCaptionHeight = 17
        Me.C1ComboDimension.ColumnFooterHeight = 17
        Me.C1ComboDimension.ContentHeight = 15
        Me.C1ComboDimension.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.C1ComboDimension.EditorBackColor = System.Drawing.SystemColors.Window
        Me.C1ComboDimension.EditorFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1ComboDimension.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.C1ComboDimension.EditorHeight = 15
        Me.C1ComboDimension.Images.Add(CType(resources.GetObject("C1ComboDimension.Images"), System.Drawing.Image))
        Me.C1ComboDimension.ItemHeight = 15
        Me.C1ComboDimension.Location = New System.Drawing.Point(152, 27)
        Me.C1ComboDimension.MatchEntryTimeout = CType(2000, Long)
        Me.C1ComboDimension.MaxDropDownItems = CType(5, Short)
        Me.C1ComboDimension.MaxLength = 32767
        Me.C1ComboDimension.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.C1ComboDimension.Name = "C1ComboDimension"
        Me.C1ComboDimension.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.C1ComboDimension.Size = New System.Drawing.Size(80, 21)
        Me.C1ComboDimension.TabIndex = 1
        Me.C1ComboDimension.PropBag = resources.GetString("C1ComboDimension.PropBag")
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(353, 87)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(86, 26)
        Me.ButtonOk.TabIndex = 4
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(457, 87)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 26)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'C1Combo2
        '
        Me.C1Combo2.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.C1Combo2.Caption = ""
        Me.C1Combo2.CaptionHeight = 17
        Me.C1Combo2.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.C1Combo2.ColumnCaptionHeight = 17
        Me.C1Combo2.ColumnFooterHeight = 17
        Me.C1Combo2.ColumnWidth = 100
        Me.C1Combo2.ContentHeight = 15
        Me.C1Combo2.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.C1Combo2.EditorBackColor = System.Drawing.SystemColors.Window
        Me.C1Combo2.EditorFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1Combo2.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.C1Combo2.EditorHeight = 15
        Me.C1Combo2.Images.Add(CType(resources.GetObject("C1Combo2.Images"), System.Drawing.Image))
        Me.C1Combo2.ItemHeight = 15
        Me.C1Combo2.Location = New System.Drawing.Point(15, 107)
        Me.C1Combo2.MatchEntryTimeout = CType(2000, Long)
        Me.C1Combo2.MaxDropDownItems = CType(5, Short)
        Me.C1Combo2.MaxLength = 32767
        Me.C1Combo2.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.C1Combo2.Name = "C1Combo2"
        Me.C1Combo2.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.C1Combo2.Size = New System.Drawing.Size(128, 21)
        Me.C1Combo2.TabIndex = 12
        Me.C1Combo2.Text = "C1Combo2"
        Me.C1Combo2.Visible = False
        Me.C1Combo2.PropBag = resources.GetString("C1Combo2.PropBag")
        '
        'FormNeuesElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(554, 123)
        Me.Controls.Add(Me.C1Combo2)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.C1ComboDimension)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBoxElementtyp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxKurztext)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxNummer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormNeuesElement"
        Me.Text = "Neues Element anlegen"
        CType(Me.C1ComboDimension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Combo2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxNummer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKurztext As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxElementtyp As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents C1ComboDimension As C1.Win.C1List.C1Combo
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents C1Combo2 As C1.Win.C1List.C1Combo
End Class
