<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMFFedit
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMFFedit))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ListBoxFelder = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btn_AddRow = New System.Windows.Forms.Button
        Me.btn_DelRow = New System.Windows.Forms.Button
        Me.btn_DelAllRows = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.btn_Test = New System.Windows.Forms.Button
        Me.txtBox_Test = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtBox_FilterName = New System.Windows.Forms.TextBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.wand_icon
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ListBoxFelder
        '
        Me.ListBoxFelder.FormattingEnabled = True
        Me.ListBoxFelder.Location = New System.Drawing.Point(12, 116)
        Me.ListBoxFelder.Name = "ListBoxFelder"
        Me.ListBoxFelder.Size = New System.Drawing.Size(129, 277)
        Me.ListBoxFelder.TabIndex = 1
        Me.ListBoxFelder.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Verfügbare Felder:"
        '
        'fg
        '
        Me.fg.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fg.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fg.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fg.ColumnInfo = resources.GetString("fg.ColumnInfo")
        Me.fg.ExtendLastCol = True
        Me.fg.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fg.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fg.Location = New System.Drawing.Point(193, 116)
        Me.fg.Name = "fg"
        Me.fg.Rows.Count = 1
        Me.fg.Rows.DefaultSize = 17
        Me.fg.Size = New System.Drawing.Size(483, 277)
        Me.fg.TabIndex = 3
        Me.fg.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'btn_AddRow
        '
        Me.btn_AddRow.Image = My.Resources.RightArrow
        Me.btn_AddRow.Location = New System.Drawing.Point(147, 139)
        Me.btn_AddRow.Name = "btn_AddRow"
        Me.btn_AddRow.Size = New System.Drawing.Size(40, 20)
        Me.btn_AddRow.TabIndex = 4
        Me.btn_AddRow.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btn_AddRow, ModAllgTranNet.Trt("Feld hinzufügen"))
        Me.btn_AddRow.UseVisualStyleBackColor = True
        '
        'btn_DelRow
        '
        Me.btn_DelRow.Image = My.Resources.LeftArrow
        Me.btn_DelRow.Location = New System.Drawing.Point(147, 165)
        Me.btn_DelRow.Name = "btn_DelRow"
        Me.btn_DelRow.Size = New System.Drawing.Size(40, 20)
        Me.btn_DelRow.TabIndex = 5
        Me.btn_DelRow.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btn_DelRow, ModAllgTranNet.Trt("Feld entfernen"))
        Me.btn_DelRow.UseVisualStyleBackColor = True
        '
        'btn_DelAllRows
        '
        Me.btn_DelAllRows.Image = My.Resources.DoubleLeftArrow
        Me.btn_DelAllRows.Location = New System.Drawing.Point(147, 217)
        Me.btn_DelAllRows.Name = "btn_DelAllRows"
        Me.btn_DelAllRows.Size = New System.Drawing.Size(40, 20)
        Me.btn_DelAllRows.TabIndex = 6
        Me.btn_DelAllRows.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btn_DelAllRows, ModAllgTranNet.Trt("Filter zurücksetzen"))
        Me.btn_DelAllRows.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Image = My.Resources.DownArrow
        Me.btnDown.Location = New System.Drawing.Point(147, 373)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(40, 20)
        Me.btnDown.TabIndex = 7
        Me.btnDown.TabStop = False
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Image = My.Resources.UpArrow
        Me.btnUp.Location = New System.Drawing.Point(147, 347)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(40, 20)
        Me.btnUp.TabIndex = 8
        Me.btnUp.TabStop = False
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(601, 423)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 9
        Me.btn_OK.TabStop = False
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(520, 423)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 10
        Me.btn_Cancel.TabStop = False
        Me.btn_Cancel.Text = "Abbrechen"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Test
        '
        Me.btn_Test.Location = New System.Drawing.Point(12, 423)
        Me.btn_Test.Name = "btn_Test"
        Me.btn_Test.Size = New System.Drawing.Size(64, 23)
        Me.btn_Test.TabIndex = 11
        Me.btn_Test.TabStop = False
        Me.btn_Test.Text = "Testen"
        Me.btn_Test.UseVisualStyleBackColor = True
        '
        'txtBox_Test
        '
        Me.txtBox_Test.Location = New System.Drawing.Point(82, 425)
        Me.txtBox_Test.Name = "txtBox_Test"
        Me.txtBox_Test.ReadOnly = True
        Me.txtBox_Test.Size = New System.Drawing.Size(59, 20)
        Me.txtBox_Test.TabIndex = 12
        Me.txtBox_Test.TabStop = False
        Me.txtBox_Test.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(147, 428)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "gefundene Datensätze"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(190, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(494, 65)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(190, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = ModAllgTranNet.Trt("Filter-Bezeichnung:")
        '
        'txtBox_FilterName
        '
        Me.txtBox_FilterName.Location = New System.Drawing.Point(312, 9)
        Me.txtBox_FilterName.Name = "txtBox_FilterName"
        Me.txtBox_FilterName.Size = New System.Drawing.Size(364, 20)
        Me.txtBox_FilterName.TabIndex = 16
        '
        'frmMFFedit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 458)
        Me.Controls.Add(Me.txtBox_FilterName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtBox_Test)
        Me.Controls.Add(Me.btn_Test)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btn_DelAllRows)
        Me.Controls.Add(Me.btn_DelRow)
        Me.Controls.Add(Me.btn_AddRow)
        Me.Controls.Add(Me.fg)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBoxFelder)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMFFedit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ModAllgTranNet.Trt("Filter erstellen für Adressauswahl")
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ListBoxFelder As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btn_AddRow As System.Windows.Forms.Button
    Friend WithEvents btn_DelRow As System.Windows.Forms.Button
    Friend WithEvents btn_DelAllRows As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_Test As System.Windows.Forms.Button
    Friend WithEvents txtBox_Test As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtBox_FilterName As System.Windows.Forms.TextBox
End Class
