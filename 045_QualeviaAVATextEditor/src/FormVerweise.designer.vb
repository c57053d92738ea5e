<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVerweise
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVerweise))
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.FlexAuswahl = New Qualevia.AldeTra.Allgemein.SolteVik.SolteVik
        Me.ButtonAuswahl = New System.Windows.Forms.Button
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(376, 144)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 26)
        Me.ButtonCancel.TabIndex = 17
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(272, 144)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(86, 26)
        Me.ButtonOk.TabIndex = 16
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'FlexAuswahl
        '
        Me.FlexAuswahl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlexAuswahl.SolteVikconfigDB = Nothing
        Me.FlexAuswahl.SolteViksaveProfileChanges = True
        Me.FlexAuswahl.ColumnInfo = "10,1,0,0,0,85,Columns:0{Width:19;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexAuswahl.ExtendLastCol = True
        Me.FlexAuswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FlexAuswahl.Location = New System.Drawing.Point(12, 12)
        Me.FlexAuswahl.Name = "FlexAuswahl"
        Me.FlexAuswahl.Rows.DefaultSize = 19
        Me.FlexAuswahl.ShowCursor = True
        Me.FlexAuswahl.Size = New System.Drawing.Size(449, 126)
        Me.FlexAuswahl.StyleInfo = resources.GetString("FlexAuswahl.StyleInfo")
        Me.FlexAuswahl.TabIndex = 18
        '
        'ButtonAuswahl
        '
        Me.ButtonAuswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAuswahl.Location = New System.Drawing.Point(12, 144)
        Me.ButtonAuswahl.Name = "ButtonAuswahl"
        Me.ButtonAuswahl.Size = New System.Drawing.Size(86, 26)
        Me.ButtonAuswahl.TabIndex = 19
        Me.ButtonAuswahl.Text = "Auswählen"
        Me.ButtonAuswahl.UseVisualStyleBackColor = True
        '
        'FormVerweise
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(473, 182)
        Me.Controls.Add(Me.ButtonAuswahl)
        Me.Controls.Add(Me.FlexAuswahl)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Name = "FormVerweise"
        Me.ShowIcon = False
        Me.Text = "Datenfeldverweise verwalten"
        CType(Me.FlexAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents FlexAuswahl As Qualevia.AldeTra.Allgemein.SolteVik.SolteVik
    Friend WithEvents ButtonAuswahl As System.Windows.Forms.Button
End Class
