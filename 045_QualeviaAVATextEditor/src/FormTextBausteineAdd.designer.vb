<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTextBausteineAdd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTextBausteineAdd))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextControlLang = New TXTextControl.TextControl()
        Me.ButtonBar1 = New TXTextControl.ButtonBar()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.TextBoxBeschreibung = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxTasten = New System.Windows.Forms.CheckBox()
        Me.CheckBoxText = New System.Windows.Forms.CheckBox()
        Me.TextBoxText = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C1ComboTasten = New C1.Win.C1List.C1Combo()
        Me.Panel1.SuspendLayout()
        CType(Me.C1ComboTasten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TextControlLang)
        Me.Panel1.Controls.Add(Me.ButtonBar1)
        Me.Panel1.Location = New System.Drawing.Point(12, 52)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(565, 346)
        Me.Panel1.TabIndex = 0
        '
        'TextControlLang
        '
        Me.TextControlLang.AllowDrag = True
        Me.TextControlLang.AllowDrop = True
        Me.TextControlLang.ButtonBar = Me.ButtonBar1
        Me.TextControlLang.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextControlLang.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.TextControlLang.Location = New System.Drawing.Point(0, 28)
        Me.TextControlLang.Name = "TextControlLang"
        Me.TextControlLang.PageMargins.Bottom = 79.03
        Me.TextControlLang.PageMargins.Left = 79.03
        Me.TextControlLang.PageMargins.Right = 79.03
        Me.TextControlLang.PageMargins.Top = 79.03
        Me.TextControlLang.Size = New System.Drawing.Size(565, 318)
        Me.TextControlLang.TabIndex = 5
        Me.TextControlLang.ViewMode = CType(TXTextControl.ViewMode.WebLayout, TXTextControl.ViewMode)
        '
        'ButtonBar1
        '
        Me.ButtonBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonBar1.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBar1.Name = "ButtonBar1"
        Me.ButtonBar1.Size = New System.Drawing.Size(565, 28)
        Me.ButtonBar1.TabIndex = 6
        Me.ButtonBar1.Text = "ButtonBar1"
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(483, 433)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 4
        Me.btnAbbruch.Text = "Ab&bruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(387, 433)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'TextBoxBeschreibung
        '
        Me.TextBoxBeschreibung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxBeschreibung.Location = New System.Drawing.Point(12, 26)
        Me.TextBoxBeschreibung.Name = "TextBoxBeschreibung"
        Me.TextBoxBeschreibung.Size = New System.Drawing.Size(565, 20)
        Me.TextBoxBeschreibung.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Beschreibung"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 401)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Kurzauswahl"
        '
        'CheckBoxTasten
        '
        Me.CheckBoxTasten.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxTasten.AutoSize = True
        Me.CheckBoxTasten.Location = New System.Drawing.Point(20, 417)
        Me.CheckBoxTasten.Name = "CheckBoxTasten"
        Me.CheckBoxTasten.Size = New System.Drawing.Size(172, 17)
        Me.CheckBoxTasten.TabIndex = 8
        Me.CheckBoxTasten.Text = "durch SHIFT + ""F1-F12""-Taste"
        Me.CheckBoxTasten.UseVisualStyleBackColor = True
        '
        'CheckBoxText
        '
        Me.CheckBoxText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxText.AutoSize = True
        Me.CheckBoxText.Location = New System.Drawing.Point(20, 440)
        Me.CheckBoxText.Name = "CheckBoxText"
        Me.CheckBoxText.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxText.TabIndex = 9
        Me.CheckBoxText.Text = "durch Texteingabe"
        Me.CheckBoxText.UseVisualStyleBackColor = True
        '
        'TextBoxText
        '
        Me.TextBoxText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxText.Location = New System.Drawing.Point(198, 438)
        Me.TextBoxText.Name = "TextBoxText"
        Me.TextBoxText.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxText.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(304, 441)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "+F12"
        '
        'C1ComboTasten
        '
        Me.C1ComboTasten.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.C1ComboTasten.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.C1ComboTasten.Caption = ""
        Me.C1ComboTasten.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.C1ComboTasten.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.C1ComboTasten.DropDownWidth = 300
        Me.C1ComboTasten.EditorBackColor = System.Drawing.SystemColors.Window
        Me.C1ComboTasten.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1ComboTasten.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.C1ComboTasten.Images.Add(CType(resources.GetObject("C1ComboTasten.Images"), System.Drawing.Image))
        Me.C1ComboTasten.Location = New System.Drawing.Point(198, 414)
        Me.C1ComboTasten.MatchEntryTimeout = CType(2000, Long)
        Me.C1ComboTasten.MaxDropDownItems = CType(5, Short)
        Me.C1ComboTasten.MaxLength = 32767
        Me.C1ComboTasten.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.C1ComboTasten.Name = "C1ComboTasten"
        Me.C1ComboTasten.PropBag = resources.GetString("C1ComboTasten.PropBag")
        Me.C1ComboTasten.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.C1ComboTasten.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.C1ComboTasten.Size = New System.Drawing.Size(137, 21)
        Me.C1ComboTasten.TabIndex = 13
        '
        'FormTextBausteineAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(589, 468)
        Me.Controls.Add(Me.C1ComboTasten)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxText)
        Me.Controls.Add(Me.CheckBoxText)
        Me.Controls.Add(Me.CheckBoxTasten)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxBeschreibung)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormTextBausteineAdd"
        Me.Text = "Neuer Textbaustein"
        Me.Panel1.ResumeLayout(False)
        CType(Me.C1ComboTasten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextControlLang As TXTextControl.TextControl
    Friend WithEvents ButtonBar1 As TXTextControl.ButtonBar
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents TextBoxBeschreibung As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTasten As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxText As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents C1ComboTasten As C1.Win.C1List.C1Combo
End Class
