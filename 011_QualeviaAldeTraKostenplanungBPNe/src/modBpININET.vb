' Reads and writes AldeTra.INI entries through GetPrivateProfileString and
' WritePrivateProfileString, treating the "Entry Not Found" default as the sign of a missing
' entry. Calletra_Eintrag writes a non-empty default back through Calletra_Schreiben, so reading
' can create entries. WinPfad, LizPfad4USER and bIsNewVers build on it; the latter two cache in
' static locals, and WinPfad can switch the shared bImNetz flag on. The rest builds temp file
' names, stores form bounds as semicolon strings, transliterates umlauts, and supplies
' null-tolerant Left and Right helpers.
Option Explicit On
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.DB

Public Module ModBpIniNET

    ''' <summary>
    ''' Returns the entry's value; if it is missing, vSetDefault's text is returned and also
    ''' written, while an empty default returns "" and writes nothing. vSetDefault must not be
    ''' Nothing, since its ToString is called, and any exception shows a message box and leaves "".
    ''' </summary>
    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String

        Dim nChainLen As Integer                          'Länge des Chain
        Dim sChain As String                              'Rückgabe Eintrag
        Dim sDefaultChain As String                       'gewünschter Defaultwert
        Dim sIniFileName As String                        'AldeTra.INI

        Calletra_Eintrag = ""
        Try
            sIniFileName = "AldeTra.INI"

            sChain = New String(Chr(0), 2000)             'zusammen 2000 Zeichen vorbereiten (Needed, because otherwise the last char of the API string is omitted)
            sDefaultChain = "Entry Not Found"             'Default for zurückgelieferten Parameter

            nChainLen = GetPrivateProfileString(sAppGruppenname, sAppKey, sDefaultChain, sChain, Len(sChain), sIniFileName)
            ' Zero length also covers an existing but empty entry such as "Key=", so it gets
            ' overwritten with a non-empty default.
            If nChainLen = 0 Or Left(sChain, nChainLen) = "Entry Not Found" Then
                If vSetDefault.ToString() <> "" Then
                    Calletra_Eintrag = vSetDefault.ToString()
                    ' Calletra_Schreiben reports its own exceptions, so a failed write still
                    ' returns the default.
                    nChainLen = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Calletra_Eintrag = ""
                End If
            Else
                ' nChainLen counts only copied characters, so this drops the null padding, e.g.
                ' "C:\X" has length 4.
                sChain = Left(sChain, nChainLen)
                Calletra_Eintrag = sChain                      'Function-Return = gelesener Wert!
            End If

        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns WritePrivateProfileString's result, or 0 without writing when vToSet is Nothing or
    ''' an exception occurs.
    ''' </summary>
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer
        'rückgabe Anzahl geschriebener Zeichen

        Dim sWert As String                               'in Konf.file zu schreibender Wert
        Dim sIniFileName As String

        Calletra_Schreiben = 0                             'Funtion - Return Preset   
        Try
            sIniFileName = "AldeTra.INI"
            If vToSet Is Nothing Then
                Exit Function
            Else
                sWert = vToSet.ToString()
            End If
            Calletra_Schreiben = WritePrivateProfileString(sAppGruppenname, sAppKey, sWert, sIniFileName)
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
        End Try
    End Function

    'WORKAROUND FÜR KOMPATIBELE NAMEN
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Return Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns the path under the trimmed sKennung with a backslash appended unless it ends in ':'
    ''' or '\', e.g. "D:\Daten" becomes "D:\Daten\" and "D:" stays "D:"; a missing entry returns ""
    ''' and shows a message unless bNoMsgIfNotFound is True.
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        'Ermittlung des Pfades eines logischen Laufwerkes aus der Datei AldeTra.INI
        Dim nChainLen As Integer                          'Länge des Chain
        Dim sChain As String                              'Rückgabe Eintrag
        Dim sKeyGrp As String                             'Ini-Gruppenname ("Datei Verzeichnisse")
        Dim sKey As String                                'key (um was es sich handelt)
        Dim sDefaultChain As String                       'gewünschter Defaultwert
        Dim sIniFileName As String                        'Conf.-File AldeTra.INI

        WinPfad = ""
        ' Failing statements are skipped, so an error leaves "" unless the last step was reached.
        On Error Resume Next

        sIniFileName = "AldeTra.INI"
        sKeyGrp = "Datei Verzeichnisse"           'Konstant für alle Laufwerke
        sKey = Trim(sKennung)                            'Keys: FOR-VERO,BLO-VEROMEM,BLO-VER2,BLO-VERREST,...            
        sChain = New String(Chr(0), 255)                 'zusammen 255 Zeichen vorbereiten
        sDefaultChain = "Entry Not Found"                'Default für zurückgelieferten Parameter

        nChainLen = GetPrivateProfileString(sKeyGrp, sKey, sDefaultChain, sChain, Len(sChain), sIniFileName)

        ' Only the marker counts as missing. An existing but empty entry shows no message and comes
        ' back as "".
        If Left(sChain, nChainLen) = "Entry Not Found" Then
            If Not bNoMsgIfNotFound Then
                MsgBox("Eintrag '" & sKey & "'=.. oder Gruppe [" & sKeyGrp & "] oder Datei '" & sIniFileName & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
        ElseIf nChainLen > 0 Then
            sChain = Left(sChain, nChainLen)
            'auf :oder \ am Ende prüfen (ansonsten \ anhängen
            If Right(sChain, 1) <> ":" And Right(sChain, 1) <> "\" Then
                sChain = sChain & "\"
            End If
            ' This code only sets bImNetz to True, so once network mode is detected later calls
            ' skip the check.
            If bImNetz = False Then
                Dim sLW As String = Left(sChain, 2)
                ' sLW is e.g. "D:" for a drive path; a path starting with "\\" counts as network
                ' without the drive-type result.
                If GetDriveType(sLW) = 4 Or Left(sChain, 2) = "\\" Then      'DRIVE_REMOTE
                    bImNetz = True                      'bei dieser Anwendung können wir per Konstante wählen...
                Else
                    'neu 21.4.2016: einfach mal Netzbetrieb feststellen getrennt für Umdruck
                    sKeyGrp = "SYS"
                    sKey = "Netz"
                    ' Any non-empty Netz value in [SYS] turns network mode on; the empty default
                    ' keeps a missing key from being written.
                    If Calletra_Eintrag(sKeyGrp, sKey, "") <> "" Then
                        bImNetz = True                      'bei dieser Anwendung können wir per Konstante wählen...
                    End If
                End If
            End If

            WinPfad = sChain                           'Function-Return = gelesener Pfad bei Kennung
        End If

    End Function

    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function

    '***************************************************
    ' Thema: Tempfile (Zufallsname) erstellen
    '---------------------------------------------------
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String
        'Zweck : Erzeugt einen Dateinamen in Windowstemp für temporäre Dateien
        'Returns: OK    -> Filename
        '         Fehler -> Leerstring
        Dim sName As String
        Dim strTempPfad As String
        Dim strTempDatei As String
        sName = New String(vbNullChar, 255)    'Null-Strings aneinanderreihen
        strTempPfad = Environ("tmp")
        strTempDatei = "~Bec"
        ' Fills the null buffer with a name in the folder from the tmp environment variable,
        ' prefixed ~Bec.
        GetWinApiTempFileName(strTempPfad, strTempDatei, 0, sName)
        If InStr(sName, vbNullChar) > 0 Then sName = Left(sName, InStr(sName, vbNullChar) - 1)
        'BPDBENGINE -> GeneralDataBaseModelClient.vb, daselbst braucht man den TempFilenamen für sich...
        If BPDBEngine.GETDBMode() > 1 And Not parDontUseWrapper Then
            'In DB und jetzt auch Datenbankumgebung müssen wir sowas nachbilden, ABER nur für die
            'IM WRAPPER ALS SQL-STATEMENTS ablaufenden WinApi-Aufrufe für Temp-Dateien...
            'SIEHE auch in: Bpdbfunktionen_Acg.vb Public Sub GETALLTABCONTENT...
            If IO.File.Exists(sName) Then IO.File.Delete(sName)
            ' In database mode above 1, unless parDontUseWrapper is set, the API name is dropped
            ' and a new one is built without creating a file.
            Randomize()
            sName = Environ("tmp")  'Z.B. C:\WINDOWS\Temp
            If Right(sName, 1) <> "\" Then sName = sName + "\"
            ' The 12-digit time goes down to seconds, so two calls in one second with the same
            ' parTeilName4Sql get the same name.
            sName = sName + "~Bec" + Format(Now, "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sName = sName + parTeilName4Sql + ".tmp"
            Else
                ' Rnd is in [0,1), so this adds up to five rounded digits, e.g. 0.12346 gives
                ' "1235", and values under 0.00005 give none.
                sName = sName + Format(Rnd() * 10000, "#####") + ".tmp"
            End If
        End If
        sGetTempFileName = sName
    End Function

    ''' <summary>
    ''' A rectangle only partly on some screen's working area still counts as visible.
    ''' </summary>
    Public Function IsVisibleOnAnyScreen(Rect As Rectangle) As Boolean
        'die Positionen/Größe der Forms sollen erhalten bleiben, aber nur wenn das auch einen Sinn macht
        'sonst Defaults zulassen...
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Produces e.g. "100;50;800;600"; a maximized form stores RestoreBounds plus a fifth field,
    ''' which LoadSettingStringToForm reads back as maximized.
    ''' </summary>
    Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        If parForm.WindowState = FormWindowState.Maximized Then
            BuildSettingsStringOfForm = CStr(parForm.RestoreBounds.Left) & ";" & CStr(parForm.RestoreBounds.Top) & ";" & CStr(parForm.RestoreBounds.Width) & ";" & CStr(parForm.RestoreBounds.Height) & ";maximized"
        Else
            BuildSettingsStringOfForm = CStr(parForm.Left) & ";" & CStr(parForm.Top) & ";" & CStr(parForm.Width) & ";" & CStr(parForm.Height)
        End If
    End Function

    Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Outside IsDesignNET, a non-numeric field leaves its variable at 0 and the remaining
        ' steps still run.
        If Not modDebug.IsDesignNET() Then
            On Error Resume Next
        End If
        Dim sSettings As String = parStr
        If sSettings.Contains(";") Then
            Dim arrWerte() As String = sSettings.Split(";"c)
            If arrWerte.Length >= 4 Then
                Dim nLeft As Integer = Integer.Parse(arrWerte(0))
                Dim nTop As Integer = Integer.Parse(arrWerte(1))
                Dim nWidth As Integer = Integer.Parse(arrWerte(2))
                Dim nHeight As Integer = Integer.Parse(arrWerte(3))
                Dim rectForm As New Rectangle(nLeft, nTop, nWidth, nHeight)
                ' Bounds from a monitor no longer attached are not applied, but the maximized
                ' state is still restored.
                If IsVisibleOnAnyScreen(rectForm) Then
                    parForm.Left = nLeft
                    parForm.Top = nTop
                    parForm.Width = nWidth
                    parForm.Height = nHeight
                End If
                ' Exactly five fields mean maximized, unless the fifth field is empty.
                If arrWerte.Length = 5 AndAlso arrWerte(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' E.g. "Größe Übersicht" becomes "Groesse Uebersicht"; parDoMsgBoxForDebug shows the text
    ''' before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim sText As String = parStrOriginal
        If parDoMsgBoxForDebug Then
            MsgBox(sText)
        End If
        If sText.Contains("Ü") Then
            sText = sText.Replace("Ü", "Ue")
        End If
        If sText.Contains("ü") Then
            sText = sText.Replace("ü", "ue")
        End If
        If sText.Contains("Ä") Then
            sText = sText.Replace("Ä", "Ae")
        End If
        If sText.Contains("ä") Then
            sText = sText.Replace("ä", "ae")
        End If
        If sText.Contains("Ö") Then
            sText = sText.Replace("Ö", "Oe")
        End If
        If sText.Contains("ö") Then
            sText = sText.Replace("ö", "oe")
        End If
        If sText.Contains("ß") Then
            sText = sText.Replace("ß", "ss")
        End If
        If parDoMsgBoxForDebug Then
            MsgBox(sText)
        End If
        Return sText
    End Function

    ''' <summary>
    ''' Caches the license directory for the process, and bInitStatic forces a re-read. LIZENZ_A
    ''' replaces the WinPfad("LIZENZ") result, after a backslash is added, only if that directory
    ''' exists. An empty result is not cached, so a missing entry is read again on every call.
    ''' </summary>
    Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String
        Dim sLizPfadA As String = ""
        Static sLizPfad As String = ""

        If bInitStatic Then
            sLizPfad = ""
        End If
        If sLizPfad = "" Then
            sLizPfad = WinPfad("LIZENZ", False)
            sLizPfadA = Calletra_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
            If sLizPfadA <> "" Then
                If Right(sLizPfadA, 1) <> "\" And Right(sLizPfadA, 1) <> ":" Then
                    sLizPfadA = sLizPfadA & "\"
                End If
                If System.IO.Directory.Exists(sLizPfadA) Then
                    sLizPfad = sLizPfadA
                End If
            End If
        End If
        Return sLizPfad
    End Function

    ''' <summary>
    ''' Nothing gives "", an overlong length is clamped, e.g. Left("AB", 5) = "AB", and a negative
    ''' length makes Substring throw, which returns "".
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length Then
                    nLen = sText.Length
                End If
                Return sText.Substring(0, nLen)
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes from the end, e.g. Right("ABC", 2) = "BC".
    ''' </summary>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length Then
                    nLen = sText.Length
                End If
                Return sText.Substring(sText.Length - nLen)
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True when no version is requested, otherwise only when INTERN/TestVers equals the argument.
    ''' "NO_TESTVERS" caches an empty value, so the file is read once per process; e.g. with
    ''' TestVers=B, "A" gives False and "B" True without re-reading.
    ''' </summary>
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        Dim sTestVers As String
        Dim bRet As Boolean
        Static sTestVersStatic As String

        If sInternTestVers_Wanted = "" Then
            bRet = True
        Else
            If sTestVersStatic <> "" Then
                If sTestVersStatic = "NO_TESTVERS" Then
                    sTestVers = ""
                Else
                    sTestVers = sTestVersStatic
                End If
            Else
                sTestVers = Calletra_Eintrag("INTERN", "TestVers", "")
            End If
            If sTestVers = sInternTestVers_Wanted Then
                bRet = True
            End If
            sTestVersStatic = sTestVers
            If sTestVersStatic = "" Then
                sTestVersStatic = "NO_TESTVERS"
            End If
        End If
        bIsNewVers = bRet
    End Function

End Module
