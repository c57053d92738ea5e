<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigDlg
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigDlg))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPageLayout = New System.Windows.Forms.TabPage
        Me.GroupBoxAuswahl = New System.Windows.Forms.GroupBox
        Me.fgAuswahl = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBoxVorschau = New System.Windows.Forms.GroupBox
        Me.fgVorschau = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TabPageEinstellungDatenFelder = New System.Windows.Forms.TabPage
        Me.fgDatenfelder = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBoxProfiles = New System.Windows.Forms.GroupBox
        Me.ButtonDeleteProfile = New System.Windows.Forms.Button
        Me.ButtonSaveProfile = New System.Windows.Forms.Button
        Me.CBprofile = New System.Windows.Forms.ComboBox
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPageLayout.SuspendLayout()
        Me.GroupBoxAuswahl.SuspendLayout()
        CType(Me.fgAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxVorschau.SuspendLayout()
        CType(Me.fgVorschau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEinstellungDatenFelder.SuspendLayout()
        CType(Me.fgDatenfelder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxProfiles.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageLayout)
        Me.TabControl1.Controls.Add(Me.TabPageEinstellungDatenFelder)
        Me.TabControl1.Location = New System.Drawing.Point(12, 65)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 530)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageLayout
        '
        Me.TabPageLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageLayout.Controls.Add(Me.GroupBoxAuswahl)
        Me.TabPageLayout.Controls.Add(Me.GroupBoxVorschau)
        Me.TabPageLayout.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLayout.Name = "TabPageLayout"
        Me.TabPageLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLayout.Size = New System.Drawing.Size(528, 504)
        Me.TabPageLayout.TabIndex = 0
        Me.TabPageLayout.Text = "Einstellungen Layout"
        '
        'GroupBoxAuswahl
        '
        Me.GroupBoxAuswahl.Controls.Add(Me.fgAuswahl)
        Me.GroupBoxAuswahl.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxAuswahl.Name = "GroupBoxAuswahl"
        Me.GroupBoxAuswahl.Size = New System.Drawing.Size(516, 385)
        Me.GroupBoxAuswahl.TabIndex = 3
        Me.GroupBoxAuswahl.TabStop = False
        '
        'fgAuswahl
        '
        Me.fgAuswahl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgAuswahl.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgAuswahl.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgAuswahl.ColumnInfo = "3,0,0,0,0,85,Columns:0{Width:222;AllowSorting:False;Caption:""Einstellung"";AllowD" & _
            "ragging:False;AllowResizing:False;AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:157;Caption:""Wert"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgAuswahl.ExtendLastCol = True
        Me.fgAuswahl.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgAuswahl.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.fgAuswahl.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.fgAuswahl.Location = New System.Drawing.Point(6, 19)
        Me.fgAuswahl.Name = "fgAuswahl"
        Me.fgAuswahl.Rows.Count = 1
        Me.fgAuswahl.Rows.DefaultSize = 17
        Me.fgAuswahl.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.fgAuswahl.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Empty
        Me.fgAuswahl.Size = New System.Drawing.Size(504, 360)
        Me.fgAuswahl.StyleInfo = resources.GetString("fgAuswahl.StyleInfo")
        Me.fgAuswahl.TabIndex = 1
        '
        'GroupBoxVorschau
        '
        Me.GroupBoxVorschau.Controls.Add(Me.fgVorschau)
        Me.GroupBoxVorschau.Location = New System.Drawing.Point(6, 397)
        Me.GroupBoxVorschau.Name = "GroupBoxVorschau"
        Me.GroupBoxVorschau.Size = New System.Drawing.Size(516, 101)
        Me.GroupBoxVorschau.TabIndex = 0
        Me.GroupBoxVorschau.TabStop = False
        Me.GroupBoxVorschau.Text = "Einstellungsvorschau"
        '
        'fgVorschau
        '
        Me.fgVorschau.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgVorschau.AllowEditing = False
        Me.fgVorschau.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgVorschau.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgVorschau.ColumnInfo = resources.GetString("fgVorschau.ColumnInfo")
        Me.fgVorschau.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgVorschau.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fgVorschau.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.fgVorschau.Location = New System.Drawing.Point(6, 19)
        Me.fgVorschau.Name = "fgVorschau"
        Me.fgVorschau.Rows.Count = 4
        Me.fgVorschau.Rows.DefaultSize = 17
        Me.fgVorschau.Size = New System.Drawing.Size(504, 80)
        Me.fgVorschau.TabIndex = 0
        '
        'TabPageEinstellungDatenFelder
        '
        Me.TabPageEinstellungDatenFelder.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageEinstellungDatenFelder.Controls.Add(Me.fgDatenfelder)
        Me.TabPageEinstellungDatenFelder.Location = New System.Drawing.Point(4, 22)
        Me.TabPageEinstellungDatenFelder.Name = "TabPageEinstellungDatenFelder"
        Me.TabPageEinstellungDatenFelder.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageEinstellungDatenFelder.Size = New System.Drawing.Size(528, 504)
        Me.TabPageEinstellungDatenFelder.TabIndex = 1
        Me.TabPageEinstellungDatenFelder.Text = "Einstellungen Datenfelder"
        '
        'fgDatenfelder
        '
        Me.fgDatenfelder.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgDatenfelder.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgDatenfelder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fgDatenfelder.ColumnInfo = resources.GetString("fgDatenfelder.ColumnInfo")
        Me.fgDatenfelder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fgDatenfelder.Location = New System.Drawing.Point(6, 6)
        Me.fgDatenfelder.Name = "fgDatenfelder"
        Me.fgDatenfelder.Rows.Count = 1
        Me.fgDatenfelder.Rows.DefaultSize = 17
        Me.fgDatenfelder.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.fgDatenfelder.Size = New System.Drawing.Size(516, 492)
        Me.fgDatenfelder.TabIndex = 0
        '
        'GroupBoxProfiles
        '
        Me.GroupBoxProfiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxProfiles.Controls.Add(Me.ButtonDeleteProfile)
        Me.GroupBoxProfiles.Controls.Add(Me.ButtonSaveProfile)
        Me.GroupBoxProfiles.Controls.Add(Me.CBprofile)
        Me.GroupBoxProfiles.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxProfiles.Name = "GroupBoxProfiles"
        Me.GroupBoxProfiles.Size = New System.Drawing.Size(536, 47)
        Me.GroupBoxProfiles.TabIndex = 2
        Me.GroupBoxProfiles.TabStop = False
        Me.GroupBoxProfiles.Text = "Profile"
        '
        'ButtonDeleteProfile
        '
        Me.ButtonDeleteProfile.Image = My.Resources.Resources.delete_16x
        Me.ButtonDeleteProfile.Location = New System.Drawing.Point(266, 19)
        Me.ButtonDeleteProfile.Name = "ButtonDeleteProfile"
        Me.ButtonDeleteProfile.Size = New System.Drawing.Size(21, 21)
        Me.ButtonDeleteProfile.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ButtonDeleteProfile, "Löscht das aktuelle Schema")
        Me.ButtonDeleteProfile.UseVisualStyleBackColor = True
        '
        'ButtonSaveProfile
        '
        Me.ButtonSaveProfile.Image = My.Resources.Resources.saveHS
        Me.ButtonSaveProfile.Location = New System.Drawing.Point(239, 19)
        Me.ButtonSaveProfile.Name = "ButtonSaveProfile"
        Me.ButtonSaveProfile.Size = New System.Drawing.Size(21, 21)
        Me.ButtonSaveProfile.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ButtonSaveProfile, "Speichert das aktuelle Schema")
        Me.ButtonSaveProfile.UseVisualStyleBackColor = True
        '
        'CBprofile
        '
        Me.CBprofile.FormattingEnabled = True
        Me.CBprofile.Location = New System.Drawing.Point(6, 19)
        Me.CBprofile.Name = "CBprofile"
        Me.CBprofile.Size = New System.Drawing.Size(227, 21)
        Me.CBprofile.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.CBprofile, "Neuen Schema-Namen vergeben oder vorhandes Schema auswählen/ändern")
        '
        'ButtonApply
        '
        Me.ButtonApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonApply.Location = New System.Drawing.Point(314, 601)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(114, 24)
        Me.ButtonApply.TabIndex = 1
        Me.ButtonApply.Text = "Übernehmen"
        Me.ButtonApply.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(434, 601)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(114, 24)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'frmConfigDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 637)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBoxProfiles)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigDlg"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Einstellungen für Tabelle"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageLayout.ResumeLayout(False)
        Me.GroupBoxAuswahl.ResumeLayout(False)
        CType(Me.fgAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxVorschau.ResumeLayout(False)
        CType(Me.fgVorschau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageEinstellungDatenFelder.ResumeLayout(False)
        CType(Me.fgDatenfelder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxProfiles.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageLayout As System.Windows.Forms.TabPage
    Friend WithEvents TabPageEinstellungDatenFelder As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxVorschau As System.Windows.Forms.GroupBox
    Friend WithEvents fgVorschau As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgAuswahl As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBoxProfiles As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents fgDatenfelder As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBoxAuswahl As System.Windows.Forms.GroupBox
    Friend WithEvents CBprofile As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonDeleteProfile As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveProfile As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
