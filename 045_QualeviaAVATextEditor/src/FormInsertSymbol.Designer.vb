<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInsertSymbol
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.PanelFontSymbol = New System.Windows.Forms.FlowLayoutPanel()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._lblDescription = New System.Windows.Forms.Label()
        Me.FocusBoxFontSymbol = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ComboBoxFonts = New System.Windows.Forms.ComboBox()
        Me.PanelLastUsed = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelSymbols = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FocusBoxSymbols = New System.Windows.Forms.TextBox()
        Me.FocusBoxLastUsed = New System.Windows.Forms.TextBox()
        Me.PanelAktuell = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.Location = New System.Drawing.Point(200, 403)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 4
        Me.ButtonOk.Text = "Einfügen"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'PanelFontSymbol
        '
        Me.PanelFontSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelFontSymbol.AutoScroll = True
        Me.PanelFontSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFontSymbol.Font = New System.Drawing.Font("Times New Roman", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelFontSymbol.Location = New System.Drawing.Point(12, 171)
        Me.PanelFontSymbol.Name = "PanelFontSymbol"
        Me.PanelFontSymbol.Size = New System.Drawing.Size(343, 221)
        Me.PanelFontSymbol.TabIndex = 1
        '
        '_lblDescription
        '
        Me._lblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._lblDescription.AutoSize = True
        Me._lblDescription.Location = New System.Drawing.Point(10, 403)
        Me._lblDescription.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._lblDescription.Name = "_lblDescription"
        Me._lblDescription.Size = New System.Drawing.Size(0, 13)
        Me._lblDescription.TabIndex = 3
        '
        'FocusBoxFontSymbol
        '
        Me.FocusBoxFontSymbol.Location = New System.Drawing.Point(476, 5)
        Me.FocusBoxFontSymbol.Margin = New System.Windows.Forms.Padding(2)
        Me.FocusBoxFontSymbol.Name = "FocusBoxFontSymbol"
        Me.FocusBoxFontSymbol.Size = New System.Drawing.Size(76, 20)
        Me.FocusBoxFontSymbol.TabIndex = 2
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(280, 403)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ComboBoxFonts
        '
        Me.ComboBoxFonts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxFonts.FormattingEnabled = True
        Me.ComboBoxFonts.Location = New System.Drawing.Point(13, 144)
        Me.ComboBoxFonts.Name = "ComboBoxFonts"
        Me.ComboBoxFonts.Size = New System.Drawing.Size(342, 21)
        Me.ComboBoxFonts.TabIndex = 6
        '
        'PanelLastUsed
        '
        Me.PanelLastUsed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLastUsed.Font = New System.Drawing.Font("Times New Roman", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelLastUsed.Location = New System.Drawing.Point(49, 24)
        Me.PanelLastUsed.Name = "PanelLastUsed"
        Me.PanelLastUsed.Size = New System.Drawing.Size(306, 38)
        Me.PanelLastUsed.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Zuletzt verwendet"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Aktuell"
        '
        'PanelSymbols
        '
        Me.PanelSymbols.AutoScroll = True
        Me.PanelSymbols.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSymbols.Font = New System.Drawing.Font("Times New Roman", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelSymbols.Location = New System.Drawing.Point(13, 82)
        Me.PanelSymbols.Name = "PanelSymbols"
        Me.PanelSymbols.Size = New System.Drawing.Size(342, 38)
        Me.PanelSymbols.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Symbole"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Zeichen wählen"
        '
        'FocusBoxSymbols
        '
        Me.FocusBoxSymbols.Location = New System.Drawing.Point(476, 25)
        Me.FocusBoxSymbols.Margin = New System.Windows.Forms.Padding(2)
        Me.FocusBoxSymbols.Name = "FocusBoxSymbols"
        Me.FocusBoxSymbols.Size = New System.Drawing.Size(76, 20)
        Me.FocusBoxSymbols.TabIndex = 14
        '
        'FocusBoxLastUsed
        '
        Me.FocusBoxLastUsed.Location = New System.Drawing.Point(476, 45)
        Me.FocusBoxLastUsed.Margin = New System.Windows.Forms.Padding(2)
        Me.FocusBoxLastUsed.Name = "FocusBoxLastUsed"
        Me.FocusBoxLastUsed.Size = New System.Drawing.Size(76, 20)
        Me.FocusBoxLastUsed.TabIndex = 15
        '
        'PanelAktuell
        '
        Me.PanelAktuell.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.PanelAktuell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAktuell.Location = New System.Drawing.Point(12, 24)
        Me.PanelAktuell.Name = "PanelAktuell"
        Me.PanelAktuell.Size = New System.Drawing.Size(38, 38)
        Me.PanelAktuell.TabIndex = 16
        '
        'FormInsertSymbol
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(370, 438)
        Me.Controls.Add(Me.PanelSymbols)
        Me.Controls.Add(Me.PanelAktuell)
        Me.Controls.Add(Me.FocusBoxLastUsed)
        Me.Controls.Add(Me.FocusBoxSymbols)
        Me.Controls.Add(Me.PanelLastUsed)
        Me.Controls.Add(Me.ComboBoxFonts)
        Me.Controls.Add(Me.FocusBoxFontSymbol)
        Me.Controls.Add(Me._lblDescription)
        Me.Controls.Add(Me.PanelFontSymbol)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormInsertSymbol"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Symbol auswählen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ButtonOk As System.Windows.Forms.Button
    Private PanelFontSymbol As System.Windows.Forms.FlowLayoutPanel
    Private toolTip1 As System.Windows.Forms.ToolTip
    Private _lblDescription As System.Windows.Forms.Label
    Private WithEvents FocusBoxFontSymbol As System.Windows.Forms.TextBox
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ComboBoxFonts As System.Windows.Forms.ComboBox
    Private WithEvents PanelLastUsed As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents PanelSymbols As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents FocusBoxSymbols As System.Windows.Forms.TextBox
    Private WithEvents FocusBoxLastUsed As System.Windows.Forms.TextBox
    Friend WithEvents PanelAktuell As System.Windows.Forms.Panel
End Class
