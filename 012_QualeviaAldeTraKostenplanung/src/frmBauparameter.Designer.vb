<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBauparameter
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBauparameter))
        Me.C1FlexGridClassicParameter = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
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
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.LBAktDetailAnzeige = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LBPosition = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.C1FlexGridClassicParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1FlexGridClassicParameter
        '
        Me.C1FlexGridClassicParameter.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.C1FlexGridClassicParameter.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridClassicParameter.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1FlexGridClassicParameter.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.C1FlexGridClassicParameter.ExtendLastCol = True
        Me.C1FlexGridClassicParameter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1FlexGridClassicParameter.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassicParameter.Location = New System.Drawing.Point(0, 28)
        Me.C1FlexGridClassicParameter.Name = "C1FlexGridClassicParameter"
        Me.C1FlexGridClassicParameter.NodeClosedPicture = Nothing
        Me.C1FlexGridClassicParameter.NodeOpenPicture = Nothing
        Me.C1FlexGridClassicParameter.OutlineCol = -1
        Me.C1FlexGridClassicParameter.Size = New System.Drawing.Size(492, 244)
        Me.C1FlexGridClassicParameter.StyleInfo = resources.GetString("C1FlexGridClassicParameter.StyleInfo")
        Me.C1FlexGridClassicParameter.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.C1FlexGridClassicParameter.TabIndex = 0
        Me.C1FlexGridClassicParameter.TreeColor = System.Drawing.Color.DarkGray
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(7, 278)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(103, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        Me.btnOk.Visible = False
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(116, 278)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(103, 23)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        Me.btnAbbruch.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(492, 25)
        Me.ToolStrip1.TabIndex = 4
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
        Me.TSBEdit.Enabled = False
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
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBAktDetailAnzeige, Me.LBPosition})
        Me.StatusBar.Location = New System.Drawing.Point(0, 290)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(492, 23)
        Me.StatusBar.TabIndex = 6
        Me.StatusBar.Text = "StatusStrip1"
        '
        'LBAktDetailAnzeige
        '
        Me.LBAktDetailAnzeige.AutoSize = False
        Me.LBAktDetailAnzeige.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.LBAktDetailAnzeige.Name = "LBAktDetailAnzeige"
        Me.LBAktDetailAnzeige.Size = New System.Drawing.Size(100, 19)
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
        Me.LBPosition.Size = New System.Drawing.Size(90, 19)
        Me.LBPosition.Text = "*** Position ***"
        '
        'frmBauparameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(492, 313)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.C1FlexGridClassicParameter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBauparameter"
        Me.Text = "Kostenkennwerte eingeben"
        CType(Me.C1FlexGridClassicParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents C1FlexGridClassicParameter As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBCloseApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBNeu As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents LBAktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBPosition As System.Windows.Forms.ToolStripStatusLabel
End Class
