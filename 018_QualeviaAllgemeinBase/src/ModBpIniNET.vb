Imports Qualevia.Allgemein.DB
Imports System.Text


Public Module ModBpIniNET

    ''' <summary>
    ''' Reads [sAppGruppenname] sAppKey from AldeTra.INI. If the key is missing and vSetDefault is
    ''' not empty, the default is returned and also written back, so later reads find it. With an
    ''' empty default nothing is written and "" is returned. The result is "" after an exception.
    ''' </summary>
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, vSetDefault As Object) As String
        Dim bupfer As String               ' Puffer für die Ausgabe der Funktion GetPrivateProfileString
        Dim defaultbuffer As String         ' Defaultwert für den Fall, dass der gesuchte Wert nicht gefunden wird
        Dim bufferlen As Integer            ' Länge des Puffers
        Dim iRueck As Integer               ' Rückgabewert von WritePrivateProfileString bzw. GetPrivateProfileString
        Dim sIniFile As String

        Bechwin_Eintrag = ""

        Try
            sIniFile = "AldeTra.INI"

            ' Zuerst mal einen extrem großen Puffer schaffen. Eine Rueckgabe von 2000 Zeichen sollte ausreichen.
            bupfer = New String(Chr(0), 2000)

            ' Standard-Rückgabestring, falls der angefragte Eintrag nicht gefunden wurde!
            defaultbuffer = "Entry Not Found"

            ' Länge des Puffers ermitteln
            bufferlen = Len(bupfer)

            ' Nun den angegebenen Eintrag aus der Ini-Datei lesen!
            iRueck = GetPrivateProfileString(sAppGruppenname, sAppKey, defaultbuffer, bupfer, bufferlen, sIniFile)

            ' Wenn Eintrag nicht gefunden wurde => Defaultwert zurueckgeben.
            If iRueck = 0 Or Left(bupfer, iRueck) = "Entry Not Found" Then
                ' A non-empty default turns this read into a read-and-initialise. For example,
                ' passing 1 stores "1".
                If vSetDefault.ToString() <> "" Then ' entscheidet den Modus
                    Bechwin_Eintrag = vSetDefault.ToString()
                    iRueck = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Bechwin_Eintrag = ""
                End If

            Else
                ' ansonsten den nur den Ergebniswert zurückgeben!
                bupfer = Left(bupfer, iRueck)
                Bechwin_Eintrag = bupfer

            End If

            Exit Function

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function
    '
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, vToSet As Object) As Integer
        Dim bupfer As String
        Dim iRueck As Integer = 0
        Dim sIniFile As String

        Try


            sIniFile = "AldeTra.INI"

            If vToSet Is Nothing Then
                Return iRueck
            End If
            bupfer = vToSet.ToString()

            iRueck = WritePrivateProfileString(sAppGruppenname, sAppKey, bupfer, sIniFile)


            Return iRueck

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
            Return iRueck
        End Try
    End Function
    ''' <summary>
    ''' Bechwin_Eintrag under the other name that callers read AldeTra.INI by.
    ''' </summary>
    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, vSetDefault As Object) As String
        Return Bechwin_Eintrag(sAppGruppenname, sAppKey, vSetDefault)
    End Function
    ''' <summary>
    ''' Bechwin_Schreiben under the other name that callers write AldeTra.INI by.
    ''' </summary>
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, vToSet As Object) As Integer
        Return Bechwin_Schreiben(sAppGruppenname, sAppKey, vToSet)
    End Function
    '
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        ' Encoding.Default is the system ANSI code page. Characters outside it are not preserved.
        Return Encoding.Default.GetBytes(str)
    End Function
    '
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        Dim sGruppe As String               ' Name der Gruppe in der INI-Datei
        Dim sEintrag As String              ' Name des Eintrages in der INI-Datei
        Dim defaultbuffer As String         ' Defaultwert für den Fall, dass der gesuchte Wert nicht gefunden wird
        Dim bufferlen As Integer            ' Länge des Puffers
        Dim iRueck As Integer               ' Rückgabewert von WritePrivateProfileString bzw. GetPrivateProfileString
        Dim sIniFile As String
        Dim Puffer As String                ' Puffer für die Ausgabe der Funktion GetPrivateProfileString

        WinPfad = ""

        On Error Resume Next


        sIniFile = "AldeTra.INI"

        ' Zuerst mal einen sehr großen Puffer schaffen. Eine Rueckgabe von 255 Zeichen sollte ausreichen.
        sGruppe = "Datei Verzeichnisse"
        sEintrag = Trim(sKennung)
        Puffer = New String(Chr(0), 255)    ' Platz für Eintrag der Datenbank
        defaultbuffer = "Entry Not Found"   ' Standard-Rückgabestring, falls der angefragte Eintrag nicht gefunden wurde!
        bufferlen = Len(Puffer)             ' Länge des Puffers ermitteln

        ' Nun den angegebenen Verzeichniseintrag aus der Ini-Datei lesen!
        iRueck = GetPrivateProfileString(
            sGruppe,
            sEintrag,
            defaultbuffer,
            Puffer,                         ' Puffer übergeben
            bufferlen,                      ' Länge des Puffers übermitteln
            sIniFile)


        ' Wenn Verzeichnis nicht gefunden wurde => Ausgabe auf Bildschirm.
        If Left(Puffer, iRueck) = "Entry Not Found" Then
            If Not bNoMsgIfNotFound Then
                MsgBox("Eintrag '" & sEintrag & "=' oder Gruppe [" & sGruppe & "] oder Datei '" & sIniFile & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
            Exit Function
        ElseIf iRueck > 0 Then
            ' ansonsten den nur den Ergebniswert (HyperDirectory), welcher iRueck-Bytes lang ist, zurückgeben.
            Puffer = Left(Puffer, iRueck)
            ' "C:\Daten" becomes "C:\Daten\". A bare drive such as "D:" is left unchanged.
            If Right(Puffer, 1) <> ":" And Right(Puffer, 1) <> "\" Then
                Puffer = Puffer & "\"
            End If

            ' InNetwork is only ever set to True here. Once it is set, later calls skip this
            ' check.
            If InNetwork = False Then ' Beim ersten Aufruf dem Programm noch mitteilen, ob wir im Netz sind!
                ' Drive type 4 or a leading "\\" marks network mode. Otherwise a non-empty [SYS]
                ' Netz entry does.
                If GetDriveType(Left(Puffer, 2)) = 4 Or Left(Puffer, 2) = "\\" Then
                    InNetwork = True
                Else
                    If Bechwin_Eintrag("SYS", "Netz", "") <> "" Then
                        InNetwork = True
                    End If
                End If
            End If

            WinPfad = Puffer
        End If
    End Function
    '
    Public Function GetTempFileName(Optional sTeilName4Sql As String = "") As String
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function
    '
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional parTeilName4Sql As String = "") As String
        'Puffer auf 255 Zeichen festlegen, da eine Rückgabe von GetTempFile-Name
        'maximal 255 Zeichen lang sein kann.
        'Bei einer anderen Initialisierung werden eventuell nicht alle Zeichen ausgeben
        Dim sFile As String = New String(Chr(0), 255)

        'Funktionsaufruf, wobei der Puffer wie Speicheradresse übergeben wird
        'Achtung: DIM in Form: TempFileName(255) AS Byte FÜR Kompatibilität Windows95/98
        GetWinApiTempFileName(Environ("tmp"), "~Bec", 0, sFile)

        'Bei Windows NT wird im zurückgegebenen String an versch. Stellen das ASCII-Zeichen
        'Nullbinärzahl angehängt.
        If InStr(sFile, Chr(0)) > 0 Then
            ' Everything from the first nul onward is padding from the fixed buffer.
            sFile = Left(sFile, InStr(sFile, Chr(0)) - 1)
        End If


        'Bei SQL-Abfragen muss die Tempdatei (wegen der Maximalen Länge) etwas kürzer sein
        If BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS And parDontUseWrapper = False Then
            If IO.File.Exists(sFile) Then IO.File.Delete(sFile)
            Randomize()
            sFile = Environ("tmp")
            If Right(sFile, 1) <> "\" Then
                sFile = sFile & "\"
            End If
            sFile = sFile & "~Bec" & Format(Now, "yyMMddHHmmss")
            If (parTeilName4Sql <> "") Then
                sFile = sFile & parTeilName4Sql & ".tmp"
            Else
                sFile = sFile & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
        End If


        Return sFile
    End Function
    '03.08.2012
    ' Panikattacke: Sicherstellen, dass die Location (die der Benutzer ggf. aus seinem Ini-File heraus übergeben hat, sinnvoll auf den aktuell vorhandenen Bildschirm(en) sichtbar ist.
    ' https://stackoverflow.com/questions/18289574/is-my-form-visible-on-any-screen
    Public Function IsVisibleOnAnyScreen(Rect As Rectangle) As Boolean
        For Each scrn As Screen In Screen.AllScreens
            If scrn.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function
    '03.08.2012
    ' Baue mal einen String: Left;Top;Width;Height als Einstellungs-String auf!
    Public Function BuildSettingsStringOfForm(parForm As Form) As String
        Dim strSettings As String
        If parForm.WindowState = FormWindowState.Maximized Then
            strSettings = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            strSettings = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
        Return strSettings
    End Function
    'Die Maße des Formulars bzw. der Spalten bzw. der AVADesktopLeiste aus einem String Left, Top, Width, Height und (WindowsState)
    Public Sub LoadSettingStringToForm(parForm As Form, parStr As String)
        On Error Resume Next
        Dim myFinalString As String = parStr
        If myFinalString.Contains(";") Then ' dann sollte es ein Setting-String sein
            Dim arrStrings As String()
            arrStrings = myFinalString.Split(New Char() {";"c})
            If (arrStrings.Length >= 4) Then
                Dim parLeft As Integer = Integer.Parse(arrStrings(0))
                Dim parTop As Integer = Integer.Parse(arrStrings(1))
                Dim parWidth As Integer = Integer.Parse(arrStrings(2))
                Dim parHeight As Integer = Integer.Parse(arrStrings(3))
                Dim myRect = New Rectangle(parLeft, parTop, parWidth, parHeight)

                ' Bounds are applied only if the window would be visible somewhere, so an
                ' off-screen saved position keeps the current bounds.
                If ModBpIniNET.IsVisibleOnAnyScreen(myRect) Then
                    parForm.Left = parLeft
                    parForm.Top = parTop
                    parForm.Width = parWidth
                    parForm.Height = parHeight
                End If

                ' Exactly 5 fields with a fifth that is not empty maximize. This runs after the
                ' bounds, so restoring later returns to them.
                If (arrStrings.Length = 5) AndAlso arrStrings(4).Trim() <> "" Then ' enthaelt das maximized-Flag
                    parForm.WindowState = FormWindowState.Maximized
                End If

            End If
        End If

    End Sub ' LoadSettingStringToForm
    '04.01.2011
    Public Function ReplaceUmlaute(parStrOriginal As String, parDoMsgBoxForDebug As Boolean) As String
        Dim myStr As String = parStrOriginal
        If (parDoMsgBoxForDebug) Then
            MsgBox(myStr)
        End If
        If (myStr.Contains("Ü")) Then
            myStr = myStr.Replace("Ü", "Ue")
        End If
        If (myStr.Contains("ü")) Then
            myStr = myStr.Replace("ü", "ue")
        End If
        If (myStr.Contains("Ä")) Then
            myStr = myStr.Replace("Ä", "Ae")
        End If
        If (myStr.Contains("ä")) Then
            myStr = myStr.Replace("ä", "ae")
        End If
        If (myStr.Contains("Ö")) Then
            myStr = myStr.Replace("Ö", "Oe")
        End If
        If (myStr.Contains("ö")) Then
            myStr = myStr.Replace("ö", "oe")
        End If
        If (myStr.Contains("ß")) Then
            myStr = myStr.Replace("ß", "ss")
        End If

        If (parDoMsgBoxForDebug) Then
            MsgBox(myStr)
        End If

        Return myStr
    End Function
    '
    '16.02.2011
    Public Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String
        Dim sIniPfad As String
        Static sStaticLizPfad As String = ""
        '
        sIniPfad = ""
        If bInitStatic Then
            sStaticLizPfad = ""
        End If
        '
        If sStaticLizPfad = "" Then
            '
            sStaticLizPfad = WinPfad("LIZENZ")
            ' LIZENZ_A overrides LIZENZ, but only when that directory exists.
            sIniPfad = Bechwin_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
            If (sIniPfad <> "") Then
                If Right(sIniPfad, 1) <> "\" And Right(sIniPfad, 1) <> ":" Then
                    sIniPfad = sIniPfad & "\"
                End If
                If System.IO.Directory.Exists(sIniPfad) Then
                    sStaticLizPfad = sIniPfad
                End If
            End If
        End If
        '
        LizPfad4USER = sStaticLizPfad
        '
    End Function
    '
    '06.07.2011
    Function Left(sText As String, nLen As Integer) As String  ' Short-Version LEFT (ansi)
        Try
            If (sText Is Nothing = False) Then
                If (nLen > sText.Length) Then
                    nLen = sText.Length
                End If
                Left = sText.Substring(0, nLen)
            Else
                Left = ""
            End If
        Catch
            Left = ""
        End Try
    End Function
    '06.07.2011
    Function Right(sText As String, nLen As Integer) As String  ' Short-Version RIGHT (ansi)
        Try
            If (sText Is Nothing = False) Then
                If (nLen > sText.Length) Then
                    nLen = sText.Length
                End If
                Right = sText.Substring(sText.Length - nLen)
            Else
                Right = ""
            End If
        Catch
            Right = ""
        End Try
    End Function
    '18.10.2011
    Private sVersNET As String = ""
    ''' <summary>
    ''' True when [INTERN] TestVers equals sInternTestVers_Wanted. An empty wanted value is always
    ''' True and does not read the INI.
    ''' </summary>
    Public Function bIsNewVers(Optional sInternTestVers_Wanted As String = "", Optional bSetGlobaleVari As Boolean = False) As Boolean
        Dim sVers As String
        ' Ohne Angabe einer gesuchten Vers. greift immer der Single-Version-Ansatz
        If (sInternTestVers_Wanted = "") Then
            Return True
        End If
        '
        ' Globale Testvers. auslesen!
        If sVersNET <> "" Then
            ' "NO_TESTVERS" records that the INI had no value, so the INI is read only once.
            If sVersNET = "NO_TESTVERS" Then
                sVers = ""
            Else
                sVers = sVersNET
            End If
        Else
            sVers = ModBpIniNET.Bechwin_Eintrag("INTERN", "TestVers", "")
        End If
        '
        bIsNewVers = (sVers = sInternTestVers_Wanted)
        sVersNET = sVers
        If sVersNET = "" Then
            sVersNET = "NO_TESTVERS"
        End If
    End Function
    '
End Module
