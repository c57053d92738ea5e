<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
    Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
    Me.NeuToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ÖffnenToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.SpeichernToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.DruckenToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.AusschneidenToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.KopierenToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.EinfügenToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
    Me.HilfeToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.TreeGruppen = New System.Windows.Forms.TreeView()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.ToolStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
    Me.ImageList1.Images.SetKeyName(0, "OpenFolder.png")
    Me.ImageList1.Images.SetKeyName(1, "ClosedFolder.png")
    Me.ImageList1.Images.SetKeyName(2, "FolderGesperrt.png")
    '
    'ToolStrip1
    '
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton2, Me.ToolStripButton1, Me.NeuToolStripButton, Me.ÖffnenToolStripButton, Me.SpeichernToolStripButton, Me.DruckenToolStripButton, Me.toolStripSeparator6, Me.AusschneidenToolStripButton, Me.KopierenToolStripButton, Me.EinfügenToolStripButton, Me.toolStripSeparator7, Me.HilfeToolStripButton})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(476, 25)
    Me.ToolStrip1.TabIndex = 2
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'ToolStripButton2
    '
    Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ToolStripButton2.Image = My.Resources.Resources.TB_OK_TAKE_CLOSE
    Me.ToolStripButton2.Name = "ToolStripButton2"
    Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
    Me.ToolStripButton2.Text = "ToolStripButton2"
    Me.ToolStripButton2.ToolTipText = "Übernehmen und Beenden"
    '
    'ToolStripButton1
    '
    Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
    Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.ToolStripButton1.Name = "ToolStripButton1"
    Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
    Me.ToolStripButton1.Text = "ToolStripButton1"
    Me.ToolStripButton1.ToolTipText = "Beenden"
    '
    'NeuToolStripButton
    '
    Me.NeuToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.NeuToolStripButton.Enabled = False
    Me.NeuToolStripButton.Image = CType(resources.GetObject("NeuToolStripButton.Image"), System.Drawing.Image)
    Me.NeuToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.NeuToolStripButton.Name = "NeuToolStripButton"
    Me.NeuToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.NeuToolStripButton.Text = "&Neu"
    '
    'ÖffnenToolStripButton
    '
    Me.ÖffnenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ÖffnenToolStripButton.Enabled = False
    Me.ÖffnenToolStripButton.Image = CType(resources.GetObject("ÖffnenToolStripButton.Image"), System.Drawing.Image)
    Me.ÖffnenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.ÖffnenToolStripButton.Name = "ÖffnenToolStripButton"
    Me.ÖffnenToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.ÖffnenToolStripButton.Text = "Ö&ffnen"
    '
    'SpeichernToolStripButton
    '
    Me.SpeichernToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.SpeichernToolStripButton.Enabled = False
    Me.SpeichernToolStripButton.Image = CType(resources.GetObject("SpeichernToolStripButton.Image"), System.Drawing.Image)
    Me.SpeichernToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.SpeichernToolStripButton.Name = "SpeichernToolStripButton"
    Me.SpeichernToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.SpeichernToolStripButton.Text = "&Speichern"
    '
    'DruckenToolStripButton
    '
    Me.DruckenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.DruckenToolStripButton.Enabled = False
    Me.DruckenToolStripButton.Image = CType(resources.GetObject("DruckenToolStripButton.Image"), System.Drawing.Image)
    Me.DruckenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.DruckenToolStripButton.Name = "DruckenToolStripButton"
    Me.DruckenToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.DruckenToolStripButton.Text = "&Drucken"
    '
    'toolStripSeparator6
    '
    Me.toolStripSeparator6.Name = "toolStripSeparator6"
    Me.toolStripSeparator6.Size = New System.Drawing.Size(6, 25)
    '
    'AusschneidenToolStripButton
    '
    Me.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.AusschneidenToolStripButton.Enabled = False
    Me.AusschneidenToolStripButton.Image = CType(resources.GetObject("AusschneidenToolStripButton.Image"), System.Drawing.Image)
    Me.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton"
    Me.AusschneidenToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.AusschneidenToolStripButton.Text = "&Ausschneiden"
    '
    'KopierenToolStripButton
    '
    Me.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.KopierenToolStripButton.Enabled = False
    Me.KopierenToolStripButton.Image = CType(resources.GetObject("KopierenToolStripButton.Image"), System.Drawing.Image)
    Me.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.KopierenToolStripButton.Name = "KopierenToolStripButton"
    Me.KopierenToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.KopierenToolStripButton.Text = "&Kopieren"
    '
    'EinfügenToolStripButton
    '
    Me.EinfügenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.EinfügenToolStripButton.Enabled = False
    Me.EinfügenToolStripButton.Image = CType(resources.GetObject("EinfügenToolStripButton.Image"), System.Drawing.Image)
    Me.EinfügenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.EinfügenToolStripButton.Name = "EinfügenToolStripButton"
    Me.EinfügenToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.EinfügenToolStripButton.Text = "&Einfügen"
    '
    'toolStripSeparator7
    '
    Me.toolStripSeparator7.Name = "toolStripSeparator7"
    Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 25)
    '
    'HilfeToolStripButton
    '
    Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HilfeToolStripButton.Enabled = False
    Me.HilfeToolStripButton.Image = CType(resources.GetObject("HilfeToolStripButton.Image"), System.Drawing.Image)
    Me.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
    Me.HilfeToolStripButton.Size = New System.Drawing.Size(23, 22)
    Me.HilfeToolStripButton.Text = "Hi&lfe"
    '
    'TreeGruppen
    '
    Me.TreeGruppen.ImageIndex = 0
    Me.TreeGruppen.ImageList = Me.ImageList1
    Me.TreeGruppen.Location = New System.Drawing.Point(0, 28)
    Me.TreeGruppen.Name = "TreeGruppen"
    Me.TreeGruppen.SelectedImageIndex = 0
    Me.TreeGruppen.Size = New System.Drawing.Size(456, 611)
    Me.TreeGruppen.TabIndex = 3
    '
    'cmdCancel
    '
    Me.cmdCancel.Location = New System.Drawing.Point(367, 653)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
    Me.cmdCancel.TabIndex = 4
    Me.cmdCancel.Text = "&Abbrechen"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'cmdOK
    '
    Me.cmdOK.Location = New System.Drawing.Point(272, 653)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.Size = New System.Drawing.Size(89, 24)
    Me.cmdOK.TabIndex = 5
    Me.cmdOK.Text = "&OK"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(476, 682)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.TreeGruppen)
    Me.Controls.Add(Me.ToolStrip1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(230, 150)
    Me.Name = "frmMain"
    Me.Text = "Auswahl Struktur"
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TreeGruppen As System.Windows.Forms.TreeView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents NeuToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ÖffnenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SpeichernToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DruckenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AusschneidenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents KopierenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EinfügenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HilfeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
End Class
