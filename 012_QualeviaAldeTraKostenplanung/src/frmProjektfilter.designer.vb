<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjektfilter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProjektfilter))
        Me.btnOkKeinProjektfilter = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.cmbProFilter = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnStrukturwahl = New System.Windows.Forms.Button()
        Me.lblStrukturAuswahl = New System.Windows.Forms.Label()
        Me.lblStrukturfilter = New System.Windows.Forms.Label()
        Me.chkAbgeschlosseneProsAusbleneden = New System.Windows.Forms.CheckBox()
        Me.btnFilterlisteLeeren = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOkKeinProjektfilter
        '
        Me.btnOkKeinProjektfilter.Location = New System.Drawing.Point(15, 19)
        Me.btnOkKeinProjektfilter.Name = "btnOkKeinProjektfilter"
        Me.btnOkKeinProjektfilter.Size = New System.Drawing.Size(156, 25)
        Me.btnOkKeinProjektfilter.TabIndex = 0
        Me.btnOkKeinProjektfilter.Text = "--- Kein Projektfilter ---"
        Me.btnOkKeinProjektfilter.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(299, 19)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 25)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.Location = New System.Drawing.Point(387, 19)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(82, 25)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "&Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'cmbProFilter
        '
        Me.cmbProFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.cmbProFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbProFilter.FormattingEnabled = True
        Me.cmbProFilter.ItemHeight = 13
        Me.cmbProFilter.Location = New System.Drawing.Point(251, 19)
        Me.cmbProFilter.Name = "cmbProFilter"
        Me.cmbProFilter.Size = New System.Drawing.Size(176, 21)
        Me.cmbProFilter.TabIndex = 11
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnStrukturwahl)
        Me.GroupBox1.Controls.Add(Me.lblStrukturAuswahl)
        Me.GroupBox1.Controls.Add(Me.lblStrukturfilter)
        Me.GroupBox1.Controls.Add(Me.chkAbgeschlosseneProsAusbleneden)
        Me.GroupBox1.Controls.Add(Me.btnFilterlisteLeeren)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbProFilter)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(485, 108)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        '
        'btnStrukturwahl
        '
        Me.btnStrukturwahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStrukturwahl.Image = CType(resources.GetObject("btnStrukturwahl.Image"), System.Drawing.Image)
        Me.btnStrukturwahl.Location = New System.Drawing.Point(433, 72)
        Me.btnStrukturwahl.Name = "btnStrukturwahl"
        Me.btnStrukturwahl.Size = New System.Drawing.Size(25, 25)
        Me.btnStrukturwahl.TabIndex = 17
        Me.btnStrukturwahl.UseVisualStyleBackColor = True
        '
        'lblStrukturAuswahl
        '
        Me.lblStrukturAuswahl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lblStrukturAuswahl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStrukturAuswahl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStrukturAuswahl.Location = New System.Drawing.Point(251, 72)
        Me.lblStrukturAuswahl.Name = "lblStrukturAuswahl"
        Me.lblStrukturAuswahl.Size = New System.Drawing.Size(176, 25)
        Me.lblStrukturAuswahl.TabIndex = 16
        Me.lblStrukturAuswahl.Text = "--- kein Strukturfilter ---"
        Me.lblStrukturAuswahl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStrukturfilter
        '
        Me.lblStrukturfilter.AutoSize = True
        Me.lblStrukturfilter.Location = New System.Drawing.Point(155, 80)
        Me.lblStrukturfilter.Name = "lblStrukturfilter"
        Me.lblStrukturfilter.Size = New System.Drawing.Size(66, 13)
        Me.lblStrukturfilter.TabIndex = 15
        Me.lblStrukturfilter.Text = "Strukturfilter:"
        '
        'chkAbgeschlosseneProsAusbleneden
        '
        Me.chkAbgeschlosseneProsAusbleneden.AutoSize = True
        Me.chkAbgeschlosseneProsAusbleneden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAbgeschlosseneProsAusbleneden.Location = New System.Drawing.Point(17, 50)
        Me.chkAbgeschlosseneProsAusbleneden.Name = "chkAbgeschlosseneProsAusbleneden"
        Me.chkAbgeschlosseneProsAusbleneden.Size = New System.Drawing.Size(201, 17)
        Me.chkAbgeschlosseneProsAusbleneden.TabIndex = 14
        Me.chkAbgeschlosseneProsAusbleneden.Text = "Abgeschlossene Projekte ausblenden"
        Me.chkAbgeschlosseneProsAusbleneden.UseVisualStyleBackColor = True
        '
        'btnFilterlisteLeeren
        '
        Me.btnFilterlisteLeeren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFilterlisteLeeren.Image = CType(resources.GetObject("btnFilterlisteLeeren.Image"), System.Drawing.Image)
        Me.btnFilterlisteLeeren.Location = New System.Drawing.Point(433, 16)
        Me.btnFilterlisteLeeren.Name = "btnFilterlisteLeeren"
        Me.btnFilterlisteLeeren.Size = New System.Drawing.Size(25, 25)
        Me.btnFilterlisteLeeren.TabIndex = 13
        Me.btnFilterlisteLeeren.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Teil-Projektnummer als Filter eingeben"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnOkKeinProjektfilter)
        Me.GroupBox2.Controls.Add(Me.btnAbbruch)
        Me.GroupBox2.Controls.Add(Me.btnOk)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 126)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(483, 61)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        '
        'frmProjektfilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 192)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1000, 231)
        Me.MinimumSize = New System.Drawing.Size(524, 231)
        Me.Name = "frmProjektfilter"
        Me.Text = "Projektanzeige filtern"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOkKeinProjektfilter As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnAbbruch As Button
    Friend WithEvents cmbProFilter As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnFilterlisteLeeren As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents btnStrukturwahl As Button
    Friend WithEvents lblStrukturAuswahl As Label
    Friend WithEvents lblStrukturfilter As Label
    Friend WithEvents chkAbgeschlosseneProsAusbleneden As CheckBox
End Class
