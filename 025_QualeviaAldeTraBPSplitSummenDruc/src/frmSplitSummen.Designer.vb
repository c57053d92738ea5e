<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplitSummen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplitSummen))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.C1Flex = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdEnde = New System.Windows.Forms.Button()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.C1Flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.C1Flex)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdEnde)
        Me.SplitContainer1.Size = New System.Drawing.Size(860, 533)
        Me.SplitContainer1.SplitterDistance = 482
        Me.SplitContainer1.TabIndex = 0
        '
        'C1Flex
        '
        Me.C1Flex.BackColorAlternate = System.Drawing.Color.PapayaWhip
        Me.C1Flex.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1Flex.ExtendLastCol = True
        Me.C1Flex.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1Flex.Location = New System.Drawing.Point(0, 0)
        Me.C1Flex.Name = "C1Flex"
        Me.C1Flex.NodeClosedPicture = Nothing
        Me.C1Flex.NodeOpenPicture = Nothing
        Me.C1Flex.OutlineCol = -1
        Me.C1Flex.Size = New System.Drawing.Size(857, 479)
        Me.C1Flex.StyleInfo = resources.GetString("C1Flex.StyleInfo")
        Me.C1Flex.TabIndex = 0
        Me.C1Flex.TreeColor = System.Drawing.Color.DarkGray
        '
        'cmdEnde
        '
        Me.cmdEnde.Location = New System.Drawing.Point(722, 3)
        Me.cmdEnde.Name = "cmdEnde"
        Me.cmdEnde.Size = New System.Drawing.Size(126, 32)
        Me.cmdEnde.TabIndex = 1
        Me.cmdEnde.Text = "&Beenden"
        Me.cmdEnde.UseVisualStyleBackColor = True
        '
        'frmSplitSummen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 533)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmSplitSummen"
        Me.Text = "Massensplit Summen"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.C1Flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents cmdEnde As Button
    Friend WithEvents C1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
End Class
