<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCopyWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCopyWindow))
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.C1CommandTake = New C1.Win.C1Command.C1Command()
        Me.C1CommandTakeExit = New C1.Win.C1Command.C1Command()
        Me.C1CommandExit = New C1.Win.C1Command.C1Command()
        Me.c1CommandCopy = New C1.Win.C1Command.C1Command()
        Me.C1CommandFilter = New C1.Win.C1Command.C1CommandControl()
        Me.ComboBoxElementtyp = New System.Windows.Forms.ComboBox()
        Me.c1CommandMenu1 = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.c1Command1 = New C1.Win.C1Command.C1Command()
        Me.c1CommandFilterToggle = New C1.Win.C1Command.C1Command()
        Me.c1CommandFilterIcon = New C1.Win.C1Command.C1Command()
        Me.C1CommandSearchBox = New C1.Win.C1Command.C1CommandControl()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLinkTake = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkTakeExit = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkExit = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkCopy = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkFilterIcon = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkFilter = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkSearchBox = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLinkFilterToggle = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.EleTreeGrid1 = New torviNex.EleTreeGrid()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1ToolBar1.SuspendLayout()
        CType(Me.EleTreeGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandTake)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandTakeExit)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandExit)
        Me.C1CommandHolder1.Commands.Add(Me.c1CommandCopy)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandFilter)
        Me.C1CommandHolder1.Commands.Add(Me.c1CommandMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.c1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.c1CommandFilterToggle)
        Me.C1CommandHolder1.Commands.Add(Me.c1CommandFilterIcon)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandSearchBox)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1CommandTake
        '
        Me.C1CommandTake.Image = CType(resources.GetObject("C1CommandTake.Image"), System.Drawing.Image)
        Me.C1CommandTake.Name = "C1CommandTake"
        Me.C1CommandTake.ShortcutText = ""
        Me.C1CommandTake.Text = "Übernehmen"
        '
        'C1CommandTakeExit
        '
        Me.C1CommandTakeExit.Image = CType(resources.GetObject("C1CommandTakeExit.Image"), System.Drawing.Image)
        Me.C1CommandTakeExit.Name = "C1CommandTakeExit"
        Me.C1CommandTakeExit.ShortcutText = ""
        Me.C1CommandTakeExit.Text = "Übernehmen und beenden"
        '
        'C1CommandExit
        '
        Me.C1CommandExit.Image = CType(resources.GetObject("C1CommandExit.Image"), System.Drawing.Image)
        Me.C1CommandExit.Name = "C1CommandExit"
        Me.C1CommandExit.ShortcutText = ""
        Me.C1CommandExit.Text = "Beenden"
        '
        'c1CommandCopy
        '
        Me.c1CommandCopy.Image = CType(resources.GetObject("c1CommandCopy.Image"), System.Drawing.Image)
        Me.c1CommandCopy.Name = "c1CommandCopy"
        Me.c1CommandCopy.ShortcutText = ""
        Me.c1CommandCopy.Text = "Kopieren"
        '
        'C1CommandFilter
        '
        Me.C1CommandFilter.Control = Me.ComboBoxElementtyp
        Me.C1CommandFilter.Name = "C1CommandFilter"
        Me.C1CommandFilter.ShortcutText = ""
        Me.C1CommandFilter.Text = "Filter"
        '
        'ComboBoxElementtyp
        '
        Me.ComboBoxElementtyp.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxElementtyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxElementtyp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBoxElementtyp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxElementtyp.FormattingEnabled = True
        Me.ComboBoxElementtyp.ItemHeight = 16
        Me.ComboBoxElementtyp.Items.AddRange(New Object() {"Alle Elemente", "Gebäudeelemente", "Makroelemente", "Grobelemente", "Feinelemente"})
        Me.ComboBoxElementtyp.Location = New System.Drawing.Point(134, 4)
        Me.ComboBoxElementtyp.Name = "ComboBoxElementtyp"
        Me.ComboBoxElementtyp.Size = New System.Drawing.Size(134, 22)
        Me.ComboBoxElementtyp.TabIndex = 7
        '
        'c1CommandMenu1
        '
        Me.c1CommandMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3})
        Me.c1CommandMenu1.HideNonRecentLinks = False
        Me.c1CommandMenu1.Name = "c1CommandMenu1"
        Me.c1CommandMenu1.ShortcutText = ""
        Me.c1CommandMenu1.ShowToolTips = True
        Me.c1CommandMenu1.Text = "Search"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Text = "New Command"
        '
        'c1Command1
        '
        Me.c1Command1.Enabled = False
        Me.c1Command1.Image = CType(resources.GetObject("c1Command1.Image"), System.Drawing.Image)
        Me.c1Command1.Name = "c1Command1"
        Me.c1Command1.ShortcutText = ""
        '
        'c1CommandFilterToggle
        '
        Me.c1CommandFilterToggle.CheckAutoToggle = True
        Me.c1CommandFilterToggle.Image = CType(resources.GetObject("c1CommandFilterToggle.Image"), System.Drawing.Image)
        Me.c1CommandFilterToggle.Name = "c1CommandFilterToggle"
        Me.c1CommandFilterToggle.ShortcutText = ""
        Me.c1CommandFilterToggle.Text = "Bold"
        '
        'c1CommandFilterIcon
        '
        Me.c1CommandFilterIcon.Enabled = False
        Me.c1CommandFilterIcon.Image = CType(resources.GetObject("c1CommandFilterIcon.Image"), System.Drawing.Image)
        Me.c1CommandFilterIcon.Name = "c1CommandFilterIcon"
        Me.c1CommandFilterIcon.ShortcutText = ""
        '
        'C1CommandSearchBox
        '
        Me.C1CommandSearchBox.Control = Me.TextBoxSearch
        Me.C1CommandSearchBox.Name = "C1CommandSearchBox"
        Me.C1CommandSearchBox.ShortcutText = ""
        Me.C1CommandSearchBox.Text = "New Command"
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Location = New System.Drawing.Point(294, 5)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(226, 20)
        Me.TextBoxSearch.TabIndex = 6
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.AutoSize = False
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLinkTake, Me.C1CommandLinkTakeExit, Me.C1CommandLinkExit, Me.C1CommandLinkCopy, Me.C1CommandLinkFilterIcon, Me.C1CommandLinkFilter, Me.C1CommandLink1, Me.C1CommandLinkSearchBox, Me.C1CommandLinkFilterToggle})
        Me.C1ToolBar1.Controls.Add(Me.ComboBoxElementtyp)
        Me.C1ToolBar1.Controls.Add(Me.TextBoxSearch)
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(1183, 28)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        Me.C1ToolBar1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'C1CommandLinkTake
        '
        Me.C1CommandLinkTake.Command = Me.C1CommandTake
        '
        'C1CommandLinkTakeExit
        '
        Me.C1CommandLinkTakeExit.Command = Me.C1CommandTakeExit
        Me.C1CommandLinkTakeExit.SortOrder = 1
        '
        'C1CommandLinkExit
        '
        Me.C1CommandLinkExit.Command = Me.C1CommandExit
        Me.C1CommandLinkExit.SortOrder = 2
        '
        'C1CommandLinkCopy
        '
        Me.C1CommandLinkCopy.Command = Me.c1CommandCopy
        Me.C1CommandLinkCopy.Delimiter = True
        Me.C1CommandLinkCopy.SortOrder = 3
        '
        'C1CommandLinkFilterIcon
        '
        Me.C1CommandLinkFilterIcon.Command = Me.c1CommandFilterIcon
        Me.C1CommandLinkFilterIcon.Delimiter = True
        Me.C1CommandLinkFilterIcon.SortOrder = 4
        '
        'C1CommandLinkFilter
        '
        Me.C1CommandLinkFilter.Command = Me.C1CommandFilter
        Me.C1CommandLinkFilter.SortOrder = 5
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.c1Command1
        Me.C1CommandLink1.SortOrder = 6
        '
        'C1CommandLinkSearchBox
        '
        Me.C1CommandLinkSearchBox.Command = Me.C1CommandSearchBox
        Me.C1CommandLinkSearchBox.SortOrder = 7
        '
        'C1CommandLinkFilterToggle
        '
        Me.C1CommandLinkFilterToggle.Command = Me.c1CommandFilterToggle
        Me.C1CommandLinkFilterToggle.SortOrder = 8
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'EleTreeGrid1
        '
        Me.EleTreeGrid1.AllowEditing = False
        Me.EleTreeGrid1.SolteVikconfigDB = Nothing
        Me.EleTreeGrid1.SolteViksaveProfileChanges = True
        Me.EleTreeGrid1.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.EleTreeGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EleTreeGrid1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EleTreeGrid1.Images = Nothing
        Me.EleTreeGrid1.Location = New System.Drawing.Point(0, 28)
        Me.EleTreeGrid1.Name = "EleTreeGrid1"
        Me.EleTreeGrid1.Rows.DefaultSize = 19
        Me.EleTreeGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.EleTreeGrid1.ShowCursor = True
        Me.EleTreeGrid1.Size = New System.Drawing.Size(1183, 537)
        Me.EleTreeGrid1.StyleInfo = resources.GetString("EleTreeGrid1.StyleInfo")
        Me.EleTreeGrid1.TabIndex = 4
        Me.EleTreeGrid1.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'FormCopyWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1183, 565)
        Me.Controls.Add(Me.EleTreeGrid1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormCopyWindow"
        Me.Text = "QuanoLin Kopierfenster"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1ToolBar1.ResumeLayout(False)
        Me.C1ToolBar1.PerformLayout()
        CType(Me.EleTreeGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandTake As C1.Win.C1Command.C1Command
    Friend WithEvents EleTreeGrid1 As torviNex.EleTreeGrid
    Friend WithEvents C1CommandLinkTake As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandTakeExit As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLinkTakeExit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandExit As C1.Win.C1Command.C1Command
    Friend WithEvents c1CommandCopy As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLinkExit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLinkCopy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandFilter As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandLinkFilter As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ComboBoxElementtyp As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents c1CommandMenu1 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents c1CommandFilterToggle As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLinkFilterToggle As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1CommandFilterIcon As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLinkFilterIcon As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandSearchBox As C1.Win.C1Command.C1CommandControl
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
    Friend WithEvents C1CommandLinkSearchBox As C1.Win.C1Command.C1CommandLink
End Class
