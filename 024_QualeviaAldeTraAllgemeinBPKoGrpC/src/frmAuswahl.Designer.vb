<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuswahl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAuswahl))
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
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.FlexAuswahl = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBOk, Me.TSBCloseApp, Me.ToolStripSeparator2, Me.TSBNeu, Me.TSBEdit, Me.ToolStripSeparator1, Me.TSBDelete, Me.ToolStripSeparator3, Me.TSButtonAlle, Me.TSLabelHierarchie, Me.TSTextBoxHierarchie})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(545, 25)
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
        Me.TSButtonAlle.Size = New System.Drawing.Size(37, 22)
        Me.TSButtonAlle.Text = "ALLE"
        Me.TSButtonAlle.Visible = False
        '
        'TSLabelHierarchie
        '
        Me.TSLabelHierarchie.Name = "TSLabelHierarchie"
        Me.TSLabelHierarchie.Size = New System.Drawing.Size(87, 22)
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
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(107, 231)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 7
        Me.btnAbbruch.Text = "Ab&bruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        Me.btnAbbruch.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(11, 231)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        Me.btnOk.Visible = False
        '
        'FlexAuswahl
        '
        Me.FlexAuswahl.BackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.FlexAuswahl.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexAuswahl.ExtendLastCol = True
        Me.FlexAuswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FlexAuswahl.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.FlexAuswahl.Location = New System.Drawing.Point(0, 28)
        Me.FlexAuswahl.Name = "FlexAuswahl"
        Me.FlexAuswahl.NodeClosedPicture = Nothing
        Me.FlexAuswahl.NodeOpenPicture = Nothing
        Me.FlexAuswahl.OutlineCol = -1
        Me.FlexAuswahl.Size = New System.Drawing.Size(517, 236)
        Me.FlexAuswahl.StyleInfo = resources.GetString("FlexAuswahl.StyleInfo")
        Me.FlexAuswahl.TabBehavior = C1.Win.C1FlexGrid.Classic.TabBehaviorSettings.flexTabCells
        Me.FlexAuswahl.TabIndex = 5
        Me.FlexAuswahl.TreeColor = System.Drawing.Color.DarkGray
        '
        'frmAuswahl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(545, 272)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.FlexAuswahl)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmAuswahl"
        Me.Text = "Form1"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TSBOk As ToolStripButton
    Friend WithEvents TSBCloseApp As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSBNeu As ToolStripButton
    Friend WithEvents TSBEdit As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSBDelete As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSButtonAlle As ToolStripButton
    Friend WithEvents TSLabelHierarchie As ToolStripLabel
    Friend WithEvents TSTextBoxHierarchie As ToolStripTextBox
    Friend WithEvents btnAbbruch As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents FlexAuswahl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
End Class
