<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLookLog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLookLog))
        Me.FlexLogg = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        CType(Me.FlexLogg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlexLogg
        '
        Me.FlexLogg.BackColorAlternate = System.Drawing.SystemColors.Info
        Me.FlexLogg.Cols = 0
        Me.FlexLogg.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.FlexLogg.ExtendLastCol = True
        Me.FlexLogg.FixedCols = 0
        Me.FlexLogg.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.FlexLogg.Location = New System.Drawing.Point(12, 12)
        Me.FlexLogg.Name = "FlexLogg"
        Me.FlexLogg.NodeClosedPicture = Nothing
        Me.FlexLogg.NodeOpenPicture = Nothing
        Me.FlexLogg.OutlineCol = -1
        Me.FlexLogg.Rows = 1
        Me.FlexLogg.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        Me.FlexLogg.Size = New System.Drawing.Size(763, 361)
        Me.FlexLogg.StyleInfo = resources.GetString("FlexLogg.StyleInfo")
        Me.FlexLogg.TabIndex = 0
        Me.FlexLogg.TreeColor = System.Drawing.Color.DarkGray
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(523, 388)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(123, 25)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "&Löschen"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(652, 388)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(123, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Beenden"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmLookLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(787, 435)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.FlexLogg)
        Me.Name = "frmLookLog"
        Me.Text = "AVA-PSP-Protokoll"
        CType(Me.FlexLogg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlexLogg As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
