' Shows and saves the program's user options. On load, each control is filled from settings read
' through ModBpIniNET.Bechwin_Eintrag, along with the DBD-BIM login state held by DBDCatalog. On
' OK, the controls are written back through Bechwin_Schreiben and DBDCatalog, and some values are
' also copied into frmStart flags. When the saved number of recent-work entries is lowered,
' DeleteEintraegeAusINI rewrites AldeTra.INI to drop the surplus LASTFIVE_ keys. The remaining
' handlers keep the two DBD-BIM checkboxes from both being checked and mask or reveal the two
' password boxes.
Imports bpDBDElemente
Imports System.IO.File
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL

Public Class frmOptionen
    ''' <summary>
    ''' Read when the form is constructed, before Load runs. Load replaces a non-numeric value with
    ''' "10", and btnOk_Click compares against it to decide whether entries must be pruned.
    ''' </summary>
    Private _AnzLastArbeitenByLoad As String = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "MaxLASTFIVEAnz", "10")

    ''' <summary>
    ''' Takes effect at once on frmStart, even if the dialog is later cancelled. Load's forced
    ''' uncheck outside development mode also runs through here and clears the flag.
    ''' </summary>
    Private Sub chkNumerischeEingabehilfe_CheckedChanged(sender As Object, e As EventArgs) Handles chkNumerischeEingabehilfe.CheckedChanged
        frmStart.bShowNumericEditor = chkNumerischeEingabehilfe.Checked
    End Sub
    ''' <summary>
    ''' Every control is filled only when ModAllgTranNet.TransForm returns True. Otherwise the form
    ''' opens with its designer defaults. Boolean settings are stored as -1 or 0 and convert
    ''' implicitly to Checked, so a default of -1 means checked.
    ''' </summary>
    Private Sub frmOptionen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bzpreisspalte As String
        Dim decpreisspalte As Decimal

        Dim strHauptElementeQuelle As String
        Dim eHauptElementeQuelle As ElementeQuelle
        Dim enumint As Integer

        If ModAllgTranNet.TransForm(Me, Nothing) Then
            If bIstEntwicklungNET() = False Then
                Me.chkNumerischeEingabehilfe.Checked = False
                Me.chkNumerischeEingabehilfe.Visible = False
            End If
            ' Vergleichsansicht
            Me.chkBudgetSpalteFuerAlleSchaetzungen.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "BudgetSpalteFuerAlleSchaetzungen", 0)
            ' Schätzansicht
            ' Bearbeiten
            Me.chkImmerAlleKGsEinfuegen.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "ImmerAlleKGsEinfuegen", 0)
            Me.chkSchnelldruckNullwertzeilenAusblenden.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "SchnelldruckNullwertzeilenAusblenden", 0)
            Me.chkVergleichsprojekteAnzeigen.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "ShowVergleichsprojekte", -1)
            Me.chkDimPSCHmitMenge1.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "DimPSCHmit1", 0)
            ' Übernahme Stammtexte
            If IsNumeric(_AnzLastArbeitenByLoad) = False Then
                _AnzLastArbeitenByLoad = "10"
            End If
            Me.nudAnzLetzteArbeiten.Value = CInt(_AnzLastArbeitenByLoad)
            ' The price column defaults to 1 and is parsed only when numeric. For example, a
            ' stored "x" leaves the control at 1.
            bzpreisspalte = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "StmTxtPreisSpalte", "1")
            decpreisspalte = 1
            If IsNumeric(bzpreisspalte) Then
                decpreisspalte = Decimal.Parse(bzpreisspalte)
            End If
            nudPreisSpalte.Value = decpreisspalte
            Me.chkTakeIndexPreis.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "TakeIndexPreis", -1)
            Me.txtIndexPreisBezugsdatum.Text = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "IndexPreisBezugsdatum", "")
            ' An index-price choice without a reference date is not kept. The checkbox is cleared
            ' whenever the date text is blank after trimming.
            If txtIndexPreisBezugsdatum.Text.Trim = "" Then
                chkTakeIndexPreis.Checked = False
            End If
            Me.chkTakeKalkPreis.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "TakeKalkPreis", 0)
            ' AutoZuordnungen
            Me.chkEPAnpassenBeiEingabeGPSCHAETZ.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "EPAnpassenBeiEingabeGPSCHAETZ", 0)
            Me.chkAktuelleZeileHervorheben.Checked = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "AktuelleZeileHervorheben", -1)
            ' Setting Checked above also fires chkAktuelleZeileHervorheben_CheckedChanged. This
            ' line covers the case where the value did not change, so no event was raised.
            btnAktZeileHervorhebenColor.Enabled = chkAktuelleZeileHervorheben.Checked
            btnAktZeileHervorhebenColor.BackColor = zeileHervorhebenColor
            chkSplashScreenFadeIn.Checked = ModBpIniNET.Bechwin_Eintrag("Allg-Opts", "SplashScreenFadeIn", -1)

            ' The default is the integer of eqELEKAT, so a missing key selects the QUALEVIA radio
            ' button.
            strHauptElementeQuelle = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqELEKAT))
            If IsNumeric(strHauptElementeQuelle) Then
                enumint = CInt(strHauptElementeQuelle)
                eHauptElementeQuelle = ElementeQuelle.eqELEKAT
                ' Only integers between eqNOELESOURCE and eqDBDBIM are cast to the enum. Anything
                ' else falls back to eqELEKAT, so a stored 99 checks rdbElementeQUALEVIA. An
                ' in-range value that matches none of the five cases leaves every radio button
                ' unchanged.
                If enumint >= CInt(ElementeQuelle.eqNOELESOURCE) AndAlso enumint <= CInt(ElementeQuelle.eqDBDBIM) Then
                    eHauptElementeQuelle = CType(enumint, ElementeQuelle)
                End If
                Select Case eHauptElementeQuelle
                    Case ElementeQuelle.eqNOELESOURCE
                        Me.rdbElementeUnbekannt.Checked = True
                    Case ElementeQuelle.eqSIRADOS
                        Me.rdbElementeSIRADOS.Checked = True
                    Case ElementeQuelle.eqDBD
                        Me.rdbElementeDBDBauelemente.Checked = True
                    Case ElementeQuelle.eqDBDBIM
                        Me.rdbElementeDBDBIMBauelemente.Checked = True
                    Case ElementeQuelle.eqELEKAT
                        Me.rdbElementeQUALEVIA.Checked = True
                    Case Else

                End Select
            Else
                ' Non-numeric text selects the unknown-source option rather than the eqELEKAT
                ' fallback.
                Me.rdbElementeUnbekannt.Checked = True
            End If
            ' Must run before the DBDCatalog properties below are read, because it sets the
            ' availability, offline choice and credential values those properties return.
            DBDCatalog.SetDBDBIMInfoVariables()
            If DBDCatalog.DBDBIMOfflineAvailable Then
                chkDBDBIMoffline.Checked = DBDCatalog.DBDBIMOfflineIsToUse
            Else
                chkDBDBIMoffline.Checked = False
                ' When offline use is unavailable, the checkbox is also disabled so the user
                ' cannot select it.
                chkDBDBIMoffline.Enabled = False
            End If
            txtDBDBIMofflineZugang.Text = DBDCatalog.DBDBIMOfflineUser
            txtDBDBIMofflinePW.Text = DBDCatalog.DBDBIMOfflineUserPW

            ' The online checkbox starts as the opposite of offline. Afterwards the CheckedChanged
            ' handlers only prevent both from being checked, so both may end up unchecked.
            chkDBDBIMonline.Checked = Not chkDBDBIMoffline.Checked
            txtDBDBIMonlineZugang.Text = DBDCatalog.DBDBIMOnlineUser
            txtDBDBIMonlinePW.Text = DBDCatalog.DBDBIMOnlineUserPW
            ' Both login buttons are hidden, so credentials are edited through the text boxes on
            ' this form.
            btnSetDBDBIMOnlineLogin.Visible = False
            btnSetDBDBIMOfflineLogin.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Writes each option back as -1 or 0, or as its value, and then closes. Cancelling through
    ''' btnAbbruch writes nothing.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim curAnzLastArbeiten As Integer

        Dim strDBUsernameOffline As String
        Dim strDBUsernameOnline As String
        Dim strDBPWOffline As String
        Dim strDBPWOnline As String

        ' Vergleichsansicht
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "BudgetSpalteFuerAlleSchaetzungen", CInt(IIf(chkBudgetSpalteFuerAlleSchaetzungen.Checked, -1, 0)))
        ' Schätzansicht
        ' Bearbeiten
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "ImmerAlleKGsEinfuegen", CInt(IIf(chkImmerAlleKGsEinfuegen.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "SchnelldruckNullwertzeilenAusblenden", CInt(IIf(chkSchnelldruckNullwertzeilenAusblenden.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "ShowVergleichsprojekte", CInt(IIf(chkVergleichsprojekteAnzeigen.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "DimPSCHmit1", CInt(IIf(chkDimPSCHmitMenge1.Checked, -1, 0)))
        ' Besides being saved, the value is copied into frmStart so it applies without rereading
        ' the settings.
        frmStart.bDimPSCHmit1Belegen = chkDimPSCHmitMenge1.Checked
        ' Übernahme Stammtexte
        curAnzLastArbeiten = CInt(_AnzLastArbeitenByLoad)
        ' The count is written only when it changed. When it shrinks, entries above the new limit
        ' are removed. For example, lowering 10 to 7 calls DeleteEintraegeAusINI(8, 10).
        If Convert.ToInt32(Me.nudAnzLetzteArbeiten.Value) <> curAnzLastArbeiten Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "MaxLASTFIVEAnz", Convert.ToInt32(Me.nudAnzLetzteArbeiten.Value))
            If Convert.ToInt32(Me.nudAnzLetzteArbeiten.Value) < curAnzLastArbeiten Then
                Me.DeleteEintraegeAusINI(Convert.ToInt32(Me.nudAnzLetzteArbeiten.Value) + 1, curAnzLastArbeiten)
            End If
        End If
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "StmTxtPreisSpalte", Convert.ToInt32(Me.nudPreisSpalte.Value))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "TakeIndexPreis", CInt(IIf(chkTakeIndexPreis.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "IndexPreisBezugsdatum", Me.txtIndexPreisBezugsdatum.Text)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "TakeKalkPreis", CInt(IIf(chkTakeKalkPreis.Checked, -1, 0)))

        ' AutoZuordnungen
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "EPAnpassenBeiEingabeGPSCHAETZ", CInt(IIf(chkEPAnpassenBeiEingabeGPSCHAETZ.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "AktuelleZeileHervorheben", CInt(IIf(chkAktuelleZeileHervorheben.Checked, -1, 0)))
        ' The colour is saved only while highlighting is enabled and the button colour differs
        ' from the global value. It is stored as "R,G,B", for example "255,255,0", and the global
        ' zeileHervorhebenColor is updated at the same time.
        If chkAktuelleZeileHervorheben.Checked AndAlso btnAktZeileHervorhebenColor.BackColor <> zeileHervorhebenColor Then
            zeileHervorhebenColor = btnAktZeileHervorhebenColor.BackColor
            Dim strColor As String = zeileHervorhebenColor.R.ToString & "," & zeileHervorhebenColor.G.ToString & "," & zeileHervorhebenColor.B.ToString
            ModBpIniNET.Bechwin_Schreiben("Allg-Opts", "zeileHervorhebenColor", strColor)
        End If
        ModBpIniNET.Bechwin_Schreiben("Allg-Opts", "SplashScreenFadeIn", CInt(IIf(chkSplashScreenFadeIn.Checked, -1, 0)))
        ModBpIniNET.Bechwin_Schreiben("Allg-Opts", "SplashScreenFadeIn", CInt(IIf(chkSplashScreenFadeIn.Checked, -1, 0)))
        ' The first checked radio button in this chain decides the stored source. If none is
        ' checked, HauptElementeQuelle keeps its previous value.
        If Me.rdbElementeUnbekannt.Checked Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqNOELESOURCE))
        ElseIf Me.rdbElementeSIRADOS.Checked Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqSIRADOS))
        ElseIf Me.rdbElementeDBDBauelemente.Checked Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqDBD))
        ElseIf Me.rdbElementeDBDBIMBauelemente.Checked Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqDBDBIM))
        ElseIf Me.rdbElementeQUALEVIA.Checked Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "HauptElementeQuelle", CInt(ElementeQuelle.eqELEKAT))
        End If

        ' DBD-Infos aufnehmen
        strDBUsernameOffline = Me.txtDBDBIMofflineZugang.Text.Trim
        strDBUsernameOnline = Me.txtDBDBIMonlineZugang.Text.Trim
        strDBPWOffline = Me.txtDBDBIMofflinePW.Text.Trim
        strDBPWOnline = Me.txtDBDBIMonlinePW.Text.Trim
        DBDCatalog.SetDBDBIMOfflineUserInfo(strDBUsernameOffline, strDBPWOffline)
        DBDCatalog.SetDBDBIMOnlineUserInfo(strDBUsernameOnline, strDBPWOnline)
        ' Receives only the offline flag. The online checkbox is not stored separately, because
        ' Load derives it as the opposite of offline.
        DBDCatalog.SetDBDBIMOfflineToUse(Me.chkDBDBIMoffline.Checked)

        Me.Close()
    End Sub
    ''' <summary>
    ''' Streams AldeTra.INI from the Windows path into a temporary file, leaving out the chosen
    ''' LASTFIVE_ lines, then copies the temp file over the original and deletes it. Any exception,
    ''' including one from a line too short for the substrings, shows a translated message box
    ''' instead of propagating.
    ''' </summary>
    Private Sub DeleteEintraegeAusINI(ByVal parVon As Integer, ByVal parBis As Integer)
        Dim strPathAVAINI As String
        Dim strLines() As String
        Dim strTempFilePath As String
        Dim objStreamWriter As System.IO.StreamWriter
        Dim blSectionFound As Boolean = False
        Dim blWriteCurLine As Boolean
        Dim strStart, strEnd As String
        Dim i As Integer

        Try
            strPathAVAINI = FunktionenNET.WindowspfadNET
            If strPathAVAINI.EndsWith("\") = False Then
                strPathAVAINI = strPathAVAINI & "\"
            End If
            strPathAVAINI = strPathAVAINI & "AldeTra.INI"
            ' Reading and writing both use Encoding.Default, so the file keeps the system code
            ' page of its umlauts and other characters.
            strLines = IO.File.ReadAllLines(strPathAVAINI, System.Text.Encoding.Default)
            strTempFilePath = ModBpIniNET.sGetTempFileName(True, "")
            objStreamWriter = New System.IO.StreamWriter(strTempFilePath, False, System.Text.Encoding.Default)
            For Each curLine As String In strLines
                blWriteCurLine = True
                ' The section flag is cleared on every header and set only after the
                ' [Kostenplanung] header has been written. So that header and all other sections
                ' pass through unchanged, and only the key lines inside that section are checked.
                If curLine.StartsWith("[") Then blSectionFound = False
                If blSectionFound Then
                    If curLine.ToUpper().StartsWith("LASTFIVE_".ToUpper()) Then
                        ' Takes the first 11 characters, the length of "LASTFIVE_X=". This matches
                        ' single-digit keys followed by "=" or a space.
                        strStart = curLine.Substring(0, "LASTFIVE_X=".Length)
                        ' The single-digit keys LASTFIVE_1 through LASTFIVE_5 are removed no
                        ' matter what parVon is.
                        Select Case strStart
                            Case "LASTFIVE_1=", "LASTFIVE_1 "
                                blWriteCurLine = False
                            Case "LASTFIVE_2=", "LASTFIVE_2 "
                                blWriteCurLine = False
                            Case "LASTFIVE_3=", "LASTFIVE_3 "
                                blWriteCurLine = False
                            Case "LASTFIVE_4=", "LASTFIVE_4 "
                                blWriteCurLine = False
                            Case "LASTFIVE_5=", "LASTFIVE_5 "
                                blWriteCurLine = False
                            Case Else
                                ' For other keys, the two characters after "LASTFIVE_" are read.
                                ' With parVon = 8, "LASTFIVE_08=" gives "08", which is 8 and
                                ' removed, and "LASTFIVE_10=" gives 10, which is removed.
                                ' "LASTFIVE_6=" gives "6=", which is not two digits, so the line
                                ' is written.
                                strEnd = curLine.Substring(9, 2)
                                If IsNumeric(strEnd.Substring(0, 1)) And IsNumeric(strEnd.Substring(1, 1)) Then
                                    If Integer.Parse(strEnd) >= parVon Then blWriteCurLine = False
                                End If
                        End Select
                    End If
                End If
                If blWriteCurLine Then objStreamWriter.WriteLine(curLine)
                If curLine.ToUpper.StartsWith("[Kostenplanung]".ToUpper) Then blSectionFound = True
            Next
            ' The writer must be closed before the copy so the temp file is flushed and not
            ' locked.
            objStreamWriter.Close()
            i = 0
            Call FunktionenNET.UFileCopySimple(strTempFilePath, strPathAVAINI, i, True)
            Call FunktionenNET.UnserKillNET(strTempFilePath, False, False, True)
        Catch ex As Exception
            MsgBox(ModAllgTranNet.Trt("Der Variablenblock der Letzten Arbeiten konnte in der AldeTra.ini nicht bearbeitet werden.") & vbCrLf & ModAllgTranNet.Trt("Setzten Sie sich mit Ihrem Systemadministrator in Verbinduing."), MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Letzte Arbeiten"))
        End Try
    End Sub
    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Keeps the current date when the picker returns blank. A non-blank result is trimmed, stored
    ''' and also turns on index pricing.
    ''' </summary>
    Private Sub btnBezugsdatum_Click(sender As Object, e As EventArgs) Handles btnBezugsdatum.Click
        Dim sNeuerIndexPreisBezugsdatum As String
        sNeuerIndexPreisBezugsdatum = txtIndexPreisBezugsdatum.Text
        sNeuerIndexPreisBezugsdatum = modPrIndexNET.getIndexPreisBezugsdatum(Me, sNeuerIndexPreisBezugsdatum)
        If sNeuerIndexPreisBezugsdatum.Trim <> "" Then
            txtIndexPreisBezugsdatum.Text = sNeuerIndexPreisBezugsdatum.Trim
            chkTakeIndexPreis.Checked = True
        End If
    End Sub

    Private Sub chkAktuelleZeileHervorheben_CheckedChanged(sender As Object, e As EventArgs) Handles chkAktuelleZeileHervorheben.CheckedChanged
        btnAktZeileHervorhebenColor.Enabled = chkAktuelleZeileHervorheben.Checked
        clsColorBitmap.GetBitmap(zeileHervorhebenColor, False)
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. Cancelling leaves Color at the preset button colour, so
    ''' the comparison finds no change. The chosen colour is stored only when OK is pressed.
    ''' </summary>
    Private Sub btnAktZeileHervorhebenColor_Click(sender As Object, e As EventArgs) Handles btnAktZeileHervorhebenColor.Click
        ColorDialog1.Color = btnAktZeileHervorhebenColor.BackColor
        ColorDialog1.ShowDialog()
        If ColorDialog1.Color <> btnAktZeileHervorhebenColor.BackColor Then
            btnAktZeileHervorhebenColor.BackColor = ColorDialog1.Color
        End If
    End Sub


    ''' <summary>
    ''' Shared by both login buttons. A button name containing "OFFLINE" selects offline mode. The
    ''' user name and password returned by DBDCatalog.AskForDBDBIMLoginData are copied into the
    ''' matching text boxes only when it reports them as checked.
    ''' </summary>
    Private Sub btnSetDBDBIMOfflineOnlineLogin_Click(sender As Object, e As EventArgs) Handles btnSetDBDBIMOnlineLogin.Click, btnSetDBDBIMOfflineLogin.Click
        Dim blOffline As Boolean
        Dim strUsernameOut As String
        Dim strPasswordOut As String
        Dim blSaveCredentials As Boolean
        Dim blLoginDataChecked As Boolean

        If sender IsNot Nothing Then
            blOffline = False

            If TypeOf sender Is Button Then
                If CType(sender, Button).Name.ToUpper.Contains("OFFLINE") Then blOffline = True
            End If

            strUsernameOut = ""
            strPasswordOut = ""
            blSaveCredentials = True
            blLoginDataChecked = DBDCatalog.AskForDBDBIMLoginData(blOffline, strUsernameOut, strPasswordOut, blSaveCredentials)
            If blLoginDataChecked Then
                If blOffline Then
                    txtDBDBIMofflineZugang.Text = strUsernameOut
                    txtDBDBIMofflinePW.Text = strPasswordOut
                Else
                    txtDBDBIMonlineZugang.Text = strUsernameOut
                    txtDBDBIMonlinePW.Text = strPasswordOut
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next one only uncheck the other box when this one becomes checked.
    ''' Unchecking one never checks the other.
    ''' </summary>
    Private Sub chkDBDBIMonline_CheckedChanged(sender As Object, e As EventArgs) Handles chkDBDBIMonline.CheckedChanged
        If chkDBDBIMonline.Checked AndAlso chkDBDBIMoffline.Checked Then chkDBDBIMoffline.Checked = False
    End Sub

    Private Sub chkDBDBIMoffline_CheckedChanged(sender As Object, e As EventArgs) Handles chkDBDBIMoffline.CheckedChanged
        If chkDBDBIMoffline.Checked AndAlso chkDBDBIMonline.Checked Then chkDBDBIMonline.Checked = False
    End Sub


    ''' <summary>
    ''' The sender's Name is looked up late-bound. Any name containing "OFFLINE" targets the offline
    ''' password box, and every other name targets the online one.
    ''' </summary>
    Private Sub chkToggleVisabilityOnlinePW_MouseHover(sender As Object, e As EventArgs) Handles chkToggleVisabilityOnlinePW.MouseHover, chkToggleVisabilityOfflinePW.MouseHover
        Dim blOnline As Boolean

        blOnline = True
        If sender.Name.ToString.ToUpper.Contains("OFFLINE") Then blOnline = False

        eyeMouseHover(blOnline)
    End Sub

    Private Sub chkToggleVisabilityOnlinePW_MouseLeave(sender As Object, e As EventArgs) Handles chkToggleVisabilityOfflinePW.MouseLeave, chkToggleVisabilityOnlinePW.MouseLeave
        Dim blOnline As Boolean
        blOnline = True
        If sender.Name.ToString.ToUpper.Contains("OFFLINE") Then blOnline = False
        eyeMouseLeave(blOnline)
    End Sub

    Private Sub chkToggleVisabilityPW_CheckedChanged(sender As Object, e As EventArgs) Handles chkToggleVisabilityOnlinePW.CheckedChanged, chkToggleVisabilityOfflinePW.CheckedChanged
        Dim blOnline As Boolean
        blOnline = True
        If sender.Name.ToString.ToUpper.Contains("OFFLINE") Then blOnline = False
        eyeCheckedChanged(blOnline)

    End Sub
    ''' <summary>
    ''' Sets the masking that persists. When unchecked, the "imgShowPW" icon shows and the text is
    ''' masked with '*'. When checked, the "imgHidePW" icon shows and the empty string converts to
    ''' the null character, which turns masking off. Focus then returns to the box.
    ''' </summary>
    Private Sub eyeCheckedChanged(ByVal parOnline As Boolean)
        Dim chkbox As CheckBox = Nothing
        Dim curTextBox As TextBox = Nothing

        If parOnline Then
            chkbox = Me.chkToggleVisabilityOnlinePW
            curTextBox = Me.txtDBDBIMonlinePW
        Else
            chkbox = Me.chkToggleVisabilityOfflinePW
            curTextBox = Me.txtDBDBIMofflinePW
        End If
        If chkbox IsNot Nothing And curTextBox IsNot Nothing Then
            If chkbox.Checked = False Then
                chkbox.ImageKey = "imgShowPW"
                curTextBox.PasswordChar = "*"c
            Else
                chkbox.ImageKey = "imgHidePW"
                curTextBox.PasswordChar = ""
            End If
            curTextBox.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Masks the password again after a hover reveal, but only while the toggle is unchecked, so a
    ''' persistent reveal stays visible.
    ''' </summary>
    Private Sub eyeMouseLeave(ByVal parOnline As Boolean)
        Dim chkbox As CheckBox = Nothing
        Dim curTextBox As TextBox = Nothing

        If parOnline Then
            chkbox = Me.chkToggleVisabilityOnlinePW
            curTextBox = Me.txtDBDBIMonlinePW
        Else
            chkbox = Me.chkToggleVisabilityOfflinePW
            curTextBox = Me.txtDBDBIMofflinePW
        End If
        If chkbox.Checked = False Then
            chkbox.ImageKey = "imgShowPW"
            curTextBox.PasswordChar = "*"c
        End If

    End Sub
    ''' <summary>
    ''' Reveals the password only while hovering, only when the toggle is unchecked and only when
    ''' the box holds non-blank text. eyeMouseLeave reverses this.
    ''' </summary>
    Private Sub eyeMouseHover(ByVal parOnline As Boolean)
        Dim chkbox As CheckBox = Nothing
        Dim curTextBox As TextBox = Nothing

        If parOnline Then
            chkbox = Me.chkToggleVisabilityOnlinePW
            curTextBox = Me.txtDBDBIMonlinePW
        Else
            chkbox = Me.chkToggleVisabilityOfflinePW
            curTextBox = Me.txtDBDBIMofflinePW
        End If

        If chkbox.Checked = False Then
            If curTextBox.Text.Trim.Length > 0 Then
                chkbox.ImageKey = "imgHidePW"
                curTextBox.PasswordChar = ""
            End If
        End If
    End Sub
End Class
