' Wraps the Windows private-profile API for one INI file and builds helpers on top of it.
' Calletra_Eintrag and Calletra_Schreiben read and write keys, while WinPfad, LizPfad4USER and
' bIsNewVers turn specific keys into directory paths or a cached version check. WinPfad also sets
' the shared bImNetz flag when a path lies on a network drive or the INI marks a network setup.
' The form placement helpers save bounds as a semicolon string and restore them only when the
' rectangle still meets a screen. The module's own Left and Right take over from the string
' functions for code inside it, clamping lengths and returning "" instead of throwing.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.IO
Imports Qualevia.Allgemein
Imports System.Drawing.Imaging

Public Module ModBpIniNET

    ''' <summary>
    ''' Reads a key from AldeTra.INI. If the key is missing and the default is not empty, the
    ''' default is returned and also written back, so the key exists on the next read. Returns ""
    ''' after showing a message if an exception occurs.
    ''' </summary>
    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String
        Dim retVal As String = ""

        Try
            Dim lpDest As String
            Dim ret As Integer
            Dim nFandFlag As String
            Dim lpFileName As String

            lpFileName = "AldeTra.INI"
            ' The 2000-character buffer caps the value length. The API fills it and returns the
            ' number of characters written, without the terminator.
            lpDest = New String(CChar(vbNullChar), 2000)
            ' The sentinel is passed as the API default, so a missing key comes back as this text
            ' and can be told apart from a real value.
            nFandFlag = "Entry Not Found"
            ' A file name without a path is resolved by the profile API in the Windows directory,
            ' not in the working directory.
            ret = GetPrivateProfileString(sAppGruppenname, sAppKey, nFandFlag, lpDest, Len(lpDest), lpFileName)
            ' An empty stored value (ret = 0) is handled like a missing key, so the default
            ' replaces it too. Example: the key is absent and the default is "5", so the sentinel
            ' comes back, "5" is returned and Key=5 is written.
            If ret = 0 Or Left(lpDest, ret) = nFandFlag Then
                If vSetDefault.ToString <> "" Then
                    retVal = vSetDefault.ToString
                    ' The write result is ignored, so the default is returned even when writing
                    ' fails.
                    ret = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    retVal = ""
                End If
            Else
                lpDest = Left(lpDest, ret)
                retVal = lpDest
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Writes the text of vToSet to the key, and the API creates the section and key if needed.
    ''' Returns the API result, which is nonzero on success, or 0 when vToSet is Nothing or an
    ''' exception was caught.
    ''' </summary>
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer
        Dim retVal As Integer = 0
        Try
            Dim sToSet As String
            Dim lpFileName As String

            lpFileName = "AldeTra.INI"
            If vToSet Is Nothing Then Return retVal '                                            exit!
            sToSet = vToSet.ToString
            retVal = WritePrivateProfileString(sAppGruppenname, sAppKey, sToSet, lpFileName)

        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Uses Encoding.Default, so the bytes depend on the platform's default encoding rather than a
    ''' fixed one.
    ''' </summary>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Looks up sKennung in the directory section and returns it with a trailing separator. It
    ''' returns "" when the key is missing, empty or fails, because On Error Resume Next suppresses
    ''' errors. Example: "D:\Daten" becomes "D:\Daten\", while "D:" stays "D:".
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        Dim sApp As String
        WinPfad = ""
        On Error Resume Next
        Dim lpFileName As String
        lpFileName = "AldeTra.INI"
        Dim nFandFlag As String
        Dim lpDefault As String
        Dim lpDest As String
        Dim ret As Integer
        lpDefault = "Datei Verzeichnisse"
        sApp = Trim(sKennung)
        lpDest = New String(CChar(vbNullChar), 255)
        nFandFlag = "Entry Not Found"
        ret = GetPrivateProfileString(lpDefault, sApp, nFandFlag, lpDest, Len(lpDest), lpFileName)
        ' A missing key returns the sentinel, and the message is shown unless bNoMsgIfNotFound is
        ' set. An empty value (ret = 0) skips both branches and yields "" without a message.
        If Left(lpDest, ret) = nFandFlag Then
            If Not bNoMsgIfNotFound Then
                MsgBox("Eintrag '" & sApp & "'=.. oder Gruppe [" & lpDefault & "] oder Datei '" & lpFileName & "' Nicht gefunden !", vbCritical, "INSTALLATIONS-FEHLER")
            End If
        ElseIf ret > 0 Then
            lpDest = Left(lpDest, ret)
            If Right(lpDest, 1) <> ":" And Right(lpDest, 1) <> "\" Then
                lpDest = lpDest & "\"
            End If
            ' bImNetz is shared module state. Once it is True it stays set, and later calls skip
            ' these checks.
            If Not bImNetz Then
                ' GetDriveType returns 4 for a remote drive, and a "\\" prefix marks a UNC path.
                ' Otherwise any non-empty Netz key in section SYS sets the flag.
                If GetDriveType(Left(lpDest, 2)) = 4 Or Left(lpDest, 2) = "\\" Then
                    bImNetz = True
                Else
                    'NICHT Netzlaufwerk
                    Dim V_sektion As String = "SYS"
                    Dim V_key As String = "Netz"
                    If Calletra_Eintrag(V_sektion, V_key, "") <> "" Then
                        'Netz config wurde in SYS ini erkannt
                        bImNetz = True
                    End If
                End If
            End If
            WinPfad = lpDest
        End If
        Return WinPfad
    End Function

    ''' <summary>
    ''' Always takes the database-mode branch of sGetTempFileName, because parDontUseWrapper stays
    ''' False.
    ''' </summary>
    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        'wrapper fct 
        Return sGetTempFileName(, sTeilName4Sql)
    End Function


    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String
        'gibt einen TempFileName aus %tmp% \~Bec + Datum assemblerzeut züruck
        'die MSSQL DB wrapper liest die datei und putted diese im "SELECT INTO FILE..."
        Dim retVal As String = New String(CChar(vbNullChar), 255)
        ' Asks the API for a unique name in %tmp% with prefix ~Bec; the result arrives in a
        ' null-padded buffer.
        Call GetWinApiTempFileName(Environ("tmp"), "~Bec", 0, retVal)
        ' Cuts the buffer at the first null, leaving only the path.
        If InStr(retVal, vbNullChar) > 0 Then retVal = Left(retVal, InStr(retVal, vbNullChar) - 1)

        ' When the database mode is above 1, the API name is dropped, its file is deleted and a
        ' timestamp-based name is built instead. Passing parDontUseWrapper keeps the API name.
        If DB.BPDBEngine.GETDBMode() > 1 And Not parDontUseWrapper Then
            If IO.File.Exists(retVal) Then IO.File.Delete(retVal)
            'from BPDBwrapper... own customize, dont use outher gettempname!
            Call Randomize()

            retVal = Environ("tmp")

            If Right(retVal, 1) <> "\" Then retVal = retVal & "\"

            ' Appends a 12-digit timestamp down to the second, so two calls in the same second
            ' differ only by the suffix below.
            retVal = retVal & "~Bec" & Format(Now, "yyMMddHHmmss")

            If parTeilName4Sql <> "" Then
                retVal = retVal & parTeilName4Sql & ".tmp"
            Else
                ' Rnd()*10000 formatted with "#####" gives up to five digits, or "" when it rounds
                ' to 0. Example: tmp "C:\Temp" gives "C:\Temp\~Bec", then 12 digits, then e.g.
                ' "4821", then ".tmp".
                retVal = retVal & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
            'from BPDBwrapper... own customize, dont use outher gettempname!
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Returns True when any part of Rect overlaps a screen's working area, so a window that is
    ''' mostly off-screen still counts as visible.
    ''' </summary>
    Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean
        For Each scr As Screen In Screen.AllScreens
            If scr.WorkingArea.IntersectsWith(Rect) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Produces "x;y;w;h", with ";maximized" added for a maximized form. For a maximized form
    ''' RestoreBounds is used, so the normal size is stored rather than the full-screen one.
    ''' Example: "10;20;800;600;maximized".
    ''' </summary>
    Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        If parForm.WindowState = FormWindowState.Maximized Then
            Return parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            Return parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function

    Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Errors are suppressed only outside the debugger. A malformed number then leaves that
        ' coordinate at 0 and execution continues.
        If IsDesignNET() = False Then
            On Error Resume Next
        End If
        Dim saveAndLoadStr As String = parStr
        If saveAndLoadStr.Contains(";") Then
            Dim aryPosStr() As String = saveAndLoadStr.Split(";"c)
            ' With fewer than four fields the form is left untouched.
            If aryPosStr.Length >= 4 Then
                Dim x As Integer = Integer.Parse(aryPosStr(0))
                Dim y As Integer = Integer.Parse(aryPosStr(1))
                Dim w As Integer = Integer.Parse(aryPosStr(2))
                Dim h As Integer = Integer.Parse(aryPosStr(3))
                Dim tstScreen As New Rectangle(x, y, w, h)

                ' The bounds are applied only if the rectangle meets some screen, so a position
                ' saved on a monitor that is no longer present is ignored.
                If IsVisibleOnAnyScreen(tstScreen) Then
                    parForm.Left = x
                    parForm.Top = y
                    parForm.Width = w
                    parForm.Height = h
                End If

                ' A fifth field that is not empty means maximized, even when the bounds
                ' were skipped.
                If aryPosStr.Length = 5 AndAlso aryPosStr(4).Trim() <> "" Then 'maximized shows array size of 5, not maximized: 4
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces German umlauts and ß with two-letter spellings, e.g. "Größe" becomes "Groesse".
    ''' With parDoMsgBoxForDebug the text is shown before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim result As String = parStrOriginal
        If parDoMsgBoxForDebug Then MsgBox(result)
        If result.Contains("Ü") Then result = result.Replace("Ü", "Ue")
        If result.Contains("ü") Then result = result.Replace("ü", "ue")
        If result.Contains("Ä") Then result = result.Replace("Ä", "Ae")
        If result.Contains("ä") Then result = result.Replace("ä", "ae")
        If result.Contains("Ö") Then result = result.Replace("Ö", "Oe")
        If result.Contains("ö") Then result = result.Replace("ö", "oe")
        If result.Contains("ß") Then result = result.Replace("ß", "ss")
        If parDoMsgBoxForDebug Then MsgBox(result)
        Return result
    End Function

    ''' <summary>
    ''' Caches the licence directory in a static, and bInitStatic clears it to force a fresh read.
    ''' While the cached value is "", every call reads the INI again.
    ''' </summary>
    Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String
        Static sLf As String = ""
        Dim sTMPLizPfadUSER As String = ""
        If bInitStatic Then sLf = ""
        If sLf = "" Then
            Dim sModKennBuf As String = "LIZENZ"
            ' WinPfad gives the base path and shows its not-found message if LIZENZ is absent.
            sLf = WinPfad(sModKennBuf)
            'sLf ist eof Verz.
            Dim sektion As String = "Datei Verzeichnisse"
            Dim lizPfadKey As String = "LIZENZ_A"
            sTMPLizPfadUSER = Calletra_Eintrag(sektion, lizPfadKey, "")
            If sTMPLizPfadUSER <> "" Then
                If Right(sTMPLizPfadUSER, 1) <> "\" And Right(sTMPLizPfadUSER, 1) <> ":" Then
                    sTMPLizPfadUSER = sTMPLizPfadUSER & "\"
                End If
                ' LIZENZ_A overrides the base path only when it names an existing directory;
                ' otherwise the LIZENZ path stays.
                If System.IO.Directory.Exists(sTMPLizPfadUSER) Then
                    sLf = sTMPLizPfadUSER
                End If
            End If

        End If
        Return sLf
    End Function

    ''' <summary>
    ''' This Left shadows the VB function for code in this module. The length is clamped to the
    ''' string, and Nothing or a negative length gives "" instead of an exception.
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(0, nLen)
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Follows the same rules as Left, counting from the end: Right("abc", 5) returns "abc".
    ''' </summary>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(sText.Length - nLen)
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' An empty sInternTestVers_Wanted always returns True. Otherwise the wanted value is compared
    ''' with INTERN/TestVers, which is read once and cached in a static. "NO_TESTVERS" marks a
    ''' cached empty entry, so the INI is not read again.
    ''' </summary>
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        Static sInternTestVers As String
        Dim retVal As Boolean

        Dim foundVers As String
        If sInternTestVers_Wanted = "" Then
            retVal = True
        Else
            If sInternTestVers <> "" Then
                If sInternTestVers = "NO_TESTVERS" Then
                    foundVers = ""
                Else
                    foundVers = sInternTestVers
                End If
            Else
                foundVers = Calletra_Eintrag("INTERN", "TestVers", "")
            End If

            ' Example: with TestVers=B, "B" gives True and "C" gives False, the initial value of
            ' retVal.
            If foundVers = sInternTestVers_Wanted Then
                retVal = True
            End If

            sInternTestVers = foundVers
            If sInternTestVers = "" Then sInternTestVers = "NO_TESTVERS"
        End If
        bIsNewVers = retVal
    End Function
End Module
