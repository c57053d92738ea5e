<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionen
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptionen))
        Me.chkNumerischeEingabehilfe = New System.Windows.Forms.CheckBox()
        Me.btnAbbruch = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.TabControlOptionen = New System.Windows.Forms.TabControl()
        Me.TabPageAllg = New System.Windows.Forms.TabPage()
        Me.chkSplashScreenFadeIn = New System.Windows.Forms.CheckBox()
        Me.nudAnzLetzteArbeiten = New System.Windows.Forms.NumericUpDown()
        Me.lblAnzLetzteArbeit = New System.Windows.Forms.Label()
        Me.chkVergleichsprojekteAnzeigen = New System.Windows.Forms.CheckBox()
        Me.chkSchnelldruckNullwertzeilenAusblenden = New System.Windows.Forms.CheckBox()
        Me.TabPageVglView = New System.Windows.Forms.TabPage()
        Me.chkBudgetSpalteFuerAlleSchaetzungen = New System.Windows.Forms.CheckBox()
        Me.TabPageSchaetzView = New System.Windows.Forms.TabPage()
        Me.grbBearbeiten = New System.Windows.Forms.GroupBox()
        Me.lblRahmenfarbe = New System.Windows.Forms.Label()
        Me.btnAktZeileHervorhebenColor = New System.Windows.Forms.Button()
        Me.chkAktuelleZeileHervorheben = New System.Windows.Forms.CheckBox()
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ = New System.Windows.Forms.CheckBox()
        Me.chkImmerAlleKGsEinfuegen = New System.Windows.Forms.CheckBox()
        Me.chkDimPSCHmitMenge1 = New System.Windows.Forms.CheckBox()
        Me.grbUebernahmeStammtexte = New System.Windows.Forms.GroupBox()
        Me.chkTakeKalkPreis = New System.Windows.Forms.CheckBox()
        Me.btnBezugsdatum = New System.Windows.Forms.Button()
        Me.txtIndexPreisBezugsdatum = New System.Windows.Forms.TextBox()
        Me.chkTakeIndexPreis = New System.Windows.Forms.CheckBox()
        Me.nudPreisSpalte = New System.Windows.Forms.NumericUpDown()
        Me.lblVoreingestelltePreisspalte = New System.Windows.Forms.Label()
        Me.TabPageElementkalkulation = New System.Windows.Forms.TabPage()
        Me.grpWelcheElemente = New System.Windows.Forms.GroupBox()
        Me.chkToggleVisabilityOfflinePW = New System.Windows.Forms.CheckBox()
        Me.ImageListToggleEys = New System.Windows.Forms.ImageList(Me.components)
        Me.chkToggleVisabilityOnlinePW = New System.Windows.Forms.CheckBox()
        Me.btnSetDBDBIMOfflineLogin = New System.Windows.Forms.Button()
        Me.btnSetDBDBIMOnlineLogin = New System.Windows.Forms.Button()
        Me.txtDBDBIMofflinePW = New System.Windows.Forms.TextBox()
        Me.txtDBDBIMonlinePW = New System.Windows.Forms.TextBox()
        Me.txtDBDBIMofflineZugang = New System.Windows.Forms.TextBox()
        Me.txtDBDBIMonlineZugang = New System.Windows.Forms.TextBox()
        Me.lblDBDBIMofflinePW = New System.Windows.Forms.Label()
        Me.lblDBDBIMonlinePW = New System.Windows.Forms.Label()
        Me.lblDBDBIMonlineZugang = New System.Windows.Forms.Label()
        Me.lblDBDBIMofflineZugang = New System.Windows.Forms.Label()
        Me.chkDBDBIMoffline = New System.Windows.Forms.CheckBox()
        Me.chkDBDBIMonline = New System.Windows.Forms.CheckBox()
        Me.rdbElementeDBDBIMBauelemente = New System.Windows.Forms.RadioButton()
        Me.rdbElementeQUALEVIA = New System.Windows.Forms.RadioButton()
        Me.rdbElementeDBDBauelemente = New System.Windows.Forms.RadioButton()
        Me.rdbElementeSIRADOS = New System.Windows.Forms.RadioButton()
        Me.rdbElementeUnbekannt = New System.Windows.Forms.RadioButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.TabControlOptionen.SuspendLayout()
        Me.TabPageAllg.SuspendLayout()
        CType(Me.nudAnzLetzteArbeiten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageVglView.SuspendLayout()
        Me.TabPageSchaetzView.SuspendLayout()
        Me.grbBearbeiten.SuspendLayout()
        Me.grbUebernahmeStammtexte.SuspendLayout()
        CType(Me.nudPreisSpalte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageElementkalkulation.SuspendLayout()
        Me.grpWelcheElemente.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkNumerischeEingabehilfe
        '
        Me.chkNumerischeEingabehilfe.AutoSize = True
        Me.chkNumerischeEingabehilfe.Location = New System.Drawing.Point(9, 337)
        Me.chkNumerischeEingabehilfe.Name = "chkNumerischeEingabehilfe"
        Me.chkNumerischeEingabehilfe.Size = New System.Drawing.Size(242, 17)
        Me.chkNumerischeEingabehilfe.TabIndex = 0
        Me.chkNumerischeEingabehilfe.Text = "Numerische Eingabehilfe für Mouse aktivieren"
        Me.chkNumerischeEingabehilfe.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(510, 332)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(104, 26)
        Me.btnAbbruch.TabIndex = 7
        Me.btnAbbruch.Text = "Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(400, 332)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(104, 26)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'TabControlOptionen
        '
        Me.TabControlOptionen.Controls.Add(Me.TabPageAllg)
        Me.TabControlOptionen.Controls.Add(Me.TabPageVglView)
        Me.TabControlOptionen.Controls.Add(Me.TabPageSchaetzView)
        Me.TabControlOptionen.Controls.Add(Me.TabPageElementkalkulation)
        Me.TabControlOptionen.Location = New System.Drawing.Point(9, 12)
        Me.TabControlOptionen.Name = "TabControlOptionen"
        Me.TabControlOptionen.SelectedIndex = 0
        Me.TabControlOptionen.Size = New System.Drawing.Size(625, 310)
        Me.TabControlOptionen.TabIndex = 8
        '
        'TabPageAllg
        '
        Me.TabPageAllg.Controls.Add(Me.chkSplashScreenFadeIn)
        Me.TabPageAllg.Controls.Add(Me.nudAnzLetzteArbeiten)
        Me.TabPageAllg.Controls.Add(Me.lblAnzLetzteArbeit)
        Me.TabPageAllg.Controls.Add(Me.chkVergleichsprojekteAnzeigen)
        Me.TabPageAllg.Controls.Add(Me.chkSchnelldruckNullwertzeilenAusblenden)
        Me.TabPageAllg.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAllg.Name = "TabPageAllg"
        Me.TabPageAllg.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAllg.Size = New System.Drawing.Size(617, 284)
        Me.TabPageAllg.TabIndex = 0
        Me.TabPageAllg.Text = "Allgemein"
        Me.TabPageAllg.UseVisualStyleBackColor = True
        '
        'chkSplashScreenFadeIn
        '
        Me.chkSplashScreenFadeIn.AutoSize = True
        Me.chkSplashScreenFadeIn.Location = New System.Drawing.Point(33, 242)
        Me.chkSplashScreenFadeIn.Name = "chkSplashScreenFadeIn"
        Me.chkSplashScreenFadeIn.Size = New System.Drawing.Size(177, 17)
        Me.chkSplashScreenFadeIn.TabIndex = 4
        Me.chkSplashScreenFadeIn.Text = "Startfenster langsam einblenden"
        Me.chkSplashScreenFadeIn.UseVisualStyleBackColor = True
        Me.chkSplashScreenFadeIn.Visible = False
        '
        'nudAnzLetzteArbeiten
        '
        Me.nudAnzLetzteArbeiten.Location = New System.Drawing.Point(385, 95)
        Me.nudAnzLetzteArbeiten.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudAnzLetzteArbeiten.Name = "nudAnzLetzteArbeiten"
        Me.nudAnzLetzteArbeiten.Size = New System.Drawing.Size(67, 20)
        Me.nudAnzLetzteArbeiten.TabIndex = 3
        '
        'lblAnzLetzteArbeit
        '
        Me.lblAnzLetzteArbeit.AutoSize = True
        Me.lblAnzLetzteArbeit.Location = New System.Drawing.Point(30, 97)
        Me.lblAnzLetzteArbeit.Name = "lblAnzLetzteArbeit"
        Me.lblAnzLetzteArbeit.Size = New System.Drawing.Size(342, 13)
        Me.lblAnzLetzteArbeit.TabIndex = 2
        Me.lblAnzLetzteArbeit.Text = "Diese Anzahl der bearbeiteten Schätzungen in letzte Arbeiten anzeigen"
        '
        'chkVergleichsprojekteAnzeigen
        '
        Me.chkVergleichsprojekteAnzeigen.AutoSize = True
        Me.chkVergleichsprojekteAnzeigen.Location = New System.Drawing.Point(33, 48)
        Me.chkVergleichsprojekteAnzeigen.Name = "chkVergleichsprojekteAnzeigen"
        Me.chkVergleichsprojekteAnzeigen.Size = New System.Drawing.Size(202, 17)
        Me.chkVergleichsprojekteAnzeigen.TabIndex = 1
        Me.chkVergleichsprojekteAnzeigen.Text = "Vergleichsprojekte im Baum anzeigen"
        Me.chkVergleichsprojekteAnzeigen.UseVisualStyleBackColor = True
        '
        'chkSchnelldruckNullwertzeilenAusblenden
        '
        Me.chkSchnelldruckNullwertzeilenAusblenden.AutoSize = True
        Me.chkSchnelldruckNullwertzeilenAusblenden.Location = New System.Drawing.Point(33, 25)
        Me.chkSchnelldruckNullwertzeilenAusblenden.Name = "chkSchnelldruckNullwertzeilenAusblenden"
        Me.chkSchnelldruckNullwertzeilenAusblenden.Size = New System.Drawing.Size(214, 17)
        Me.chkSchnelldruckNullwertzeilenAusblenden.TabIndex = 0
        Me.chkSchnelldruckNullwertzeilenAusblenden.Text = "Schnelldruck Nullwertzeilen ausblenden"
        Me.chkSchnelldruckNullwertzeilenAusblenden.UseVisualStyleBackColor = True
        '
        'TabPageVglView
        '
        Me.TabPageVglView.Controls.Add(Me.chkBudgetSpalteFuerAlleSchaetzungen)
        Me.TabPageVglView.Location = New System.Drawing.Point(4, 22)
        Me.TabPageVglView.Name = "TabPageVglView"
        Me.TabPageVglView.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageVglView.Size = New System.Drawing.Size(617, 284)
        Me.TabPageVglView.TabIndex = 1
        Me.TabPageVglView.Text = "Vergleichsansicht"
        Me.TabPageVglView.UseVisualStyleBackColor = True
        '
        'chkBudgetSpalteFuerAlleSchaetzungen
        '
        Me.chkBudgetSpalteFuerAlleSchaetzungen.AutoSize = True
        Me.chkBudgetSpalteFuerAlleSchaetzungen.Location = New System.Drawing.Point(32, 33)
        Me.chkBudgetSpalteFuerAlleSchaetzungen.Name = "chkBudgetSpalteFuerAlleSchaetzungen"
        Me.chkBudgetSpalteFuerAlleSchaetzungen.Size = New System.Drawing.Size(234, 17)
        Me.chkBudgetSpalteFuerAlleSchaetzungen.TabIndex = 0
        Me.chkBudgetSpalteFuerAlleSchaetzungen.Text = "Budgetspalte für alle Schätzungen anzeigen"
        Me.chkBudgetSpalteFuerAlleSchaetzungen.UseVisualStyleBackColor = True
        '
        'TabPageSchaetzView
        '
        Me.TabPageSchaetzView.Controls.Add(Me.grbBearbeiten)
        Me.TabPageSchaetzView.Controls.Add(Me.grbUebernahmeStammtexte)
        Me.TabPageSchaetzView.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSchaetzView.Name = "TabPageSchaetzView"
        Me.TabPageSchaetzView.Size = New System.Drawing.Size(617, 284)
        Me.TabPageSchaetzView.TabIndex = 2
        Me.TabPageSchaetzView.Text = "Schätzansicht"
        Me.TabPageSchaetzView.UseVisualStyleBackColor = True
        '
        'grbBearbeiten
        '
        Me.grbBearbeiten.Controls.Add(Me.lblRahmenfarbe)
        Me.grbBearbeiten.Controls.Add(Me.btnAktZeileHervorhebenColor)
        Me.grbBearbeiten.Controls.Add(Me.chkAktuelleZeileHervorheben)
        Me.grbBearbeiten.Controls.Add(Me.chkEPAnpassenBeiEingabeGPSCHAETZ)
        Me.grbBearbeiten.Controls.Add(Me.chkImmerAlleKGsEinfuegen)
        Me.grbBearbeiten.Controls.Add(Me.chkDimPSCHmitMenge1)
        Me.grbBearbeiten.Location = New System.Drawing.Point(12, 18)
        Me.grbBearbeiten.Name = "grbBearbeiten"
        Me.grbBearbeiten.Size = New System.Drawing.Size(589, 142)
        Me.grbBearbeiten.TabIndex = 15
        Me.grbBearbeiten.TabStop = False
        Me.grbBearbeiten.Text = "Bearbeiten"
        '
        'lblRahmenfarbe
        '
        Me.lblRahmenfarbe.AutoSize = True
        Me.lblRahmenfarbe.Location = New System.Drawing.Point(260, 108)
        Me.lblRahmenfarbe.Name = "lblRahmenfarbe"
        Me.lblRahmenfarbe.Size = New System.Drawing.Size(71, 13)
        Me.lblRahmenfarbe.TabIndex = 8
        Me.lblRahmenfarbe.Text = "Rahmenfarbe"
        '
        'btnAktZeileHervorhebenColor
        '
        Me.btnAktZeileHervorhebenColor.Location = New System.Drawing.Point(337, 104)
        Me.btnAktZeileHervorhebenColor.Name = "btnAktZeileHervorhebenColor"
        Me.btnAktZeileHervorhebenColor.Size = New System.Drawing.Size(32, 20)
        Me.btnAktZeileHervorhebenColor.TabIndex = 7
        Me.btnAktZeileHervorhebenColor.Text = "..."
        Me.btnAktZeileHervorhebenColor.UseVisualStyleBackColor = True
        '
        'chkAktuelleZeileHervorheben
        '
        Me.chkAktuelleZeileHervorheben.AutoSize = True
        Me.chkAktuelleZeileHervorheben.Location = New System.Drawing.Point(20, 107)
        Me.chkAktuelleZeileHervorheben.Name = "chkAktuelleZeileHervorheben"
        Me.chkAktuelleZeileHervorheben.Size = New System.Drawing.Size(153, 17)
        Me.chkAktuelleZeileHervorheben.TabIndex = 5
        Me.chkAktuelleZeileHervorheben.Text = "Aktuelle Zeile hervorheben"
        Me.chkAktuelleZeileHervorheben.UseVisualStyleBackColor = True
        '
        'chkEPAnpassenBeiEingabeGPSCHAETZ
        '
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.AutoSize = True
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.Location = New System.Drawing.Point(20, 75)
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.Name = "chkEPAnpassenBeiEingabeGPSCHAETZ"
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.Size = New System.Drawing.Size(387, 17)
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.TabIndex = 4
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.Text = "EP anpassen bei Eingabe eines Schätzwertes (sonst wird Menge angepasst)"
        Me.chkEPAnpassenBeiEingabeGPSCHAETZ.UseVisualStyleBackColor = True
        '
        'chkImmerAlleKGsEinfuegen
        '
        Me.chkImmerAlleKGsEinfuegen.AutoSize = True
        Me.chkImmerAlleKGsEinfuegen.Location = New System.Drawing.Point(20, 19)
        Me.chkImmerAlleKGsEinfuegen.Name = "chkImmerAlleKGsEinfuegen"
        Me.chkImmerAlleKGsEinfuegen.Size = New System.Drawing.Size(276, 17)
        Me.chkImmerAlleKGsEinfuegen.TabIndex = 3
        Me.chkImmerAlleKGsEinfuegen.Text = "Immer alle Kostengruppen einfügen (nicht empfohlen)"
        Me.chkImmerAlleKGsEinfuegen.UseVisualStyleBackColor = True
        '
        'chkDimPSCHmitMenge1
        '
        Me.chkDimPSCHmitMenge1.AutoSize = True
        Me.chkDimPSCHmitMenge1.Location = New System.Drawing.Point(20, 52)
        Me.chkDimPSCHmitMenge1.Name = "chkDimPSCHmitMenge1"
        Me.chkDimPSCHmitMenge1.Size = New System.Drawing.Size(337, 17)
        Me.chkDimPSCHmitMenge1.TabIndex = 2
        Me.chkDimPSCHmitMenge1.Text = "Dimension <psch> automatisch mit Menge <1> belegen (EP = GB)"
        Me.chkDimPSCHmitMenge1.UseVisualStyleBackColor = True
        '
        'grbUebernahmeStammtexte
        '
        Me.grbUebernahmeStammtexte.Controls.Add(Me.chkTakeKalkPreis)
        Me.grbUebernahmeStammtexte.Controls.Add(Me.btnBezugsdatum)
        Me.grbUebernahmeStammtexte.Controls.Add(Me.txtIndexPreisBezugsdatum)
        Me.grbUebernahmeStammtexte.Controls.Add(Me.chkTakeIndexPreis)
        Me.grbUebernahmeStammtexte.Controls.Add(Me.nudPreisSpalte)
        Me.grbUebernahmeStammtexte.Controls.Add(Me.lblVoreingestelltePreisspalte)
        Me.grbUebernahmeStammtexte.Location = New System.Drawing.Point(12, 166)
        Me.grbUebernahmeStammtexte.Name = "grbUebernahmeStammtexte"
        Me.grbUebernahmeStammtexte.Size = New System.Drawing.Size(589, 108)
        Me.grbUebernahmeStammtexte.TabIndex = 14
        Me.grbUebernahmeStammtexte.TabStop = False
        Me.grbUebernahmeStammtexte.Text = "Übernahme Stammtexte"
        '
        'chkTakeKalkPreis
        '
        Me.chkTakeKalkPreis.AutoSize = True
        Me.chkTakeKalkPreis.Location = New System.Drawing.Point(20, 50)
        Me.chkTakeKalkPreis.Name = "chkTakeKalkPreis"
        Me.chkTakeKalkPreis.Size = New System.Drawing.Size(264, 17)
        Me.chkTakeKalkPreis.TabIndex = 19
        Me.chkTakeKalkPreis.Text = "Kalkulationspreis übernehmen aus SIRADOS LIVE"
        Me.chkTakeKalkPreis.UseVisualStyleBackColor = True
        '
        'btnBezugsdatum
        '
        Me.btnBezugsdatum.Location = New System.Drawing.Point(345, 73)
        Me.btnBezugsdatum.Name = "btnBezugsdatum"
        Me.btnBezugsdatum.Size = New System.Drawing.Size(24, 20)
        Me.btnBezugsdatum.TabIndex = 18
        Me.btnBezugsdatum.Text = "..."
        Me.btnBezugsdatum.UseVisualStyleBackColor = True
        '
        'txtIndexPreisBezugsdatum
        '
        Me.txtIndexPreisBezugsdatum.Enabled = False
        Me.txtIndexPreisBezugsdatum.Location = New System.Drawing.Point(269, 73)
        Me.txtIndexPreisBezugsdatum.Name = "txtIndexPreisBezugsdatum"
        Me.txtIndexPreisBezugsdatum.Size = New System.Drawing.Size(79, 20)
        Me.txtIndexPreisBezugsdatum.TabIndex = 17
        '
        'chkTakeIndexPreis
        '
        Me.chkTakeIndexPreis.AutoSize = True
        Me.chkTakeIndexPreis.Location = New System.Drawing.Point(20, 75)
        Me.chkTakeIndexPreis.Name = "chkTakeIndexPreis"
        Me.chkTakeIndexPreis.Size = New System.Drawing.Size(226, 17)
        Me.chkTakeIndexPreis.TabIndex = 16
        Me.chkTakeIndexPreis.Text = "Index-Preis übernehmen mit Bezugsdatum:"
        Me.chkTakeIndexPreis.UseVisualStyleBackColor = True
        '
        'nudPreisSpalte
        '
        Me.nudPreisSpalte.Location = New System.Drawing.Point(297, 24)
        Me.nudPreisSpalte.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPreisSpalte.Name = "nudPreisSpalte"
        Me.nudPreisSpalte.Size = New System.Drawing.Size(51, 20)
        Me.nudPreisSpalte.TabIndex = 15
        Me.nudPreisSpalte.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblVoreingestelltePreisspalte
        '
        Me.lblVoreingestelltePreisspalte.AutoSize = True
        Me.lblVoreingestelltePreisspalte.Location = New System.Drawing.Point(17, 26)
        Me.lblVoreingestelltePreisspalte.Name = "lblVoreingestelltePreisspalte"
        Me.lblVoreingestelltePreisspalte.Size = New System.Drawing.Size(249, 13)
        Me.lblVoreingestelltePreisspalte.TabIndex = 14
        Me.lblVoreingestelltePreisspalte.Text = "Voreingestellte Preisspalte bei Stamm-Positionswahl"
        '
        'TabPageElementkalkulation
        '
        Me.TabPageElementkalkulation.Controls.Add(Me.grpWelcheElemente)
        Me.TabPageElementkalkulation.Location = New System.Drawing.Point(4, 22)
        Me.TabPageElementkalkulation.Name = "TabPageElementkalkulation"
        Me.TabPageElementkalkulation.Size = New System.Drawing.Size(617, 284)
        Me.TabPageElementkalkulation.TabIndex = 3
        Me.TabPageElementkalkulation.Text = "Elementkalkulation"
        Me.TabPageElementkalkulation.UseVisualStyleBackColor = True
        '
        'grpWelcheElemente
        '
        Me.grpWelcheElemente.Controls.Add(Me.chkToggleVisabilityOfflinePW)
        Me.grpWelcheElemente.Controls.Add(Me.chkToggleVisabilityOnlinePW)
        Me.grpWelcheElemente.Controls.Add(Me.btnSetDBDBIMOfflineLogin)
        Me.grpWelcheElemente.Controls.Add(Me.btnSetDBDBIMOnlineLogin)
        Me.grpWelcheElemente.Controls.Add(Me.txtDBDBIMofflinePW)
        Me.grpWelcheElemente.Controls.Add(Me.txtDBDBIMonlinePW)
        Me.grpWelcheElemente.Controls.Add(Me.txtDBDBIMofflineZugang)
        Me.grpWelcheElemente.Controls.Add(Me.txtDBDBIMonlineZugang)
        Me.grpWelcheElemente.Controls.Add(Me.lblDBDBIMofflinePW)
        Me.grpWelcheElemente.Controls.Add(Me.lblDBDBIMonlinePW)
        Me.grpWelcheElemente.Controls.Add(Me.lblDBDBIMonlineZugang)
        Me.grpWelcheElemente.Controls.Add(Me.lblDBDBIMofflineZugang)
        Me.grpWelcheElemente.Controls.Add(Me.chkDBDBIMoffline)
        Me.grpWelcheElemente.Controls.Add(Me.chkDBDBIMonline)
        Me.grpWelcheElemente.Controls.Add(Me.rdbElementeDBDBIMBauelemente)
        Me.grpWelcheElemente.Controls.Add(Me.rdbElementeQUALEVIA)
        Me.grpWelcheElemente.Controls.Add(Me.rdbElementeDBDBauelemente)
        Me.grpWelcheElemente.Controls.Add(Me.rdbElementeSIRADOS)
        Me.grpWelcheElemente.Controls.Add(Me.rdbElementeUnbekannt)
        Me.grpWelcheElemente.Location = New System.Drawing.Point(12, 18)
        Me.grpWelcheElemente.Name = "grpWelcheElemente"
        Me.grpWelcheElemente.Size = New System.Drawing.Size(589, 251)
        Me.grpWelcheElemente.TabIndex = 0
        Me.grpWelcheElemente.TabStop = False
        Me.grpWelcheElemente.Text = "Folgenden Katalog bei ""Neu nach Elementen"" öffnen"
        '
        'chkToggleVisabilityOfflinePW
        '
        Me.chkToggleVisabilityOfflinePW.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkToggleVisabilityOfflinePW.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.chkToggleVisabilityOfflinePW.FlatAppearance.BorderSize = 0
        Me.chkToggleVisabilityOfflinePW.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOfflinePW.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOfflinePW.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOfflinePW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkToggleVisabilityOfflinePW.ImageKey = "imgShowPW"
        Me.chkToggleVisabilityOfflinePW.ImageList = Me.ImageListToggleEys
        Me.chkToggleVisabilityOfflinePW.Location = New System.Drawing.Point(545, 180)
        Me.chkToggleVisabilityOfflinePW.Name = "chkToggleVisabilityOfflinePW"
        Me.chkToggleVisabilityOfflinePW.Size = New System.Drawing.Size(20, 20)
        Me.chkToggleVisabilityOfflinePW.TabIndex = 18
        Me.chkToggleVisabilityOfflinePW.TabStop = False
        Me.chkToggleVisabilityOfflinePW.UseVisualStyleBackColor = True
        '
        'ImageListToggleEys
        '
        Me.ImageListToggleEys.ImageStream = CType(resources.GetObject("ImageListToggleEys.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListToggleEys.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListToggleEys.Images.SetKeyName(0, "imgShowPW")
        Me.ImageListToggleEys.Images.SetKeyName(1, "imgHidePW")
        '
        'chkToggleVisabilityOnlinePW
        '
        Me.chkToggleVisabilityOnlinePW.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkToggleVisabilityOnlinePW.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.chkToggleVisabilityOnlinePW.FlatAppearance.BorderSize = 0
        Me.chkToggleVisabilityOnlinePW.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOnlinePW.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOnlinePW.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.chkToggleVisabilityOnlinePW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkToggleVisabilityOnlinePW.ImageKey = "imgShowPW"
        Me.chkToggleVisabilityOnlinePW.ImageList = Me.ImageListToggleEys
        Me.chkToggleVisabilityOnlinePW.Location = New System.Drawing.Point(274, 180)
        Me.chkToggleVisabilityOnlinePW.Name = "chkToggleVisabilityOnlinePW"
        Me.chkToggleVisabilityOnlinePW.Size = New System.Drawing.Size(20, 20)
        Me.chkToggleVisabilityOnlinePW.TabIndex = 17
        Me.chkToggleVisabilityOnlinePW.TabStop = False
        Me.chkToggleVisabilityOnlinePW.UseVisualStyleBackColor = True
        '
        'btnSetDBDBIMOfflineLogin
        '
        Me.btnSetDBDBIMOfflineLogin.Location = New System.Drawing.Point(545, 203)
        Me.btnSetDBDBIMOfflineLogin.Name = "btnSetDBDBIMOfflineLogin"
        Me.btnSetDBDBIMOfflineLogin.Size = New System.Drawing.Size(25, 42)
        Me.btnSetDBDBIMOfflineLogin.TabIndex = 16
        Me.btnSetDBDBIMOfflineLogin.Text = ">>"
        Me.btnSetDBDBIMOfflineLogin.UseVisualStyleBackColor = True
        '
        'btnSetDBDBIMOnlineLogin
        '
        Me.btnSetDBDBIMOnlineLogin.Location = New System.Drawing.Point(284, 203)
        Me.btnSetDBDBIMOnlineLogin.Name = "btnSetDBDBIMOnlineLogin"
        Me.btnSetDBDBIMOnlineLogin.Size = New System.Drawing.Size(25, 42)
        Me.btnSetDBDBIMOnlineLogin.TabIndex = 15
        Me.btnSetDBDBIMOnlineLogin.Text = ">>"
        Me.btnSetDBDBIMOnlineLogin.UseVisualStyleBackColor = True
        '
        'txtDBDBIMofflinePW
        '
        Me.txtDBDBIMofflinePW.Location = New System.Drawing.Point(399, 181)
        Me.txtDBDBIMofflinePW.Name = "txtDBDBIMofflinePW"
        Me.txtDBDBIMofflinePW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBDBIMofflinePW.Size = New System.Drawing.Size(140, 20)
        Me.txtDBDBIMofflinePW.TabIndex = 14
        '
        'txtDBDBIMonlinePW
        '
        Me.txtDBDBIMonlinePW.Location = New System.Drawing.Point(128, 181)
        Me.txtDBDBIMonlinePW.Name = "txtDBDBIMonlinePW"
        Me.txtDBDBIMonlinePW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBDBIMonlinePW.Size = New System.Drawing.Size(140, 20)
        Me.txtDBDBIMonlinePW.TabIndex = 13
        '
        'txtDBDBIMofflineZugang
        '
        Me.txtDBDBIMofflineZugang.Location = New System.Drawing.Point(399, 159)
        Me.txtDBDBIMofflineZugang.Name = "txtDBDBIMofflineZugang"
        Me.txtDBDBIMofflineZugang.Size = New System.Drawing.Size(140, 20)
        Me.txtDBDBIMofflineZugang.TabIndex = 12
        '
        'txtDBDBIMonlineZugang
        '
        Me.txtDBDBIMonlineZugang.Location = New System.Drawing.Point(128, 159)
        Me.txtDBDBIMonlineZugang.Name = "txtDBDBIMonlineZugang"
        Me.txtDBDBIMonlineZugang.Size = New System.Drawing.Size(140, 20)
        Me.txtDBDBIMonlineZugang.TabIndex = 11
        '
        'lblDBDBIMofflinePW
        '
        Me.lblDBDBIMofflinePW.AutoSize = True
        Me.lblDBDBIMofflinePW.Location = New System.Drawing.Point(318, 184)
        Me.lblDBDBIMofflinePW.Name = "lblDBDBIMofflinePW"
        Me.lblDBDBIMofflinePW.Size = New System.Drawing.Size(50, 13)
        Me.lblDBDBIMofflinePW.TabIndex = 10
        Me.lblDBDBIMofflinePW.Text = "Passwort"
        '
        'lblDBDBIMonlinePW
        '
        Me.lblDBDBIMonlinePW.AutoSize = True
        Me.lblDBDBIMonlinePW.Location = New System.Drawing.Point(47, 184)
        Me.lblDBDBIMonlinePW.Name = "lblDBDBIMonlinePW"
        Me.lblDBDBIMonlinePW.Size = New System.Drawing.Size(50, 13)
        Me.lblDBDBIMonlinePW.TabIndex = 9
        Me.lblDBDBIMonlinePW.Text = "Passwort"
        '
        'lblDBDBIMonlineZugang
        '
        Me.lblDBDBIMonlineZugang.AutoSize = True
        Me.lblDBDBIMonlineZugang.Location = New System.Drawing.Point(47, 162)
        Me.lblDBDBIMonlineZugang.Name = "lblDBDBIMonlineZugang"
        Me.lblDBDBIMonlineZugang.Size = New System.Drawing.Size(75, 13)
        Me.lblDBDBIMonlineZugang.TabIndex = 8
        Me.lblDBDBIMonlineZugang.Text = "Benutzername"
        '
        'lblDBDBIMofflineZugang
        '
        Me.lblDBDBIMofflineZugang.AutoSize = True
        Me.lblDBDBIMofflineZugang.Location = New System.Drawing.Point(318, 162)
        Me.lblDBDBIMofflineZugang.Name = "lblDBDBIMofflineZugang"
        Me.lblDBDBIMofflineZugang.Size = New System.Drawing.Size(75, 13)
        Me.lblDBDBIMofflineZugang.TabIndex = 7
        Me.lblDBDBIMofflineZugang.Text = "Benutzername"
        '
        'chkDBDBIMoffline
        '
        Me.chkDBDBIMoffline.AutoSize = True
        Me.chkDBDBIMoffline.Location = New System.Drawing.Point(321, 137)
        Me.chkDBDBIMoffline.Name = "chkDBDBIMoffline"
        Me.chkDBDBIMoffline.Size = New System.Drawing.Size(54, 17)
        Me.chkDBDBIMoffline.TabIndex = 6
        Me.chkDBDBIMoffline.Text = "offline"
        Me.chkDBDBIMoffline.UseVisualStyleBackColor = True
        '
        'chkDBDBIMonline
        '
        Me.chkDBDBIMonline.AutoSize = True
        Me.chkDBDBIMonline.Location = New System.Drawing.Point(50, 133)
        Me.chkDBDBIMonline.Name = "chkDBDBIMonline"
        Me.chkDBDBIMonline.Size = New System.Drawing.Size(54, 17)
        Me.chkDBDBIMonline.TabIndex = 5
        Me.chkDBDBIMonline.Text = "online"
        Me.chkDBDBIMonline.UseVisualStyleBackColor = True
        '
        'rdbElementeDBDBIMBauelemente
        '
        Me.rdbElementeDBDBIMBauelemente.AutoSize = True
        Me.rdbElementeDBDBIMBauelemente.Location = New System.Drawing.Point(28, 110)
        Me.rdbElementeDBDBIMBauelemente.Name = "rdbElementeDBDBIMBauelemente"
        Me.rdbElementeDBDBIMBauelemente.Size = New System.Drawing.Size(149, 17)
        Me.rdbElementeDBDBIMBauelemente.TabIndex = 4
        Me.rdbElementeDBDBIMBauelemente.Text = "DBD-BIM-Kostenelemente"
        Me.rdbElementeDBDBIMBauelemente.UseVisualStyleBackColor = True
        '
        'rdbElementeQUALEVIA
        '
        Me.rdbElementeQUALEVIA.AutoSize = True
        Me.rdbElementeQUALEVIA.Checked = True
        Me.rdbElementeQUALEVIA.Location = New System.Drawing.Point(28, 207)
        Me.rdbElementeQUALEVIA.Name = "rdbElementeQUALEVIA"
        Me.rdbElementeQUALEVIA.Size = New System.Drawing.Size(105, 17)
        Me.rdbElementeQUALEVIA.TabIndex = 3
        Me.rdbElementeQUALEVIA.TabStop = True
        Me.rdbElementeQUALEVIA.Text = "Eigene Elemente"
        Me.rdbElementeQUALEVIA.UseVisualStyleBackColor = True
        '
        'rdbElementeDBDBauelemente
        '
        Me.rdbElementeDBDBauelemente.AutoSize = True
        Me.rdbElementeDBDBauelemente.Location = New System.Drawing.Point(28, 87)
        Me.rdbElementeDBDBauelemente.Name = "rdbElementeDBDBauelemente"
        Me.rdbElementeDBDBauelemente.Size = New System.Drawing.Size(127, 17)
        Me.rdbElementeDBDBauelemente.TabIndex = 2
        Me.rdbElementeDBDBauelemente.Text = "DBD-Kostenelemente"
        Me.rdbElementeDBDBauelemente.UseVisualStyleBackColor = True
        '
        'rdbElementeSIRADOS
        '
        Me.rdbElementeSIRADOS.AutoSize = True
        Me.rdbElementeSIRADOS.Location = New System.Drawing.Point(28, 64)
        Me.rdbElementeSIRADOS.Name = "rdbElementeSIRADOS"
        Me.rdbElementeSIRADOS.Size = New System.Drawing.Size(135, 17)
        Me.rdbElementeSIRADOS.TabIndex = 1
        Me.rdbElementeSIRADOS.Text = "SIRADOS BAUDATEN"
        Me.rdbElementeSIRADOS.UseVisualStyleBackColor = True
        '
        'rdbElementeUnbekannt
        '
        Me.rdbElementeUnbekannt.AutoSize = True
        Me.rdbElementeUnbekannt.Location = New System.Drawing.Point(28, 41)
        Me.rdbElementeUnbekannt.Name = "rdbElementeUnbekannt"
        Me.rdbElementeUnbekannt.Size = New System.Drawing.Size(92, 17)
        Me.rdbElementeUnbekannt.TabIndex = 0
        Me.rdbElementeUnbekannt.Text = "Keine Angabe"
        Me.rdbElementeUnbekannt.UseVisualStyleBackColor = True
        '
        'frmOptionen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 370)
        Me.Controls.Add(Me.chkNumerischeEingabehilfe)
        Me.Controls.Add(Me.TabControlOptionen)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOptionen"
        Me.Text = "Optionen"
        Me.TabControlOptionen.ResumeLayout(False)
        Me.TabPageAllg.ResumeLayout(False)
        Me.TabPageAllg.PerformLayout()
        CType(Me.nudAnzLetzteArbeiten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageVglView.ResumeLayout(False)
        Me.TabPageVglView.PerformLayout()
        Me.TabPageSchaetzView.ResumeLayout(False)
        Me.grbBearbeiten.ResumeLayout(False)
        Me.grbBearbeiten.PerformLayout()
        Me.grbUebernahmeStammtexte.ResumeLayout(False)
        Me.grbUebernahmeStammtexte.PerformLayout()
        CType(Me.nudPreisSpalte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageElementkalkulation.ResumeLayout(False)
        Me.grpWelcheElemente.ResumeLayout(False)
        Me.grpWelcheElemente.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkNumerischeEingabehilfe As System.Windows.Forms.CheckBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents TabControlOptionen As System.Windows.Forms.TabControl
    Friend WithEvents TabPageAllg As System.Windows.Forms.TabPage
    Friend WithEvents TabPageVglView As System.Windows.Forms.TabPage
    Friend WithEvents TabPageSchaetzView As System.Windows.Forms.TabPage
    Friend WithEvents chkBudgetSpalteFuerAlleSchaetzungen As System.Windows.Forms.CheckBox
    Friend WithEvents chkSchnelldruckNullwertzeilenAusblenden As System.Windows.Forms.CheckBox
    Friend WithEvents chkVergleichsprojekteAnzeigen As System.Windows.Forms.CheckBox
    Friend WithEvents lblAnzLetzteArbeit As System.Windows.Forms.Label
    Friend WithEvents nudAnzLetzteArbeiten As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnBezugsdatum As System.Windows.Forms.Button
    Friend WithEvents txtIndexPreisBezugsdatum As System.Windows.Forms.TextBox
    Friend WithEvents chkTakeIndexPreis As System.Windows.Forms.CheckBox
    Friend WithEvents nudPreisSpalte As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblVoreingestelltePreisspalte As System.Windows.Forms.Label
    Friend WithEvents grbUebernahmeStammtexte As System.Windows.Forms.GroupBox
    Friend WithEvents grbBearbeiten As System.Windows.Forms.GroupBox
    Friend WithEvents chkDimPSCHmitMenge1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkEPAnpassenBeiEingabeGPSCHAETZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkImmerAlleKGsEinfuegen As System.Windows.Forms.CheckBox
    Friend WithEvents chkAktuelleZeileHervorheben As System.Windows.Forms.CheckBox
    Friend WithEvents lblRahmenfarbe As System.Windows.Forms.Label
    Friend WithEvents btnAktZeileHervorhebenColor As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents chkSplashScreenFadeIn As System.Windows.Forms.CheckBox
    Friend WithEvents chkTakeKalkPreis As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageElementkalkulation As TabPage
    Friend WithEvents grpWelcheElemente As GroupBox
    Friend WithEvents rdbElementeQUALEVIA As RadioButton
    Friend WithEvents rdbElementeDBDBauelemente As RadioButton
    Friend WithEvents rdbElementeSIRADOS As RadioButton
    Friend WithEvents rdbElementeUnbekannt As RadioButton
    Friend WithEvents rdbElementeDBDBIMBauelemente As RadioButton
    Friend WithEvents txtDBDBIMofflinePW As TextBox
    Friend WithEvents txtDBDBIMonlinePW As TextBox
    Friend WithEvents txtDBDBIMofflineZugang As TextBox
    Friend WithEvents txtDBDBIMonlineZugang As TextBox
    Friend WithEvents lblDBDBIMofflinePW As Label
    Friend WithEvents lblDBDBIMonlinePW As Label
    Friend WithEvents lblDBDBIMonlineZugang As Label
    Friend WithEvents lblDBDBIMofflineZugang As Label
    Friend WithEvents chkDBDBIMoffline As CheckBox
    Friend WithEvents chkDBDBIMonline As CheckBox
    Friend WithEvents btnSetDBDBIMOfflineLogin As Button
    Friend WithEvents btnSetDBDBIMOnlineLogin As Button
    Friend WithEvents chkToggleVisabilityOfflinePW As CheckBox
    Friend WithEvents ImageListToggleEys As ImageList
    Friend WithEvents chkToggleVisabilityOnlinePW As CheckBox
End Class
