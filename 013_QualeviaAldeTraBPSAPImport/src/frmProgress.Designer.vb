<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Me.PgBar = New System.Windows.Forms.ProgressBar()
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'PgBar
        '
        Me.PgBar.Location = New System.Drawing.Point(12, 148)
        Me.PgBar.Name = "PgBar"
        Me.PgBar.Size = New System.Drawing.Size(268, 20)
        Me.PgBar.TabIndex = 0
        '
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.SystemColors.Control
        Me.txtInfo.Location = New System.Drawing.Point(12, 29)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.Size = New System.Drawing.Size(268, 100)
        Me.txtInfo.TabIndex = 1
        Me.txtInfo.Text = "blblbllaa"
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 183)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.PgBar)
        Me.Name = "frmProgress"
        Me.Text = "PSP Elemente einlesen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
End Class
