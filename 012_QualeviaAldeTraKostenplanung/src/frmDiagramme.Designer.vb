<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),
 Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")>
Partial Class frmDiagramme
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiagramme))
        Me.grbEbene = New System.Windows.Forms.GroupBox()
        Me.chkKumuliertUeberLoseBzwBTs = New System.Windows.Forms.CheckBox()
        Me.btnPosEle = New System.Windows.Forms.Button()
        Me.txtPosEle = New System.Windows.Forms.TextBox()
        Me.rabPosEle = New System.Windows.Forms.RadioButton()
        Me.cboKGLB = New System.Windows.Forms.ComboBox()
        Me.btnKGLB = New System.Windows.Forms.Button()
        Me.txtKGLB = New System.Windows.Forms.TextBox()
        Me.rabKGLB = New System.Windows.Forms.RadioButton()
        Me.btnBT = New System.Windows.Forms.Button()
        Me.txtBT = New System.Windows.Forms.TextBox()
        Me.rabBT = New System.Windows.Forms.RadioButton()
        Me.btnLos = New System.Windows.Forms.Button()
        Me.txtLos = New System.Windows.Forms.TextBox()
        Me.rabLos = New System.Windows.Forms.RadioButton()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.grbEbene.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbEbene
        '
        Me.grbEbene.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grbEbene.Controls.Add(Me.chkKumuliertUeberLoseBzwBTs)
        Me.grbEbene.Controls.Add(Me.btnPosEle)
        Me.grbEbene.Controls.Add(Me.txtPosEle)
        Me.grbEbene.Controls.Add(Me.rabPosEle)
        Me.grbEbene.Controls.Add(Me.cboKGLB)
        Me.grbEbene.Controls.Add(Me.btnKGLB)
        Me.grbEbene.Controls.Add(Me.txtKGLB)
        Me.grbEbene.Controls.Add(Me.rabKGLB)
        Me.grbEbene.Controls.Add(Me.btnBT)
        Me.grbEbene.Controls.Add(Me.txtBT)
        Me.grbEbene.Controls.Add(Me.rabBT)
        Me.grbEbene.Controls.Add(Me.btnLos)
        Me.grbEbene.Controls.Add(Me.txtLos)
        Me.grbEbene.Controls.Add(Me.rabLos)
        Me.grbEbene.Location = New System.Drawing.Point(10, 14)
        Me.grbEbene.Name = "grbEbene"
        Me.grbEbene.Size = New System.Drawing.Size(456, 220)
        Me.grbEbene.TabIndex = 0
        Me.grbEbene.TabStop = False
        Me.grbEbene.Text = "Hierarchieebene"
        '
        'chkKumuliertUeberLoseBzwBTs
        '
        Me.chkKumuliertUeberLoseBzwBTs.AutoSize = True
        Me.chkKumuliertUeberLoseBzwBTs.Location = New System.Drawing.Point(129, 145)
        Me.chkKumuliertUeberLoseBzwBTs.Name = "chkKumuliertUeberLoseBzwBTs"
        Me.chkKumuliertUeberLoseBzwBTs.Size = New System.Drawing.Size(193, 17)
        Me.chkKumuliertUeberLoseBzwBTs.TabIndex = 13
        Me.chkKumuliertUeberLoseBzwBTs.Text = "Kummuliert über Lose bzw. Bauteile"
        Me.chkKumuliertUeberLoseBzwBTs.UseVisualStyleBackColor = True
        Me.chkKumuliertUeberLoseBzwBTs.Visible = False
        '
        'btnPosEle
        '
        Me.btnPosEle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPosEle.Location = New System.Drawing.Point(414, 174)
        Me.btnPosEle.Name = "btnPosEle"
        Me.btnPosEle.Size = New System.Drawing.Size(28, 20)
        Me.btnPosEle.TabIndex = 12
        Me.btnPosEle.Text = "..."
        Me.btnPosEle.UseVisualStyleBackColor = True
        Me.btnPosEle.Visible = False
        '
        'txtPosEle
        '
        Me.txtPosEle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtPosEle.Enabled = False
        Me.txtPosEle.Location = New System.Drawing.Point(127, 175)
        Me.txtPosEle.Name = "txtPosEle"
        Me.txtPosEle.Size = New System.Drawing.Size(281, 20)
        Me.txtPosEle.TabIndex = 11
        Me.txtPosEle.Visible = False
        '
        'rabPosEle
        '
        Me.rabPosEle.AutoSize = True
        Me.rabPosEle.Location = New System.Drawing.Point(23, 175)
        Me.rabPosEle.Name = "rabPosEle"
        Me.rabPosEle.Size = New System.Drawing.Size(97, 17)
        Me.rabPosEle.TabIndex = 10
        Me.rabPosEle.TabStop = True
        Me.rabPosEle.Text = "Positionsebene"
        Me.rabPosEle.UseVisualStyleBackColor = True
        '
        'cboKGLB
        '
        Me.cboKGLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cboKGLB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKGLB.FormattingEnabled = True
        Me.cboKGLB.Location = New System.Drawing.Point(127, 91)
        Me.cboKGLB.Name = "cboKGLB"
        Me.cboKGLB.Size = New System.Drawing.Size(281, 21)
        Me.cboKGLB.TabIndex = 9
        '
        'btnKGLB
        '
        Me.btnKGLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnKGLB.Location = New System.Drawing.Point(414, 117)
        Me.btnKGLB.Name = "btnKGLB"
        Me.btnKGLB.Size = New System.Drawing.Size(28, 20)
        Me.btnKGLB.TabIndex = 8
        Me.btnKGLB.Text = "..."
        Me.btnKGLB.UseVisualStyleBackColor = True
        '
        'txtKGLB
        '
        Me.txtKGLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtKGLB.Enabled = False
        Me.txtKGLB.Location = New System.Drawing.Point(127, 118)
        Me.txtKGLB.Name = "txtKGLB"
        Me.txtKGLB.Size = New System.Drawing.Size(281, 20)
        Me.txtKGLB.TabIndex = 7
        '
        'rabKGLB
        '
        Me.rabKGLB.AutoSize = True
        Me.rabKGLB.Location = New System.Drawing.Point(23, 91)
        Me.rabKGLB.Name = "rabKGLB"
        Me.rabKGLB.Size = New System.Drawing.Size(95, 17)
        Me.rabKGLB.TabIndex = 6
        Me.rabKGLB.TabStop = True
        Me.rabKGLB.Text = "KG-/LB-Ebene"
        Me.rabKGLB.UseVisualStyleBackColor = True
        '
        'btnBT
        '
        Me.btnBT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBT.Location = New System.Drawing.Point(414, 57)
        Me.btnBT.Name = "btnBT"
        Me.btnBT.Size = New System.Drawing.Size(28, 20)
        Me.btnBT.TabIndex = 5
        Me.btnBT.Text = "..."
        Me.btnBT.UseVisualStyleBackColor = True
        '
        'txtBT
        '
        Me.txtBT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtBT.Enabled = False
        Me.txtBT.Location = New System.Drawing.Point(127, 58)
        Me.txtBT.Name = "txtBT"
        Me.txtBT.Size = New System.Drawing.Size(281, 20)
        Me.txtBT.TabIndex = 4
        '
        'rabBT
        '
        Me.rabBT.AutoSize = True
        Me.rabBT.Location = New System.Drawing.Point(23, 58)
        Me.rabBT.Name = "rabBT"
        Me.rabBT.Size = New System.Drawing.Size(87, 17)
        Me.rabBT.TabIndex = 3
        Me.rabBT.TabStop = True
        Me.rabBT.Text = "Bauteilebene"
        Me.rabBT.UseVisualStyleBackColor = True
        '
        'btnLos
        '
        Me.btnLos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLos.Location = New System.Drawing.Point(414, 31)
        Me.btnLos.Name = "btnLos"
        Me.btnLos.Size = New System.Drawing.Size(28, 20)
        Me.btnLos.TabIndex = 2
        Me.btnLos.Text = "..."
        Me.btnLos.UseVisualStyleBackColor = True
        '
        'txtLos
        '
        Me.txtLos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtLos.Enabled = False
        Me.txtLos.Location = New System.Drawing.Point(127, 32)
        Me.txtLos.Name = "txtLos"
        Me.txtLos.Size = New System.Drawing.Size(281, 20)
        Me.txtLos.TabIndex = 1
        '
        'rabLos
        '
        Me.rabLos.AutoSize = True
        Me.rabLos.Location = New System.Drawing.Point(23, 32)
        Me.rabLos.Name = "rabLos"
        Me.rabLos.Size = New System.Drawing.Size(72, 17)
        Me.rabLos.TabIndex = 0
        Me.rabLos.TabStop = True
        Me.rabLos.Text = "Losebene"
        Me.rabLos.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbbruch.Location = New System.Drawing.Point(372, 240)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(94, 23)
        Me.btnAbbruch.TabIndex = 4
        Me.btnAbbruch.Text = "Ab&bruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(276, 240)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmDiagramme
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 271)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grbEbene)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(10000, 310)
        Me.MinimumSize = New System.Drawing.Size(490, 310)
        Me.Name = "frmDiagramme"
        Me.Text = "Diagramme (Charts)"
        Me.grbEbene.ResumeLayout(False)
        Me.grbEbene.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbEbene As System.Windows.Forms.GroupBox
    Friend WithEvents txtLos As System.Windows.Forms.TextBox
    Friend WithEvents rabLos As System.Windows.Forms.RadioButton
    Friend WithEvents btnLos As System.Windows.Forms.Button
    Friend WithEvents cboKGLB As System.Windows.Forms.ComboBox
    Friend WithEvents btnKGLB As System.Windows.Forms.Button
    Friend WithEvents txtKGLB As System.Windows.Forms.TextBox
    Friend WithEvents rabKGLB As System.Windows.Forms.RadioButton
    Friend WithEvents btnBT As System.Windows.Forms.Button
    Friend WithEvents txtBT As System.Windows.Forms.TextBox
    Friend WithEvents rabBT As System.Windows.Forms.RadioButton
    Friend WithEvents btnPosEle As System.Windows.Forms.Button
    Friend WithEvents txtPosEle As System.Windows.Forms.TextBox
    Friend WithEvents rabPosEle As System.Windows.Forms.RadioButton
    Friend WithEvents chkKumuliertUeberLoseBzwBTs As System.Windows.Forms.CheckBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
