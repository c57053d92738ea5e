Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TfrmGUI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TfrmGUI))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelItemCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelLoading = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBarLoading = New System.Windows.Forms.ToolStripProgressBar()
        Me.WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelItemCount, Me.ToolStripStatusLabelLoading, Me.ToolStripProgressBarLoading})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 526)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(945, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelItemCount
        '
        Me.ToolStripStatusLabelItemCount.Name = "ToolStripStatusLabelItemCount"
        Me.ToolStripStatusLabelItemCount.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabelLoading
        '
        Me.ToolStripStatusLabelLoading.Name = "ToolStripStatusLabelLoading"
        Me.ToolStripStatusLabelLoading.Size = New System.Drawing.Size(828, 17)
        Me.ToolStripStatusLabelLoading.Spring = True
        '
        'ToolStripProgressBarLoading
        '
        Me.ToolStripProgressBarLoading.Name = "ToolStripProgressBarLoading"
        Me.ToolStripProgressBarLoading.Size = New System.Drawing.Size(100, 16)
        '
        'WebView21
        '
        Me.WebView21.AllowExternalDrop = True
        Me.WebView21.CreationProperties = Nothing
        Me.WebView21.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebView21.Location = New System.Drawing.Point(0, 0)
        Me.WebView21.Name = "WebView21"
        Me.WebView21.Size = New System.Drawing.Size(945, 526)
        Me.WebView21.TabIndex = 1
        Me.WebView21.ZoomFactor = 1.0R
        '
        'TfrmGUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(945, 548)
        Me.Controls.Add(Me.WebView21)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TfrmGUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DBD-BIM Online"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabelLoading As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBarLoading As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabelItemCount As ToolStripStatusLabel
    Friend WithEvents WebView21 As WebView2
End Class
