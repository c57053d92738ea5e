' Reads and writes keys in AldeTra.INI through the profile-string wrappers in KonstantenNET. On
' top of these it resolves directory entries, the license path and a test-version switch.
' Bechwin_Eintrag calls Bechwin_Schreiben to store defaults. WinPfad reads the "Datei
' Verzeichnisse" group and may set the shared flag KonstantenNET.bImNetz. LizPfad4USER and
' bIsNewVers keep their answers in Static locals until reset. Further helpers build temp file
' names, save and restore form bounds as text, and replace umlauts. Calls to Left and Right inside
' the module go to its own versions, which accept Nothing and over-long lengths.
Imports Qualevia.Allgemein.DB
Public Module ModBpIniNET
    ''' <summary>
    ''' Reads a key from AldeTra.INI. A zero-length result, or the sentinel "Entry Not Found",
    ''' counts as missing. A missing key with a non-empty default gets that default written back, so
    ''' later reads find it.
    ''' </summary>
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, _
                           ByRef sAppKey As String, vSetDefault As Object) As String

        Dim sAppInifile As String
        Dim sAppResult As String
        Dim nAppLen As Integer
        Dim sAppDefault As String


        Bechwin_Eintrag = ""
        Try

            sAppInifile = "AldeTra.INI"
            ' A buffer of 2000 NULs receives the value, and the returned count says how many of
            ' its characters are real.
            sAppResult = New String(Chr(0), 2000)
            sAppDefault = "Entry Not Found"
            'Anzahl zurückgeliefertr Zeichen wird bestimmt
            nAppLen = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, sAppDefault, sAppResult, Len(sAppResult), sAppInifile)

            ' A key that is present but has an empty value also gives a count of 0, so it is
            ' treated as missing.
            If nAppLen = 0 Or Left(sAppResult, nAppLen) = "Entry Not Found" Then
                If vSetDefault.ToString() <> "" Then
                    Bechwin_Eintrag = vSetDefault.ToString()
                    nAppLen = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Bechwin_Eintrag = ""
                End If
            Else
                'wie oben
                sAppResult = Left(sAppResult, nAppLen)
                Bechwin_Eintrag = sAppResult
            End If

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the text of vToSet under the key and returns the wrapper's result. Nothing writes
    ''' nothing and returns 0, and so does an exception after its message box.
    ''' </summary>
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, _
                             ByRef sAppKey As String, vToSet As Object) As Integer

        Dim nAppLen As Integer = 0
        Dim strTEMP As String
        Dim sAppInifile As String
        Try

            sAppInifile = "AldeTra.INI"

            If vToSet Is Nothing Then Return nAppLen
            strTEMP = vToSet.ToString()

            nAppLen = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, strTEMP, sAppInifile)

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)

        End Try

        Return nAppLen

    End Function

    ''' <summary>
    ''' Uses Encoding.Default, so the bytes depend on the runtime's default encoding rather than a
    ''' fixed code page.
    ''' </summary>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns the directory stored under the trimmed key in group "Datei Verzeichnisse". A found
    ''' path ends in "\" or ":". A missing key gives "" with a critical message unless
    ''' bNoMsgIfNotFound is True, and an empty value gives "" with no message. On Error Resume Next
    ''' lets a failing step be skipped instead of thrown.
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        'kann "Sys" "Prg" "Vor" "Temp" "Usr" "UsOwn" "Appl" enthalten oder einen Pfadstring
        Dim sAppGruppe As String
        Dim sAppSchlüssel As String
        Dim sAppNichtGefunden As String
        Dim sAppDefault As String
        Dim nAppLen As Integer
        Dim sAppInifile As String

        WinPfad = ""

        On Error Resume Next
        'brauche nur sSchlüssel für Windows Pfadbezeichnung(SYS,PRG,VOR,TEMP,USR,USROWN,APPL)
        sAppInifile = "AldeTra.INI"
        sAppGruppe = "Datei Verzeichnisse"
        sAppSchlüssel = Trim(sKennung)

        sAppDefault = New String(Chr(0), 255)

        sAppNichtGefunden = "Entry Not Found"

        nAppLen = KonstantenNET.GetPrivateProfileString(sAppGruppe, sAppSchlüssel, _
                     sAppNichtGefunden, sAppDefault, Len(sAppDefault), sAppInifile)

        'Entry Not Found suchen mit left, weil immer ein Return mitkommen kann 
        'und in diesem Fall nicht exakt mit -> Entry Not Found verglichen werden kann
        If Left(sAppDefault, nAppLen) = "Entry Not Found" Then
            If bNoMsgIfNotFound = False Then
                MsgBox("Eintrag '" & sAppSchlüssel & "'=.. oder Gruppe [" & sAppGruppe & "] oder Datei '" & sAppInifile & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
        ElseIf nAppLen > 0 Then
            sAppDefault = Left(sAppDefault, nAppLen)

            'ist am Schluß ein "\" dann ist alles OK ansonsten wird "\" drangehängt
            If Right(sAppDefault, 1) <> ":" And Right(sAppDefault, 1) <> "\" Then
                sAppDefault = sAppDefault + "\"
            End If
            ' Checked only while the shared flag is still False. Drive type 4 or a UNC prefix "\\"
            ' sets the flag; failing that, a non-empty SYS/Netz entry does. Nothing here sets it
            ' back to False.
            If KonstantenNET.bImNetz = False Then
                'Test-Ist die Datei im Netz auch im Netz
                If KonstantenNET.GetDriveType(Left(sAppDefault, 2)) = 4 Or Left(sAppDefault, 2) = "\\" Then
                    KonstantenNET.bImNetz = True
                Else
                    If Bechwin_Eintrag("SYS", "Netz", "") <> "" Then
                        KonstantenNET.bImNetz = True
                    End If
                End If
            End If
            WinPfad = sAppDefault
        End If
    End Function

    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function

    ''' <summary>
    ''' Gets a name from the temp-file API in %tmp% and cuts it at the first NUL. With DB mode above
    ''' 1 and parDontUseWrapper False, that file is deleted and a new name is built instead. The new
    ''' name is %tmp% plus "\" if needed, then "~Bec", then the current time as twelve digits
    ''' yyMMddHHmmss. After that comes parTeilName4Sql, or a random number below 10000, and finally
    ''' ".tmp".
    ''' </summary>
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False _
                               , Optional ByVal parTeilName4Sql As String = "") As String
        Dim strpfad As String
        Dim strTmpDir As String
        Dim strpref As String

        strpfad = New String(Chr(0), 255)
        strTmpDir = Environ("tmp")
        'strpref sollte gemäss API-Doku nicht mehr als 3 Zeichen sein
        strpref = "~Bec"
        KonstantenNET.GetWinApiTempFileName(strTmpDir, strpref, 0, strpfad)
        If InStr(strpfad, Chr(0)) > 0 Then
            strpfad = Left(strpfad, InStr(strpfad, Chr(0)) - 1)
        End If


        If BPDBEngine.GETDBMode() > 1 And parDontUseWrapper = False Then
            If IO.File.Exists(strpfad) Then IO.File.Delete(strpfad)
            'WICHTIG: im WRAPPER die GETTEMPFILENAME-Ersatzfunktion gebraucht.
            Randomize()
            strpfad = Environ("tmp")
            If Right(strpfad, 1) <> "\" Then
                strpfad = strpfad & "\"
            End If
            strpfad = strpfad & "~Bec" & Format(Now, "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                strpfad = strpfad & parTeilName4Sql & ".tmp"
            Else
                strpfad = strpfad & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
        End If
        sGetTempFileName = strpfad
    End Function

    ''' <summary>
    ''' True when the rectangle overlaps the working area of at least one screen, even by a small
    ''' part. LoadSettingStringToForm uses it to skip bounds that lie off every screen.
    ''' </summary>
    Public Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean

        Dim scr As Screen

        '/// Is this location on _any_ screen?
        For Each scr In Screen.AllScreens
            If scr.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next scr

        Return False

    End Function

    ''' <summary>
    ''' When maximized, stores RestoreBounds so the normal size is kept, e.g.
    ''' "100;50;800;600;maximized". Otherwise it stores the current "Left;Top;Width;Height".
    ''' </summary>
    Public Function BuildSettingsStringOfForm(parForm As Form) As String

        If parForm.WindowState = FormWindowState.Maximized Then
            BuildSettingsStringOfForm = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            BuildSettingsStringOfForm = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function


    ''' <summary>
    ''' Parses the format written by BuildSettingsStringOfForm. With a debugger attached, errors
    ''' such as a non-numeric field are thrown; otherwise On Error Resume Next moves past them.
    ''' Fewer than four fields change nothing.
    ''' </summary>
    Public Sub LoadSettingStringToForm(parForm As Form, parStr As String)
        If modDebug.IsDesignNET() = False Then On Error Resume Next
        Dim strTmp As String = parStr
        If strTmp.Contains(";") Then
            Dim A() As String = strTmp.Split(";")

            If A.Length >= 4 Then
                Dim intLeft As Integer = Integer.Parse(A(0))
                Dim intTop As Integer = Integer.Parse(A(1))
                Dim intWidth As Integer = Integer.Parse(A(2))
                Dim intHeight As Integer = Integer.Parse(A(3))

                Dim rectTmp As New Rectangle(intLeft, intTop, intWidth, intHeight)
                ' Bounds are applied only if the rectangle touches some screen; otherwise the form
                ' keeps its current position and size.
                If IsVisibleOnAnyScreen(rectTmp) = True Then
                    parForm.Left = intLeft
                    parForm.Top = intTop
                    parForm.Width = intWidth
                    parForm.Height = intHeight
                End If

                ' A fifth field that is not empty maximizes, not only the word "maximized".
                ' Maximizing happens even when the bounds were dropped.
                If A.Length = 5 AndAlso A(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces Ü, ü, Ä, ä, Ö, ö and ß with two-letter forms, e.g. "Größe" becomes "Groesse". With
    ''' parDoMsgBoxForDebug the text is shown before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(parStrOriginal As String, parDoMsgBoxForDebug As Boolean) As String
        Dim strErsatz As String = parStrOriginal

        If parDoMsgBoxForDebug Then MsgBox(strErsatz)

        If strErsatz.Contains("Ü") Then strErsatz = strErsatz.Replace("Ü", "Ue")
        If strErsatz.Contains("ü") Then strErsatz = strErsatz.Replace("ü", "ue")

        If strErsatz.Contains("Ä") Then strErsatz = strErsatz.Replace("Ä", "Ae")
        If strErsatz.Contains("ä") Then strErsatz = strErsatz.Replace("ä", "ae")

        If strErsatz.Contains("Ö") Then strErsatz = strErsatz.Replace("Ö", "Oe")
        If strErsatz.Contains("ö") Then strErsatz = strErsatz.Replace("ö", "oe")

        If strErsatz.Contains("ß") Then strErsatz = strErsatz.Replace("ß", "ss")


        If parDoMsgBoxForDebug Then MsgBox(strErsatz)

        Return strErsatz
    End Function


    ''' <summary>
    ''' Keeps the license path in a Static local, and bInitStatic True clears it to force a new
    ''' read. A LIZENZ_A entry wins when its directory exists after a "\" is added; otherwise
    ''' WinPfad("LIZENZ") is kept. An empty result is not cached, so the next call reads again.
    ''' </summary>
    Public Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String
        'diese funktion holt den lizenzpfad
        Static sLizPfad As String = ""
        Dim st As String = ""

        If bInitStatic = True Then sLizPfad = ""

        If sLizPfad = "" Then
            sLizPfad = WinPfad("LIZENZ")
            st = Bechwin_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
            If st <> "" Then
                If Right(st, 1) <> "\" And Right(st, 1) <> ":" Then st = st & "\"

                If IO.Directory.Exists(st) Then
                    sLizPfad = st
                End If
            End If
        End If
        Return sLizPfad
    End Function

    ''' <summary>
    ''' A length past the end is clipped, Nothing gives "", and a negative length gives "" through
    ''' the Catch. For example, Left("abc", 5) returns "abc".
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then

                If nLen > sText.Length Then
                    nLen = sText.Length
                End If

                Return sText.Substring(0, nLen)
            Else
                Return ""
            End If

        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Follows the same rules as Left but counts from the end: Right("abc", 2) returns "bc" and
    ''' Right("abc", 9) returns "abc".
    ''' </summary>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then

                If nLen > sText.Length Then
                    nLen = sText.Length
                End If

                Return sText.Substring(sText.Length - nLen)
            Else
                Return ""
            End If

        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' An empty wanted value always gives True. Otherwise the INI key INTERN/TestVers is read once
    ''' and kept in a Static local, with "NO_TESTVERS" marking an empty value so it is not read
    ''' again. The result is True only when the stored value equals the wanted one. For example,
    ''' with TestVers "B", bIsNewVers("B") is True and bIsNewVers("C") is False.
    ''' </summary>
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        Static sInternTestVers_act As String
        Dim sAct As String

        If sInternTestVers_Wanted = "" Then
            bIsNewVers = True
        Else
            If sInternTestVers_act <> "" Then
                If sInternTestVers_act = "NO_TESTVERS" Then
                    sAct = ""
                Else
                    sAct = sInternTestVers_act
                End If
            Else
                sAct = Bechwin_Eintrag("INTERN", "TestVers", "")
            End If
            If sAct = sInternTestVers_Wanted Then
                bIsNewVers = True
            End If
            sInternTestVers_act = sAct
            If sInternTestVers_act = "" Then sInternTestVers_act = "NO_TESTVERS"
        End If
    End Function
End Module
