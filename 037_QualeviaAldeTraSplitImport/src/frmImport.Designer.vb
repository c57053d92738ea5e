<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMWSt = New System.Windows.Forms.TextBox()
        Me.lblMWSt = New System.Windows.Forms.Label()
        Me.chkMWSt = New System.Windows.Forms.CheckBox()
        Me.txtSpaltennameMWSt = New System.Windows.Forms.TextBox()
        Me.lblSpaltennameMwst = New System.Windows.Forms.Label()
        Me.txtSpaltennameBez = New System.Windows.Forms.TextBox()
        Me.lblSpaltennameBez = New System.Windows.Forms.Label()
        Me.txtSpaltennameNr = New System.Windows.Forms.TextBox()
        Me.lblNrSpaltenName = New System.Windows.Forms.Label()
        Me.nudStartzeile = New System.Windows.Forms.NumericUpDown()
        Me.lblStartzeile = New System.Windows.Forms.Label()
        Me.cobArbeitsblatt = New System.Windows.Forms.ComboBox()
        Me.lblArbeitsblatt = New System.Windows.Forms.Label()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.txtQuellExcelDatei = New System.Windows.Forms.TextBox()
        Me.lblQuellExcelDatei = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtProNr = New System.Windows.Forms.TextBox()
        Me.lblProNr = New System.Windows.Forms.Label()
        Me.cobKoName = New System.Windows.Forms.ComboBox()
        Me.txtKostengruppenBez = New System.Windows.Forms.TextBox()
        Me.lblKostengruppenBez = New System.Windows.Forms.Label()
        Me.nudSplittingKZ = New System.Windows.Forms.NumericUpDown()
        Me.lblSplitKZ = New System.Windows.Forms.Label()
        Me.nudStufe = New System.Windows.Forms.NumericUpDown()
        Me.lblKoStufe = New System.Windows.Forms.Label()
        Me.lblKoName = New System.Windows.Forms.Label()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudStartzeile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudSplittingKZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStufe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnExcel)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtMWSt)
        Me.GroupBox1.Controls.Add(Me.lblMWSt)
        Me.GroupBox1.Controls.Add(Me.chkMWSt)
        Me.GroupBox1.Controls.Add(Me.txtSpaltennameMWSt)
        Me.GroupBox1.Controls.Add(Me.lblSpaltennameMwst)
        Me.GroupBox1.Controls.Add(Me.txtSpaltennameBez)
        Me.GroupBox1.Controls.Add(Me.lblSpaltennameBez)
        Me.GroupBox1.Controls.Add(Me.txtSpaltennameNr)
        Me.GroupBox1.Controls.Add(Me.lblNrSpaltenName)
        Me.GroupBox1.Controls.Add(Me.nudStartzeile)
        Me.GroupBox1.Controls.Add(Me.lblStartzeile)
        Me.GroupBox1.Controls.Add(Me.cobArbeitsblatt)
        Me.GroupBox1.Controls.Add(Me.lblArbeitsblatt)
        Me.GroupBox1.Controls.Add(Me.btnOpenFile)
        Me.GroupBox1.Controls.Add(Me.txtQuellExcelDatei)
        Me.GroupBox1.Controls.Add(Me.lblQuellExcelDatei)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(580, 223)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Excel-Datei Import"
        '
        'btnExcel
        '
        Me.btnExcel.Image = My.Resources.Resources.Excel16Qualevia
        Me.btnExcel.Location = New System.Drawing.Point(529, 26)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(26, 22)
        Me.btnExcel.TabIndex = 17
        Me.btnExcel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(541, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(15, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "%"
        '
        'txtMWSt
        '
        Me.txtMWSt.Location = New System.Drawing.Point(422, 176)
        Me.txtMWSt.Name = "txtMWSt"
        Me.txtMWSt.Size = New System.Drawing.Size(102, 20)
        Me.txtMWSt.TabIndex = 15
        Me.txtMWSt.Text = "19"
        Me.txtMWSt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMWSt
        '
        Me.lblMWSt.AutoSize = True
        Me.lblMWSt.Location = New System.Drawing.Point(251, 179)
        Me.lblMWSt.Name = "lblMWSt"
        Me.lblMWSt.Size = New System.Drawing.Size(144, 13)
        Me.lblMWSt.TabIndex = 14
        Me.lblMWSt.Text = "oder einheitlicher MWSt-Satz"
        '
        'chkMWSt
        '
        Me.chkMWSt.AutoSize = True
        Me.chkMWSt.Location = New System.Drawing.Point(401, 179)
        Me.chkMWSt.Name = "chkMWSt"
        Me.chkMWSt.Size = New System.Drawing.Size(15, 14)
        Me.chkMWSt.TabIndex = 13
        Me.chkMWSt.UseVisualStyleBackColor = True
        '
        'txtSpaltennameMWSt
        '
        Me.txtSpaltennameMWSt.Location = New System.Drawing.Point(166, 176)
        Me.txtSpaltennameMWSt.Name = "txtSpaltennameMWSt"
        Me.txtSpaltennameMWSt.Size = New System.Drawing.Size(79, 20)
        Me.txtSpaltennameMWSt.TabIndex = 12
        Me.txtSpaltennameMWSt.Text = "C"
        Me.txtSpaltennameMWSt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSpaltennameMwst
        '
        Me.lblSpaltennameMwst.AutoSize = True
        Me.lblSpaltennameMwst.Location = New System.Drawing.Point(15, 179)
        Me.lblSpaltennameMwst.Name = "lblSpaltennameMwst"
        Me.lblSpaltennameMwst.Size = New System.Drawing.Size(120, 13)
        Me.lblSpaltennameMwst.TabIndex = 11
        Me.lblSpaltennameMwst.Text = "Spaltenname der MWSt"
        '
        'txtSpaltennameBez
        '
        Me.txtSpaltennameBez.Location = New System.Drawing.Point(166, 148)
        Me.txtSpaltennameBez.Name = "txtSpaltennameBez"
        Me.txtSpaltennameBez.Size = New System.Drawing.Size(390, 20)
        Me.txtSpaltennameBez.TabIndex = 10
        Me.txtSpaltennameBez.Text = "B"
        Me.txtSpaltennameBez.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSpaltennameBez
        '
        Me.lblSpaltennameBez.AutoSize = True
        Me.lblSpaltennameBez.Location = New System.Drawing.Point(15, 151)
        Me.lblSpaltennameBez.Name = "lblSpaltennameBez"
        Me.lblSpaltennameBez.Size = New System.Drawing.Size(111, 13)
        Me.lblSpaltennameBez.TabIndex = 9
        Me.lblSpaltennameBez.Text = "Spaltenname der Bez."
        '
        'txtSpaltennameNr
        '
        Me.txtSpaltennameNr.Location = New System.Drawing.Point(166, 119)
        Me.txtSpaltennameNr.Name = "txtSpaltennameNr"
        Me.txtSpaltennameNr.Size = New System.Drawing.Size(390, 20)
        Me.txtSpaltennameNr.TabIndex = 8
        Me.txtSpaltennameNr.Text = "A"
        Me.txtSpaltennameNr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNrSpaltenName
        '
        Me.lblNrSpaltenName.AutoSize = True
        Me.lblNrSpaltenName.Location = New System.Drawing.Point(15, 122)
        Me.lblNrSpaltenName.Name = "lblNrSpaltenName"
        Me.lblNrSpaltenName.Size = New System.Drawing.Size(129, 13)
        Me.lblNrSpaltenName.TabIndex = 7
        Me.lblNrSpaltenName.Text = "Spaltenname der Nummer"
        '
        'nudStartzeile
        '
        Me.nudStartzeile.Location = New System.Drawing.Point(166, 87)
        Me.nudStartzeile.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudStartzeile.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStartzeile.Name = "nudStartzeile"
        Me.nudStartzeile.Size = New System.Drawing.Size(389, 20)
        Me.nudStartzeile.TabIndex = 6
        Me.nudStartzeile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudStartzeile.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblStartzeile
        '
        Me.lblStartzeile.AutoSize = True
        Me.lblStartzeile.Location = New System.Drawing.Point(15, 89)
        Me.lblStartzeile.Name = "lblStartzeile"
        Me.lblStartzeile.Size = New System.Drawing.Size(50, 13)
        Me.lblStartzeile.TabIndex = 5
        Me.lblStartzeile.Text = "Startzeile"
        '
        'cobArbeitsblatt
        '
        Me.cobArbeitsblatt.FormattingEnabled = True
        Me.cobArbeitsblatt.Location = New System.Drawing.Point(166, 54)
        Me.cobArbeitsblatt.Name = "cobArbeitsblatt"
        Me.cobArbeitsblatt.Size = New System.Drawing.Size(390, 21)
        Me.cobArbeitsblatt.TabIndex = 4
        '
        'lblArbeitsblatt
        '
        Me.lblArbeitsblatt.AutoSize = True
        Me.lblArbeitsblatt.Location = New System.Drawing.Point(15, 57)
        Me.lblArbeitsblatt.Name = "lblArbeitsblatt"
        Me.lblArbeitsblatt.Size = New System.Drawing.Size(59, 13)
        Me.lblArbeitsblatt.TabIndex = 3
        Me.lblArbeitsblatt.Text = "Arbeitsblatt"
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(502, 26)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(26, 22)
        Me.btnOpenFile.TabIndex = 2
        Me.btnOpenFile.Text = "..."
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'txtQuellExcelDatei
        '
        Me.txtQuellExcelDatei.Enabled = False
        Me.txtQuellExcelDatei.Location = New System.Drawing.Point(166, 26)
        Me.txtQuellExcelDatei.Name = "txtQuellExcelDatei"
        Me.txtQuellExcelDatei.Size = New System.Drawing.Size(330, 20)
        Me.txtQuellExcelDatei.TabIndex = 1
        '
        'lblQuellExcelDatei
        '
        Me.lblQuellExcelDatei.AutoSize = True
        Me.lblQuellExcelDatei.Location = New System.Drawing.Point(15, 30)
        Me.lblQuellExcelDatei.Name = "lblQuellExcelDatei"
        Me.lblQuellExcelDatei.Size = New System.Drawing.Size(94, 13)
        Me.lblQuellExcelDatei.TabIndex = 0
        Me.lblQuellExcelDatei.Text = "Excel-Datei Quelle"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtProNr)
        Me.GroupBox2.Controls.Add(Me.lblProNr)
        Me.GroupBox2.Controls.Add(Me.cobKoName)
        Me.GroupBox2.Controls.Add(Me.txtKostengruppenBez)
        Me.GroupBox2.Controls.Add(Me.lblKostengruppenBez)
        Me.GroupBox2.Controls.Add(Me.nudSplittingKZ)
        Me.GroupBox2.Controls.Add(Me.lblSplitKZ)
        Me.GroupBox2.Controls.Add(Me.nudStufe)
        Me.GroupBox2.Controls.Add(Me.lblKoStufe)
        Me.GroupBox2.Controls.Add(Me.lblKoName)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 241)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(581, 161)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Kostengruppen Import"
        '
        'txtProNr
        '
        Me.txtProNr.Enabled = False
        Me.txtProNr.Location = New System.Drawing.Point(165, 102)
        Me.txtProNr.Name = "txtProNr"
        Me.txtProNr.Size = New System.Drawing.Size(391, 20)
        Me.txtProNr.TabIndex = 10
        '
        'lblProNr
        '
        Me.lblProNr.AutoSize = True
        Me.lblProNr.Location = New System.Drawing.Point(15, 105)
        Me.lblProNr.Name = "lblProNr"
        Me.lblProNr.Size = New System.Drawing.Size(57, 13)
        Me.lblProNr.TabIndex = 9
        Me.lblProNr.Text = "Projekt Nr."
        '
        'cobKoName
        '
        Me.cobKoName.FormattingEnabled = True
        Me.cobKoName.Location = New System.Drawing.Point(166, 20)
        Me.cobKoName.Name = "cobKoName"
        Me.cobKoName.Size = New System.Drawing.Size(390, 21)
        Me.cobKoName.TabIndex = 8
        '
        'txtKostengruppenBez
        '
        Me.txtKostengruppenBez.Location = New System.Drawing.Point(165, 49)
        Me.txtKostengruppenBez.Name = "txtKostengruppenBez"
        Me.txtKostengruppenBez.Size = New System.Drawing.Size(391, 20)
        Me.txtKostengruppenBez.TabIndex = 7
        '
        'lblKostengruppenBez
        '
        Me.lblKostengruppenBez.AutoSize = True
        Me.lblKostengruppenBez.Location = New System.Drawing.Point(15, 49)
        Me.lblKostengruppenBez.Name = "lblKostengruppenBez"
        Me.lblKostengruppenBez.Size = New System.Drawing.Size(99, 13)
        Me.lblKostengruppenBez.TabIndex = 6
        Me.lblKostengruppenBez.Text = "Kostengruppenbez."
        '
        'nudSplittingKZ
        '
        Me.nudSplittingKZ.Enabled = False
        Me.nudSplittingKZ.Location = New System.Drawing.Point(165, 128)
        Me.nudSplittingKZ.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudSplittingKZ.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSplittingKZ.Name = "nudSplittingKZ"
        Me.nudSplittingKZ.Size = New System.Drawing.Size(391, 20)
        Me.nudSplittingKZ.TabIndex = 5
        Me.nudSplittingKZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSplittingKZ.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSplitKZ
        '
        Me.lblSplitKZ.AutoSize = True
        Me.lblSplitKZ.Location = New System.Drawing.Point(15, 130)
        Me.lblSplitKZ.Name = "lblSplitKZ"
        Me.lblSplitKZ.Size = New System.Drawing.Size(109, 13)
        Me.lblSplitKZ.TabIndex = 4
        Me.lblSplitKZ.Text = "Splitting Kennzeichen"
        '
        'nudStufe
        '
        Me.nudStufe.Location = New System.Drawing.Point(165, 75)
        Me.nudStufe.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStufe.Name = "nudStufe"
        Me.nudStufe.Size = New System.Drawing.Size(391, 20)
        Me.nudStufe.TabIndex = 3
        Me.nudStufe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudStufe.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblKoStufe
        '
        Me.lblKoStufe.AutoSize = True
        Me.lblKoStufe.Location = New System.Drawing.Point(15, 77)
        Me.lblKoStufe.Name = "lblKoStufe"
        Me.lblKoStufe.Size = New System.Drawing.Size(102, 13)
        Me.lblKoStufe.TabIndex = 2
        Me.lblKoStufe.Text = "Kostengruppenstufe"
        '
        'lblKoName
        '
        Me.lblKoName.AutoSize = True
        Me.lblKoName.Location = New System.Drawing.Point(15, 23)
        Me.lblKoName.Name = "lblKoName"
        Me.lblKoName.Size = New System.Drawing.Size(105, 13)
        Me.lblKoName.TabIndex = 0
        Me.lblKoName.Text = "Kostengruppenname"
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(478, 419)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(90, 22)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "Abbruch"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(382, 419)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 22)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Ok"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 459)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmImport"
        Me.Text = "Excel bzw. Kostengruppen Splittingimport"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudStartzeile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudSplittingKZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStufe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblArbeitsblatt As System.Windows.Forms.Label
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents txtQuellExcelDatei As System.Windows.Forms.TextBox
    Friend WithEvents lblQuellExcelDatei As System.Windows.Forms.Label
    Friend WithEvents lblNrSpaltenName As System.Windows.Forms.Label
    Friend WithEvents nudStartzeile As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartzeile As System.Windows.Forms.Label
    Friend WithEvents cobArbeitsblatt As System.Windows.Forms.ComboBox
    Friend WithEvents txtSpaltennameBez As System.Windows.Forms.TextBox
    Friend WithEvents lblSpaltennameBez As System.Windows.Forms.Label
    Friend WithEvents txtSpaltennameNr As System.Windows.Forms.TextBox
    Friend WithEvents lblSpaltennameMwst As System.Windows.Forms.Label
    Friend WithEvents chkMWSt As System.Windows.Forms.CheckBox
    Friend WithEvents txtSpaltennameMWSt As System.Windows.Forms.TextBox
    Friend WithEvents txtMWSt As System.Windows.Forms.TextBox
    Friend WithEvents lblMWSt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents nudStufe As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblKoStufe As System.Windows.Forms.Label
    Friend WithEvents lblKoName As System.Windows.Forms.Label
    Friend WithEvents lblSplitKZ As System.Windows.Forms.Label
    Friend WithEvents nudSplittingKZ As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cobKoName As System.Windows.Forms.ComboBox
    Friend WithEvents txtKostengruppenBez As System.Windows.Forms.TextBox
    Friend WithEvents lblKostengruppenBez As System.Windows.Forms.Label
    Friend WithEvents lblProNr As System.Windows.Forms.Label
    Friend WithEvents txtProNr As System.Windows.Forms.TextBox
    Friend WithEvents btnExcel As System.Windows.Forms.Button
End Class
