<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdressManager
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnKategorien = New System.Windows.Forms.ToolStripButton()
        Me.btnUebernehmen = New System.Windows.Forms.ToolStripButton()
        Me.lblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FilterTree1 = New Qualevia.AldeTra.AdressManager.Components.AdrFilt.FilterTree()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dgvAdressen = New System.Windows.Forms.DataGridView()
        Me.KatView1 = New Qualevia.AldeTra.AdressManager.Components.KatView.KatView()
        Me.ToolStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvAdressen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnKategorien, Me.btnUebernehmen, Me.lblFilter})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btnKategorien
        '
        Me.btnKategorien.Name = "btnKategorien"
        Me.btnKategorien.Text = ModAllgTranNet.Trt("Kategorien") & "..."
        '
        'btnUebernehmen
        '
        Me.btnUebernehmen.Name = "btnUebernehmen"
        Me.btnUebernehmen.Text = ModAllgTranNet.Trt("Übernehmen")
        Me.btnUebernehmen.Visible = False
        '
        'lblFilter
        '
        Me.lblFilter.Name = "lblFilter"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.FilterTree1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(984, 536)
        Me.SplitContainer1.SplitterDistance = 280
        '
        'FilterTree1
        '
        Me.FilterTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilterTree1.Name = "FilterTree1"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvAdressen)
        Me.SplitContainer2.Panel2.Controls.Add(Me.KatView1)
        Me.SplitContainer2.Size = New System.Drawing.Size(700, 536)
        Me.SplitContainer2.SplitterDistance = 460
        '
        'dgvAdressen
        '
        Me.dgvAdressen.AllowUserToAddRows = False
        Me.dgvAdressen.AllowUserToDeleteRows = False
        Me.dgvAdressen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAdressen.MultiSelect = True
        Me.dgvAdressen.Name = "dgvAdressen"
        Me.dgvAdressen.ReadOnly = True
        Me.dgvAdressen.RowHeadersVisible = False
        Me.dgvAdressen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'KatView1
        '
        Me.KatView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KatView1.Name = "KatView1"
        '
        'frmAdressManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmAdressManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AdressManager"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvAdressen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnKategorien As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUebernehmen As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents FilterTree1 As Qualevia.AldeTra.AdressManager.Components.AdrFilt.FilterTree
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvAdressen As System.Windows.Forms.DataGridView
    Friend WithEvents KatView1 As Qualevia.AldeTra.AdressManager.Components.KatView.KatView
End Class
