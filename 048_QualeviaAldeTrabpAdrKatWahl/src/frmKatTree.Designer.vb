<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKatTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'C1RibbonForm overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKatTree))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonTakeOk = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonNeueKategorie = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonNeueUnterkategorie = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLoescheKategorie = New System.Windows.Forms.ToolStripButton()
        Me.ÖffnenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SpeichernToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DruckenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AusschneidenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.KopierenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.EinfügenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.HilfeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSearch = New System.Windows.Forms.ToolStripButton()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonTakeOk, Me.ToolStripButtonClose, Me.ToolStripSeparator3, Me.ToolStripButtonNeueKategorie, Me.ToolStripButtonNeueUnterkategorie, Me.ToolStripButtonLoescheKategorie, Me.ÖffnenToolStripButton, Me.SpeichernToolStripButton, Me.DruckenToolStripButton, Me.toolStripSeparator6, Me.AusschneidenToolStripButton, Me.KopierenToolStripButton, Me.EinfügenToolStripButton, Me.toolStripSeparator7, Me.HilfeToolStripButton, Me.ToolStripSeparator1, Me.ToolStripButtonSearch})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(492, 54)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonTakeOk
        '
        Me.ToolStripButtonTakeOk.Image = CType(resources.GetObject("ToolStripButtonTakeOk.Image"), System.Drawing.Image)
        Me.ToolStripButtonTakeOk.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonTakeOk.Name = "ToolStripButtonTakeOk"
        Me.ToolStripButtonTakeOk.Size = New System.Drawing.Size(80, 51)
        Me.ToolStripButtonTakeOk.Text = "Übernehmen"
        Me.ToolStripButtonTakeOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonTakeOk.ToolTipText = "Übernehmen und Beenden"
        '
        'ToolStripButtonClose
        '
        Me.ToolStripButtonClose.Image = CType(resources.GetObject("ToolStripButtonClose.Image"), System.Drawing.Image)
        Me.ToolStripButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClose.Name = "ToolStripButtonClose"
        Me.ToolStripButtonClose.Size = New System.Drawing.Size(57, 51)
        Me.ToolStripButtonClose.Text = "Beenden"
        Me.ToolStripButtonClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonClose.ToolTipText = "Beenden"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 54)
        '
        'ToolStripButtonNeueKategorie
        '
        Me.ToolStripButtonNeueKategorie.Image = CType(resources.GetObject("ToolStripButtonNeueKategorie.Image"), System.Drawing.Image)
        Me.ToolStripButtonNeueKategorie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNeueKategorie.Name = "ToolStripButtonNeueKategorie"
        Me.ToolStripButtonNeueKategorie.Size = New System.Drawing.Size(92, 51)
        Me.ToolStripButtonNeueKategorie.Text = "Neue Kategorie"
        Me.ToolStripButtonNeueKategorie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonNeueKategorie.ToolTipText = "Neue Kategorie"
        '
        'ToolStripButtonNeueUnterkategorie
        '
        Me.ToolStripButtonNeueUnterkategorie.Image = CType(resources.GetObject("ToolStripButtonNeueUnterkategorie.Image"), System.Drawing.Image)
        Me.ToolStripButtonNeueUnterkategorie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNeueUnterkategorie.Name = "ToolStripButtonNeueUnterkategorie"
        Me.ToolStripButtonNeueUnterkategorie.Size = New System.Drawing.Size(120, 51)
        Me.ToolStripButtonNeueUnterkategorie.Text = "Neue Unterkategorie"
        Me.ToolStripButtonNeueUnterkategorie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonNeueUnterkategorie.ToolTipText = "Neue Unterkategorie"
        '
        'ToolStripButtonLoescheKategorie
        '
        Me.ToolStripButtonLoescheKategorie.Image = CType(resources.GetObject("ToolStripButtonLoescheKategorie.Image"), System.Drawing.Image)
        Me.ToolStripButtonLoescheKategorie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLoescheKategorie.Name = "ToolStripButtonLoescheKategorie"
        Me.ToolStripButtonLoescheKategorie.Size = New System.Drawing.Size(101, 51)
        Me.ToolStripButtonLoescheKategorie.Text = "Lösche Kategorie"
        Me.ToolStripButtonLoescheKategorie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonLoescheKategorie.ToolTipText = "Lösche Kategorie"
        '
        'ÖffnenToolStripButton
        '
        Me.ÖffnenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ÖffnenToolStripButton.Enabled = False
        Me.ÖffnenToolStripButton.Image = CType(resources.GetObject("ÖffnenToolStripButton.Image"), System.Drawing.Image)
        Me.ÖffnenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ÖffnenToolStripButton.Name = "ÖffnenToolStripButton"
        Me.ÖffnenToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.ÖffnenToolStripButton.Text = "Ö&ffnen"
        Me.ÖffnenToolStripButton.Visible = False
        '
        'SpeichernToolStripButton
        '
        Me.SpeichernToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SpeichernToolStripButton.Enabled = False
        Me.SpeichernToolStripButton.Image = CType(resources.GetObject("SpeichernToolStripButton.Image"), System.Drawing.Image)
        Me.SpeichernToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SpeichernToolStripButton.Name = "SpeichernToolStripButton"
        Me.SpeichernToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.SpeichernToolStripButton.Text = "&Speichern"
        Me.SpeichernToolStripButton.Visible = False
        '
        'DruckenToolStripButton
        '
        Me.DruckenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DruckenToolStripButton.Enabled = False
        Me.DruckenToolStripButton.Image = CType(resources.GetObject("DruckenToolStripButton.Image"), System.Drawing.Image)
        Me.DruckenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DruckenToolStripButton.Name = "DruckenToolStripButton"
        Me.DruckenToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.DruckenToolStripButton.Text = "&Drucken"
        Me.DruckenToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DruckenToolStripButton.Visible = False
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(6, 54)
        Me.toolStripSeparator6.Visible = False
        '
        'AusschneidenToolStripButton
        '
        Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AusschneidenToolStripButton.Enabled = False
        Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
        Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
        Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
        Me.AusschneidenToolStripButton.Visible = False
        '
        'KopierenToolStripButton
        '
        Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KopierenToolStripButton.Enabled = False
        Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
        Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
        Me.KopierenToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.KopierenToolStripButton.Text = "&Kopieren"
        Me.KopierenToolStripButton.Visible = False
        '
        'EinfügenToolStripButton
        '
        Me.EinfügenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EinfügenToolStripButton.Enabled = False
        Me.EinfügenToolStripButton.Image = CType(resources.GetObject("EinfügenToolStripButton.Image"), System.Drawing.Image)
        Me.EinfügenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EinfügenToolStripButton.Name = "EinfügenToolStripButton"
        Me.EinfügenToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.EinfügenToolStripButton.Text = "&Einfügen"
        Me.EinfügenToolStripButton.Visible = False
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 54)
        Me.toolStripSeparator7.Visible = False
        '
        'HilfeToolStripButton
        '
        Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HilfeToolStripButton.Enabled = False
        Me.HilfeToolStripButton.Image = CType(resources.GetObject("HilfeToolStripButton.Image"), System.Drawing.Image)
        Me.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
        Me.HilfeToolStripButton.Size = New System.Drawing.Size(36, 36)
        Me.HilfeToolStripButton.Text = "Hi&lfe"
        Me.HilfeToolStripButton.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'ToolStripButtonSearch
        '
        Me.ToolStripButtonSearch.Enabled = False
        Me.ToolStripButtonSearch.Image = CType(resources.GetObject("ToolStripButtonSearch.Image"), System.Drawing.Image)
        Me.ToolStripButtonSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearch.Name = "ToolStripButtonSearch"
        Me.ToolStripButtonSearch.Size = New System.Drawing.Size(50, 51)
        Me.ToolStripButtonSearch.Text = "Suchen"
        Me.ToolStripButtonSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonSearch.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 54)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(492, 415)
        Me.TreeView1.TabIndex = 8
        '
        'frmKatTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 469)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmKatTree"
        Me.Text = "Kategorienauswahl"
        Me.VisualStyleHolder = CType(7, C1.Win.C1Ribbon.VisualStyle)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButtonTakeOk As ToolStripButton
    Friend WithEvents ToolStripButtonClose As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripButtonNeueKategorie As ToolStripButton
    Friend WithEvents ToolStripButtonNeueUnterkategorie As ToolStripButton
    Friend WithEvents ToolStripButtonLoescheKategorie As ToolStripButton
    Friend WithEvents ÖffnenToolStripButton As ToolStripButton
    Friend WithEvents SpeichernToolStripButton As ToolStripButton
    Friend WithEvents DruckenToolStripButton As ToolStripButton
    Friend WithEvents toolStripSeparator6 As ToolStripSeparator
    Friend WithEvents AusschneidenToolStripButton As ToolStripButton
    Friend WithEvents KopierenToolStripButton As ToolStripButton
    Friend WithEvents EinfügenToolStripButton As ToolStripButton
    Friend WithEvents toolStripSeparator7 As ToolStripSeparator
    Friend WithEvents HilfeToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripButtonSearch As ToolStripButton
    Friend WithEvents TreeView1 As TreeView
End Class
