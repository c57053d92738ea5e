<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuswahl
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAuswahl))
        Me.FlexAuswahl = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSBOk = New System.Windows.Forms.ToolStripButton()
        Me.TSBCloseApp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBNeu = New System.Windows.Forms.ToolStripButton()
        Me.TSBEdit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSButtonAlle = New System.Windows.Forms.ToolStripButton()
        Me.TSLabelHierarchie = New System.Windows.Forms.ToolStripLabel()
        Me.TSTextBoxHierarchie = New System.Windows.Forms.ToolStripTextBox()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel()
        Me.imlFlexAuswahl = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexAuswahl
        '
        Me.FlexAuswahl.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.FlexAuswahl.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexAuswahl.ExtendLastCol = True
        Me.FlexAuswahl.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.FlexAuswahl.Location = New System.Drawing.Point(1, 28)
        Me.FlexAuswahl.Name = "FlexAuswahl"
        Me.FlexAuswahl.NodeClosedPicture = Nothing
        Me.FlexAuswahl.NodeOpenPicture = Nothing
        Me.FlexAuswahl.OutlineCol = -1
        Me.FlexAuswahl.Size = New System.Drawing.Size(473, 180)
        Me.FlexAuswahl.StyleInfo = resources.GetString("FlexAuswahl.StyleInfo")
        Me.FlexAuswahl.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.FlexAuswahl.TabIndex = 0
        Me.FlexAuswahl.TreeColor = System.Drawing.Color.DarkGray
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(12, 231)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        Me.btnOk.Visible = False
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(108, 231)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Ab&bruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        Me.btnAbbruch.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete, Me.ToolStripSeparator3, Me.TSButtonAlle, Me.TSLabelHierarchie, Me.TSTextBoxHierarchie})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(508, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBOk
        '
        Me.TSBOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOk.Image = CType(resources.GetObject("TSBOk.Image"), System.Drawing.Image)
        Me.TSBOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOk.Name = "TSBOk"
        Me.TSBOk.Size = New System.Drawing.Size(23, 22)
        Me.TSBOk.Text = "Ok"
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSBNeu
        '
        Me.TSBNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBNeu.Image = CType(resources.GetObject("TSBNeu.Image"), System.Drawing.Image)
        Me.TSBNeu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBNeu.Name = "TSBNeu"
        Me.TSBNeu.Size = New System.Drawing.Size(23, 22)
        Me.TSBNeu.Text = "&Neu"
        '
        'TSBEdit
        '
        Me.TSBEdit.CheckOnClick = True
        Me.TSBEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBEdit.Image = CType(resources.GetObject("TSBEdit.Image"), System.Drawing.Image)
        Me.TSBEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBEdit.Name = "TSBEdit"
        Me.TSBEdit.Size = New System.Drawing.Size(23, 22)
        Me.TSBEdit.Text = "&Editiermodus"
        Me.TSBEdit.ToolTipText = "Editiermodus "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBDelete
        '
        Me.TSBDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBDelete.Image = CType(resources.GetObject("TSBDelete.Image"), System.Drawing.Image)
        Me.TSBDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBDelete.Name = "TSBDelete"
        Me.TSBDelete.Size = New System.Drawing.Size(23, 22)
        Me.TSBDelete.Text = "&Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TSButtonAlle
        '
        Me.TSButtonAlle.CheckOnClick = True
        Me.TSButtonAlle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSButtonAlle.Image = CType(resources.GetObject("TSButtonAlle.Image"), System.Drawing.Image)
        Me.TSButtonAlle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonAlle.Name = "TSButtonAlle"
        Me.TSButtonAlle.Size = New System.Drawing.Size(34, 22)
        Me.TSButtonAlle.Text = "ALLE"
        Me.TSButtonAlle.Visible = False
        '
        'TSLabelHierarchie
        '
        Me.TSLabelHierarchie.Name = "TSLabelHierarchie"
        Me.TSLabelHierarchie.Size = New System.Drawing.Size(80, 22)
        Me.TSLabelHierarchie.Text = "Hierarchiestufe"
        Me.TSLabelHierarchie.Visible = False
        '
        'TSTextBoxHierarchie
        '
        Me.TSTextBoxHierarchie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TSTextBoxHierarchie.Name = "TSTextBoxHierarchie"
        Me.TSTextBoxHierarchie.Size = New System.Drawing.Size(50, 25)
        Me.TSTextBoxHierarchie.Text = "0"
        Me.TSTextBoxHierarchie.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TSTextBoxHierarchie.Visible = False
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 263)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(508, 22)
        Me.StatusBar.TabIndex = 6
        Me.StatusBar.Text = "StatusStrip1"
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 18)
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
        Me.LBPosition.Size = New System.Drawing.Size(90, 18)
        Me.LBPosition.Text = "*** Position ***"
        '
        'imlFlexAuswahl
        '
        Me.imlFlexAuswahl.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlFlexAuswahl.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlFlexAuswahl.TransparentColor = System.Drawing.Color.Magenta
        '
        'frmAuswahl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 285)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.FlexAuswahl)
        Me.Name = "frmAuswahl"
        Me.Text = "Form1"
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlexAuswahl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBNeu As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLabelHierarchie As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSTextBoxHierarchie As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSButtonAlle As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents LBAktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBPosition As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents imlFlexAuswahl As System.Windows.Forms.ImageList
End Class
