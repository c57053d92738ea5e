<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVglProjektErstellen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVglProjektErstellen))
        Me.grbProjekt = New System.Windows.Forms.GroupBox()
        Me.btnPRJAuswahl = New System.Windows.Forms.Button()
        Me.txtProBez = New System.Windows.Forms.TextBox()
        Me.txtProNr = New System.Windows.Forms.TextBox()
        Me.grbKostenberechnung = New System.Windows.Forms.GroupBox()
        Me.rabMitAktuellemKostenstand = New System.Windows.Forms.RadioButton()
        Me.rabMitVerbauterMenge = New System.Windows.Forms.RadioButton()
        Me.rabMitAuftragsMenge = New System.Windows.Forms.RadioButton()
        Me.rabMitLVMenge = New System.Windows.Forms.RadioButton()
        Me.grbBezugsgroesse = New System.Windows.Forms.GroupBox()
        Me.lblDimension = New System.Windows.Forms.Label()
        Me.txtBezugsgroesseWert = New System.Windows.Forms.TextBox()
        Me.cobBezugsgroesse = New System.Windows.Forms.ComboBox()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.grbSortierung = New System.Windows.Forms.GroupBox()
        Me.txtKGArtBez = New System.Windows.Forms.TextBox()
        Me.cobKGArt = New System.Windows.Forms.ComboBox()
        Me.grbProjekt.SuspendLayout()
        Me.grbKostenberechnung.SuspendLayout()
        Me.grbBezugsgroesse.SuspendLayout()
        Me.grbSortierung.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbProjekt
        '
        Me.grbProjekt.Controls.Add(Me.btnPRJAuswahl)
        Me.grbProjekt.Controls.Add(Me.txtProBez)
        Me.grbProjekt.Controls.Add(Me.txtProNr)
        Me.grbProjekt.Location = New System.Drawing.Point(12, 12)
        Me.grbProjekt.Name = "grbProjekt"
        Me.grbProjekt.Size = New System.Drawing.Size(549, 52)
        Me.grbProjekt.TabIndex = 0
        Me.grbProjekt.TabStop = False
        Me.grbProjekt.Text = "Übernahmeprojekt als Vergleichsprojekt"
        '
        'btnPRJAuswahl
        '
        Me.btnPRJAuswahl.Location = New System.Drawing.Point(519, 19)
        Me.btnPRJAuswahl.Name = "btnPRJAuswahl"
        Me.btnPRJAuswahl.Size = New System.Drawing.Size(24, 20)
        Me.btnPRJAuswahl.TabIndex = 12
        Me.btnPRJAuswahl.Text = "..."
        Me.btnPRJAuswahl.UseVisualStyleBackColor = True
        '
        'txtProBez
        '
        Me.txtProBez.Enabled = False
        Me.txtProBez.Location = New System.Drawing.Point(163, 19)
        Me.txtProBez.Name = "txtProBez"
        Me.txtProBez.Size = New System.Drawing.Size(350, 20)
        Me.txtProBez.TabIndex = 1
        '
        'txtProNr
        '
        Me.txtProNr.Enabled = False
        Me.txtProNr.Location = New System.Drawing.Point(18, 19)
        Me.txtProNr.Name = "txtProNr"
        Me.txtProNr.Size = New System.Drawing.Size(139, 20)
        Me.txtProNr.TabIndex = 0
        '
        'grbKostenberechnung
        '
        Me.grbKostenberechnung.Controls.Add(Me.rabMitAktuellemKostenstand)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitVerbauterMenge)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitAuftragsMenge)
        Me.grbKostenberechnung.Controls.Add(Me.rabMitLVMenge)
        Me.grbKostenberechnung.Location = New System.Drawing.Point(12, 70)
        Me.grbKostenberechnung.Name = "grbKostenberechnung"
        Me.grbKostenberechnung.Size = New System.Drawing.Size(549, 90)
        Me.grbKostenberechnung.TabIndex = 1
        Me.grbKostenberechnung.TabStop = False
        Me.grbKostenberechnung.Text = "Kostenberechnung"
        '
        'rabMitAktuellemKostenstand
        '
        Me.rabMitAktuellemKostenstand.AutoSize = True
        Me.rabMitAktuellemKostenstand.Location = New System.Drawing.Point(260, 51)
        Me.rabMitAktuellemKostenstand.Name = "rabMitAktuellemKostenstand"
        Me.rabMitAktuellemKostenstand.Size = New System.Drawing.Size(148, 17)
        Me.rabMitAktuellemKostenstand.TabIndex = 3
        Me.rabMitAktuellemKostenstand.Text = "mit aktuellem Kostenstand"
        Me.rabMitAktuellemKostenstand.UseVisualStyleBackColor = True
        '
        'rabMitVerbauterMenge
        '
        Me.rabMitVerbauterMenge.AutoSize = True
        Me.rabMitVerbauterMenge.Location = New System.Drawing.Point(260, 28)
        Me.rabMitVerbauterMenge.Name = "rabMitVerbauterMenge"
        Me.rabMitVerbauterMenge.Size = New System.Drawing.Size(176, 17)
        Me.rabMitVerbauterMenge.TabIndex = 2
        Me.rabMitVerbauterMenge.Text = "mit Rechnungsprüfungssummen"
        Me.rabMitVerbauterMenge.UseVisualStyleBackColor = True
        '
        'rabMitAuftragsMenge
        '
        Me.rabMitAuftragsMenge.AutoSize = True
        Me.rabMitAuftragsMenge.Location = New System.Drawing.Point(20, 51)
        Me.rabMitAuftragsMenge.Name = "rabMitAuftragsMenge"
        Me.rabMitAuftragsMenge.Size = New System.Drawing.Size(119, 17)
        Me.rabMitAuftragsMenge.TabIndex = 1
        Me.rabMitAuftragsMenge.Text = "mit Auftragssummen"
        Me.rabMitAuftragsMenge.UseVisualStyleBackColor = True
        '
        'rabMitLVMenge
        '
        Me.rabMitLVMenge.AutoSize = True
        Me.rabMitLVMenge.Checked = True
        Me.rabMitLVMenge.Location = New System.Drawing.Point(20, 28)
        Me.rabMitLVMenge.Name = "rabMitLVMenge"
        Me.rabMitLVMenge.Size = New System.Drawing.Size(98, 17)
        Me.rabMitLVMenge.TabIndex = 0
        Me.rabMitLVMenge.TabStop = True
        Me.rabMitLVMenge.Text = "mit LV-Summen"
        Me.rabMitLVMenge.UseVisualStyleBackColor = True
        '
        'grbBezugsgroesse
        '
        Me.grbBezugsgroesse.Controls.Add(Me.lblDimension)
        Me.grbBezugsgroesse.Controls.Add(Me.txtBezugsgroesseWert)
        Me.grbBezugsgroesse.Controls.Add(Me.cobBezugsgroesse)
        Me.grbBezugsgroesse.Location = New System.Drawing.Point(12, 224)
        Me.grbBezugsgroesse.Name = "grbBezugsgroesse"
        Me.grbBezugsgroesse.Size = New System.Drawing.Size(549, 52)
        Me.grbBezugsgroesse.TabIndex = 2
        Me.grbBezugsgroesse.TabStop = False
        Me.grbBezugsgroesse.Text = "Bezugsgröße"
        '
        'lblDimension
        '
        Me.lblDimension.AutoSize = True
        Me.lblDimension.Location = New System.Drawing.Point(326, 22)
        Me.lblDimension.Name = "lblDimension"
        Me.lblDimension.Size = New System.Drawing.Size(71, 13)
        Me.lblDimension.TabIndex = 2
        Me.lblDimension.Text = " DIMENSION"
        '
        'txtBezugsgroesseWert
        '
        Me.txtBezugsgroesseWert.Location = New System.Drawing.Point(163, 19)
        Me.txtBezugsgroesseWert.Name = "txtBezugsgroesseWert"
        Me.txtBezugsgroesseWert.Size = New System.Drawing.Size(157, 20)
        Me.txtBezugsgroesseWert.TabIndex = 1
        Me.txtBezugsgroesseWert.Text = "0"
        Me.txtBezugsgroesseWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cobBezugsgroesse
        '
        Me.cobBezugsgroesse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobBezugsgroesse.FormattingEnabled = True
        Me.cobBezugsgroesse.Location = New System.Drawing.Point(20, 19)
        Me.cobBezugsgroesse.Name = "cobBezugsgroesse"
        Me.cobBezugsgroesse.Size = New System.Drawing.Size(137, 21)
        Me.cobBezugsgroesse.TabIndex = 0
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(473, 292)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(82, 25)
        Me.btnAbbruch.TabIndex = 4
        Me.btnAbbruch.Text = "&Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(376, 292)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 25)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'grbSortierung
        '
        Me.grbSortierung.Controls.Add(Me.txtKGArtBez)
        Me.grbSortierung.Controls.Add(Me.cobKGArt)
        Me.grbSortierung.Location = New System.Drawing.Point(12, 166)
        Me.grbSortierung.Name = "grbSortierung"
        Me.grbSortierung.Size = New System.Drawing.Size(549, 52)
        Me.grbSortierung.TabIndex = 5
        Me.grbSortierung.TabStop = False
        Me.grbSortierung.Text = "Sortierung nach"
        '
        'txtKGArtBez
        '
        Me.txtKGArtBez.Enabled = False
        Me.txtKGArtBez.Location = New System.Drawing.Point(163, 19)
        Me.txtKGArtBez.Name = "txtKGArtBez"
        Me.txtKGArtBez.Size = New System.Drawing.Size(380, 20)
        Me.txtKGArtBez.TabIndex = 1
        '
        'cobKGArt
        '
        Me.cobKGArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobKGArt.FormattingEnabled = True
        Me.cobKGArt.Location = New System.Drawing.Point(20, 19)
        Me.cobKGArt.Name = "cobKGArt"
        Me.cobKGArt.Size = New System.Drawing.Size(137, 21)
        Me.cobKGArt.TabIndex = 0
        '
        'frmVglProjektErstellen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(580, 334)
        Me.Controls.Add(Me.grbSortierung)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grbBezugsgroesse)
        Me.Controls.Add(Me.grbKostenberechnung)
        Me.Controls.Add(Me.grbProjekt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmVglProjektErstellen"
        Me.Text = "Übernahme Vergleichsprojekt"
        Me.grbProjekt.ResumeLayout(False)
        Me.grbProjekt.PerformLayout()
        Me.grbKostenberechnung.ResumeLayout(False)
        Me.grbKostenberechnung.PerformLayout()
        Me.grbBezugsgroesse.ResumeLayout(False)
        Me.grbBezugsgroesse.PerformLayout()
        Me.grbSortierung.ResumeLayout(False)
        Me.grbSortierung.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grbProjekt As GroupBox
    Friend WithEvents txtProBez As TextBox
    Friend WithEvents txtProNr As TextBox
    Friend WithEvents grbKostenberechnung As GroupBox
    Friend WithEvents rabMitAktuellemKostenstand As RadioButton
    Friend WithEvents rabMitVerbauterMenge As RadioButton
    Friend WithEvents rabMitAuftragsMenge As RadioButton
    Friend WithEvents rabMitLVMenge As RadioButton
    Friend WithEvents grbBezugsgroesse As GroupBox
    Friend WithEvents cobBezugsgroesse As ComboBox
    Friend WithEvents txtBezugsgroesseWert As TextBox
    Friend WithEvents btnAbbruch As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents grbSortierung As GroupBox
    Friend WithEvents txtKGArtBez As TextBox
    Friend WithEvents cobKGArt As ComboBox
    Friend WithEvents btnPRJAuswahl As Button
    Friend WithEvents lblDimension As Label
End Class
