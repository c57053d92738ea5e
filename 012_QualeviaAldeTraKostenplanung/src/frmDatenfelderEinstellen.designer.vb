<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatenfelderEinstellen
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatenfelderEinstellen))
        Me.FlexClassicMain = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.TSBMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMIDatei = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIAnsichtLaden = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIlAnsicht1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIlAnsicht2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIlAnsicht3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIlAnsicht4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIlAnsicht5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIAnsichtSpeichernUnter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIsAnsicht1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIsAnsicht2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIsAnsicht3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIsAnsicht4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIsAnsicht5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIAnsichtLoeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIdAnsicht1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIdAnsicht2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIdAnsicht3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIdAnsicht4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMIdAnsicht5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.imlFlex = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.FlexClassicMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexClassicMain
        '
        Me.FlexClassicMain.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FlexClassicMain.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.FlexClassicMain.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.FlexClassicMain.ExtendLastCol = True
        Me.FlexClassicMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FlexClassicMain.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.FlexClassicMain.Location = New System.Drawing.Point(0, 52)
        Me.FlexClassicMain.Name = "FlexClassicMain"
        Me.FlexClassicMain.NodeClosedPicture = Nothing
        Me.FlexClassicMain.NodeOpenPicture = Nothing
        Me.FlexClassicMain.OutlineCol = -1
        Me.FlexClassicMain.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.FlexClassicMain.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.FlexClassicMain.Size = New System.Drawing.Size(399, 249)
        Me.FlexClassicMain.StyleInfo = resources.GetString("FlexClassicMain.StyleInfo")
        Me.FlexClassicMain.TabIndex = 0
        Me.FlexClassicMain.TreeColor = System.Drawing.Color.DarkGray
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBCloseApp, Me.ToolStripSeparator1, Me.TSBMoveDown, Me.TSBMoveUp})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(399, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBCloseApp
        '
        Me.TSBCloseApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCloseApp.Image = CType(resources.GetObject("TSBCloseApp.Image"), System.Drawing.Image)
        Me.TSBCloseApp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCloseApp.Name = "TSBCloseApp"
        Me.TSBCloseApp.Size = New System.Drawing.Size(23, 22)
        Me.TSBCloseApp.Text = "TSBCloseApp"
        Me.TSBCloseApp.ToolTipText = "Anwendung beenden"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBMoveDown
        '
        Me.TSBMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveDown.Image = CType(resources.GetObject("TSBMoveDown.Image"), System.Drawing.Image)
        Me.TSBMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveDown.Name = "TSBMoveDown"
        Me.TSBMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveDown.Text = "ToolStripButton1"
        Me.TSBMoveDown.ToolTipText = "Feld nach hinten verschieben"
        '
        'TSBMoveUp
        '
        Me.TSBMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMoveUp.Image = CType(resources.GetObject("TSBMoveUp.Image"), System.Drawing.Image)
        Me.TSBMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMoveUp.Name = "TSBMoveUp"
        Me.TSBMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.TSBMoveUp.Text = "ToolStripButton1"
        Me.TSBMoveUp.ToolTipText = "Feld nach vorne verschieben"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 304)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(399, 27)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 23)
        Me.LBAktDetailAnzeige.Text = "LBAktDetailAnz"
        Me.LBAktDetailAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBPosition
        '
        Me.LBPosition.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LBPosition.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBPosition.Name = "LBPosition"
        Me.LBPosition.Size = New System.Drawing.Size(90, 23)
        Me.LBPosition.Text = "*** Position ***"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIDatei})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(399, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TSMIDatei
        '
        Me.TSMIDatei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIAnsichtLaden, Me.TSMIAnsichtSpeichernUnter, Me.TSMIAnsichtLoeschen})
        Me.TSMIDatei.Name = "TSMIDatei"
        Me.TSMIDatei.Size = New System.Drawing.Size(46, 20)
        Me.TSMIDatei.Text = "Datei"
        '
        'TSMIAnsichtLaden
        '
        Me.TSMIAnsichtLaden.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIlAnsicht1, Me.TSMIlAnsicht2, Me.TSMIlAnsicht3, Me.TSMIlAnsicht4, Me.TSMIlAnsicht5})
        Me.TSMIAnsichtLaden.Name = "TSMIAnsichtLaden"
        Me.TSMIAnsichtLaden.Size = New System.Drawing.Size(199, 22)
        Me.TSMIAnsichtLaden.Text = "Ansicht laden"
        '
        'TSMIlAnsicht1
        '
        Me.TSMIlAnsicht1.Name = "TSMIlAnsicht1"
        Me.TSMIlAnsicht1.Size = New System.Drawing.Size(180, 22)
        Me.TSMIlAnsicht1.Text = "Ansicht 1"
        '
        'TSMIlAnsicht2
        '
        Me.TSMIlAnsicht2.Name = "TSMIlAnsicht2"
        Me.TSMIlAnsicht2.Size = New System.Drawing.Size(180, 22)
        Me.TSMIlAnsicht2.Text = "Ansicht 2"
        '
        'TSMIlAnsicht3
        '
        Me.TSMIlAnsicht3.Name = "TSMIlAnsicht3"
        Me.TSMIlAnsicht3.Size = New System.Drawing.Size(180, 22)
        Me.TSMIlAnsicht3.Text = "Ansicht 3"
        '
        'TSMIlAnsicht4
        '
        Me.TSMIlAnsicht4.Name = "TSMIlAnsicht4"
        Me.TSMIlAnsicht4.Size = New System.Drawing.Size(180, 22)
        Me.TSMIlAnsicht4.Text = "Ansicht 4"
        '
        'TSMIlAnsicht5
        '
        Me.TSMIlAnsicht5.Name = "TSMIlAnsicht5"
        Me.TSMIlAnsicht5.Size = New System.Drawing.Size(180, 22)
        Me.TSMIlAnsicht5.Text = "Ansicht 5"
        '
        'TSMIAnsichtSpeichernUnter
        '
        Me.TSMIAnsichtSpeichernUnter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIsAnsicht1, Me.TSMIsAnsicht2, Me.TSMIsAnsicht3, Me.TSMIsAnsicht4, Me.TSMIsAnsicht5})
        Me.TSMIAnsichtSpeichernUnter.Name = "TSMIAnsichtSpeichernUnter"
        Me.TSMIAnsichtSpeichernUnter.Size = New System.Drawing.Size(199, 22)
        Me.TSMIAnsichtSpeichernUnter.Text = "Ansicht speichern unter"
        '
        'TSMIsAnsicht1
        '
        Me.TSMIsAnsicht1.Name = "TSMIsAnsicht1"
        Me.TSMIsAnsicht1.Size = New System.Drawing.Size(180, 22)
        Me.TSMIsAnsicht1.Text = "Ansicht 1"
        '
        'TSMIsAnsicht2
        '
        Me.TSMIsAnsicht2.Name = "TSMIsAnsicht2"
        Me.TSMIsAnsicht2.Size = New System.Drawing.Size(180, 22)
        Me.TSMIsAnsicht2.Text = "Ansicht 2"
        '
        'TSMIsAnsicht3
        '
        Me.TSMIsAnsicht3.Name = "TSMIsAnsicht3"
        Me.TSMIsAnsicht3.Size = New System.Drawing.Size(180, 22)
        Me.TSMIsAnsicht3.Text = "Ansicht 3"
        '
        'TSMIsAnsicht4
        '
        Me.TSMIsAnsicht4.Name = "TSMIsAnsicht4"
        Me.TSMIsAnsicht4.Size = New System.Drawing.Size(180, 22)
        Me.TSMIsAnsicht4.Text = "Ansicht 4"
        '
        'TSMIsAnsicht5
        '
        Me.TSMIsAnsicht5.Name = "TSMIsAnsicht5"
        Me.TSMIsAnsicht5.Size = New System.Drawing.Size(180, 22)
        Me.TSMIsAnsicht5.Text = "Ansicht 5"
        '
        'TSMIAnsichtLoeschen
        '
        Me.TSMIAnsichtLoeschen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMIdAnsicht1, Me.TSMIdAnsicht2, Me.TSMIdAnsicht3, Me.TSMIdAnsicht4, Me.TSMIdAnsicht5})
        Me.TSMIAnsichtLoeschen.Name = "TSMIAnsichtLoeschen"
        Me.TSMIAnsichtLoeschen.Size = New System.Drawing.Size(199, 22)
        Me.TSMIAnsichtLoeschen.Text = "Ansicht löschen"
        '
        'TSMIdAnsicht1
        '
        Me.TSMIdAnsicht1.Name = "TSMIdAnsicht1"
        Me.TSMIdAnsicht1.Size = New System.Drawing.Size(180, 22)
        Me.TSMIdAnsicht1.Text = "Ansicht 1"
        '
        'TSMIdAnsicht2
        '
        Me.TSMIdAnsicht2.Name = "TSMIdAnsicht2"
        Me.TSMIdAnsicht2.Size = New System.Drawing.Size(180, 22)
        Me.TSMIdAnsicht2.Text = "Ansicht 2"
        '
        'TSMIdAnsicht3
        '
        Me.TSMIdAnsicht3.Name = "TSMIdAnsicht3"
        Me.TSMIdAnsicht3.Size = New System.Drawing.Size(180, 22)
        Me.TSMIdAnsicht3.Text = "Ansicht 3"
        '
        'TSMIdAnsicht4
        '
        Me.TSMIdAnsicht4.Name = "TSMIdAnsicht4"
        Me.TSMIdAnsicht4.Size = New System.Drawing.Size(180, 22)
        Me.TSMIdAnsicht4.Text = "Ansicht 4"
        '
        'TSMIdAnsicht5
        '
        Me.TSMIdAnsicht5.Name = "TSMIdAnsicht5"
        Me.TSMIdAnsicht5.Size = New System.Drawing.Size(180, 22)
        Me.TSMIdAnsicht5.Text = "Ansicht 5"
        '
        'imlFlex
        '
        Me.imlFlex.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlFlex.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlFlex.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'frmDatenfelderEinstellen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 331)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.FlexClassicMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmDatenfelderEinstellen"
        Me.Text = "Datenfelder einstellen"
        CType(Me.FlexClassicMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlexClassicMain As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents TSBMoveDown As ToolStripButton
    Friend WithEvents TSBMoveUp As ToolStripButton
    Friend WithEvents TSBCloseApp As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents LBAktDetailAnzeige As ToolStripStatusLabel
    Friend WithEvents LBPosition As ToolStripStatusLabel
    Friend WithEvents imlFlex As ImageList
    Friend WithEvents TSMIDatei As ToolStripMenuItem
    Friend WithEvents TSMIAnsichtLaden As ToolStripMenuItem
    Friend WithEvents TSMIlAnsicht1 As ToolStripMenuItem
    Friend WithEvents TSMIlAnsicht2 As ToolStripMenuItem
    Friend WithEvents TSMIlAnsicht3 As ToolStripMenuItem
    Friend WithEvents TSMIAnsichtSpeichernUnter As ToolStripMenuItem
    Friend WithEvents TSMIlAnsicht4 As ToolStripMenuItem
    Friend WithEvents TSMIlAnsicht5 As ToolStripMenuItem
    Friend WithEvents TSMIsAnsicht1 As ToolStripMenuItem
    Friend WithEvents TSMIsAnsicht2 As ToolStripMenuItem
    Friend WithEvents TSMIsAnsicht3 As ToolStripMenuItem
    Friend WithEvents TSMIsAnsicht4 As ToolStripMenuItem
    Friend WithEvents TSMIsAnsicht5 As ToolStripMenuItem
    Friend WithEvents TSMIAnsichtLoeschen As ToolStripMenuItem
    Friend WithEvents TSMIdAnsicht1 As ToolStripMenuItem
    Friend WithEvents TSMIdAnsicht2 As ToolStripMenuItem
    Friend WithEvents TSMIdAnsicht3 As ToolStripMenuItem
    Friend WithEvents TSMIdAnsicht4 As ToolStripMenuItem
    Friend WithEvents TSMIdAnsicht5 As ToolStripMenuItem
End Class
