<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmProgress
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblBitteWarten = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblBitteWarten
        '
        Me.lblBitteWarten.AutoSize = True
        Me.lblBitteWarten.BackColor = System.Drawing.Color.White
        Me.lblBitteWarten.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBitteWarten.Location = New System.Drawing.Point(72, 28)
        Me.lblBitteWarten.Name = "lblBitteWarten"
        Me.lblBitteWarten.Size = New System.Drawing.Size(320, 13)
        Me.lblBitteWarten.TabIndex = 3
        Me.lblBitteWarten.Text = "Bitte warten Sie. Es werden die Kostengruppen erstellt."
        Me.lblBitteWarten.UseWaitCursor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(28, 17)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(408, 34)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.UseWaitCursor = True
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 69)
        Me.Controls.Add(Me.lblBitteWarten)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Name = "frmProgress"
        Me.Text = "Erstelle KGs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBitteWarten As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

End Class
