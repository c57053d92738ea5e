' Wraps the Win32 private-profile calls on AldeTra.INI for reading, default-writing and folder
' lookups. It also adds helpers for temp file names, form position strings, umlaut replacement,
' and cached license and test-version lookups. WinPfad and LizPfad4USER build on Calletra_Eintrag,
' which writes through Calletra_Schreiben when a default is given. WinPfad sets the shared
' KonstantenNET.bImNetz flag the first time it sees a network path, and the static caches in
' LizPfad4USER and bIsNewVers keep their values for the rest of the process. Left and Right in
' this module take precedence over the VB runtime versions for the code here.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Qualevia.Allgemein.DB


Public Module ModBpIniNET
    ' *************************************************************
    ' Win-Pfade aus AldeTra.Ini
    '
    '   Ersatz für BO-bpsin.bas
    '   Ersatz für BP-bp32ini.bas
    '   Ersatz für BO-bpapi.bas  
    ' ************************************************************

    ' BPGetKonstante() -> nun in konstanten.bpbas

    ' *** Verbindung (Eintrag aus) Datei AldeTra.INI ***|

    ' *** Eintrag READ
    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, vSetDefault As Object) As String
        ' Reads a key from AldeTra.INI. If the key is missing or empty and vSetDefault is not
        ' empty, the default is written to the INI and returned.
        Dim nLen As Integer
        Dim sDefault As String
        Dim INI_FILE As String
        Calletra_Eintrag = ""
        ' Without a folder, the Win32 profile calls look for AldeTra.INI in the Windows directory;
        ' any exception, including a Nothing vSetDefault when the key is missing, ends in a
        ' message box and an empty result.
        Try
            ' lesen
            INI_FILE = "AldeTra.INI"
            'Das Argument nSize muss gesetzt sein
            Dim sBuffer As String = New String(Chr(0), 2000)
            sDefault = "Entry Not Found"
            ' The return is the count of characters copied without the terminating NUL, and values
            ' too long for the 2000-character buffer come back cut short.
            nLen = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, sDefault, sBuffer, Len(sBuffer), INI_FILE)
            ' An empty stored value (nLen 0) is treated like a missing key, so a non-empty default
            ' overwrites it: a key stored as "X=" read with default "1" returns "1" and writes
            ' X=1.
            If nLen = 0 Or Left(sBuffer, nLen) = "Entry Not Found" Then
                ' Entry ist noch nicht vorhanden 
                If vSetDefault.ToString <> "" Then
                    'default setzen (schreiben)
                    Calletra_Eintrag = vSetDefault.ToString
                    ' The write's result lands in nLen but is not checked, so the default is
                    ' returned even if the write fails.
                    nLen = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    'nur Empty zurückgeben, nicht schreiben
                    Calletra_Eintrag = ""
                End If
            Else
                ' Left here is this module's own version; it cuts away the NUL padding after the
                ' value.
                sBuffer = Left(sBuffer, nLen)
                Calletra_Eintrag = sBuffer
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function

    ' *** Eintrag WRITE
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, vToSet As Object) As Integer
        Dim nRet As Integer
        Dim sToSet As String
        Dim INI_FILE As String
        Calletra_Schreiben = 0
        Try
            INI_FILE = "AldeTra.INI"
            ' A Nothing value returns 0 without writing; otherwise the result is
            ' WritePrivateProfileString's own, nonzero on success and 0 on failure.
            If vToSet Is Nothing Then
                Exit Function
            End If
            sToSet = vToSet.ToString
            nRet = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, sToSet, INI_FILE)
            Calletra_Schreiben = nRet
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Encoding.Default depends on the runtime and system settings, so the same text can give
    ''' different bytes on different machines.
    ''' </summary>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns the folder stored under the trimmed sKennung in group "Datei Verzeichnisse" of
    ''' AldeTra.INI, ending in a backslash or colon, or "" when the key is missing or empty.
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        Const DRIVE_REMOTE As Integer = 4
        Dim sEntryGrp As String
        Dim sEntryKey As String
        Dim nLen As Integer
        Dim sDefault As String
        Dim INI_FILE As String
        Dim sBuffer As String
        WinPfad = ""
        ' Any failing statement is skipped, so a failed profile read leaves nLen 0 and the
        ' function ends with "".
        On Error Resume Next
        ' lesen
        INI_FILE = "AldeTra.INI"
        sEntryGrp = "Datei Verzeichnisse"
        sEntryKey = Trim(sKennung)
        'Das Argument nSize muss gesetzt sein
        sBuffer = New String(Chr(0), 255)
        sDefault = "Entry Not Found"
        nLen = KonstantenNET.GetPrivateProfileString(sEntryGrp, sEntryKey, _
                    sDefault, sBuffer, Len(sBuffer), INI_FILE)
        ' Only the default text marks a missing key; an empty stored value comes back as "".
        If Left$(sBuffer, nLen) = "Entry Not Found" Then
            '... nicht vorhanden!
            If bNoMsgIfNotFound = False Then
                MsgBox("Eintrag '" & sEntryKey & "'=.. oder Gruppe [" & sEntryGrp & "] oder Datei '" & INI_FILE & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
            Exit Function
        End If
        ' A key present with an empty value returns "" without a message and without touching
        ' bImNetz.
        If nLen = 0 Then Exit Function
        sBuffer = Left$(sBuffer, nLen)
        ' Schlußbackslash hinzu, falls noch nicht vorhanden
        If Right$(sBuffer, 1) <> ":" And Right$(sBuffer, 1) <> "\" Then
            sBuffer = sBuffer & "\"
        End If

        ' Once set, bImNetz is never cleared here, so later calls skip this check; it turns on for
        ' a remote drive letter (GetDriveType 4), a UNC path starting "\\", or else any non-empty
        ' SYS/Netz entry.
        If KonstantenNET.bImNetz = False Then
            If KonstantenNET.GetDriveType(Left$(sBuffer, 2)) = DRIVE_REMOTE Or Left$(sBuffer, 2) = "\\" Then
                KonstantenNET.bImNetz = True
            Else
                If Calletra_Eintrag("SYS", "Netz", "") <> "" Then
                    KonstantenNET.bImNetz = True
                End If
            End If
        End If

        WinPfad = sBuffer
        Exit Function
    End Function

    ''' <summary>
    ''' Calls sGetTempFileName with parDontUseWrapper left False, so the DB mode decides which
    ''' naming scheme applies.
    ''' </summary>
    Public Function GetTempFileName(Optional sTeilName4Sql As String = "") As String
        Return sGetTempFileName(parTeilName4Sql:=sTeilName4Sql)
    End Function

    Public Function sGetTempFileName(Optional parDontUseWrapper As Boolean = False, Optional parTeilName4Sql As String = "") As String
        Dim sName As String
        Dim sPre As String
        sName = New String(Chr(0), 255)
        sPre = Environ("tmp")
        ' With uUnique 0, the API creates an empty unique file in the tmp folder and writes its
        ' path into the NUL-filled buffer; the path is then cut at the first NUL.
        KonstantenNET.GetWinApiTempFileName(sPre, "~Bec", 0, sName)
        If InStr(sName, Chr(0)) > 0 Then
            sName = Left(sName, InStr(sName, Chr(0)) - 1)
        End If

        ' When GETDBMode exceeds 1, the file just created is deleted, and a new name is built from
        ' the tmp folder, "~Bec", the time as yyMMddHHmmss, and either parTeilName4Sql or a random
        ' number, plus ".tmp"; that file is not created.
        If BPDBEngine.GETDBMode > 1 And parDontUseWrapper = False Then
            If IO.File.Exists(sName) Then IO.File.Delete(sName)
            Randomize()
            sPre = Environ("tmp")
            If Right(sPre, 1) <> "\" Then
                sPre = sPre & "\"
            End If
            sName = sPre & "~Bec" & Format(Now, "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sName = sName & parTeilName4Sql & ".tmp"
            Else
                ' Rnd() of 0.12344 gives 1234.4, formatted "1234"; a value that rounds to zero
                ' gives an empty part, since "#####" prints no digits for 0.
                sName = sName & Format(Rnd() * 10000, "#####") & ".tmp"
            End If


        End If
        Return sName

    End Function


    ''' <summary>
    ''' True as soon as the rectangle overlaps the working area of any attached screen, which leaves
    ''' out areas such as the taskbar; bounds lying wholly on a monitor no longer attached give
    ''' False.
    ''' </summary>
    Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Writes "Left;Top;Width;Height", taking RestoreBounds when the form is maximized and
    ''' appending ";maximized"; a maximized form with normal bounds 100,50,800x600 gives
    ''' "100;50;800;600;maximized", which LoadSettingStringToForm reads back.
    ''' </summary>
    Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        If parForm.WindowState = FormWindowState.Maximized Then
            Return parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            Return parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function

    ''' <summary>
    ''' Reverses BuildSettingsStringOfForm: a string without a semicolon or with fewer than four
    ''' fields changes nothing, and bounds apply only when IsVisibleOnAnyScreen accepts them.
    ''' </summary>
    Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Errors are skipped only when no debugger is attached; then a bad number leaves its
        ' variable at 0 and the remaining steps still run.
        If IsDesignNET() = False Then
            On Error Resume Next
        End If

        Dim strArray() As String
        Dim str As String = parStr
        Dim x As Integer, y As Integer, breite As Integer, höhe As Integer

        If str.Contains(";") Then
            strArray = str.Split(";")
            If strArray.Length >= 4 Then
                x = Integer.Parse(strArray(0))
                y = Integer.Parse(strArray(1))
                breite = Integer.Parse(strArray(2))
                höhe = Integer.Parse(strArray(3))
                If IsVisibleOnAnyScreen(New Rectangle(x, y, breite, höhe)) Then
                    parForm.Left = x
                    parForm.Top = y
                    parForm.Width = breite
                    parForm.Height = höhe
                End If
                ' A fifth field maximizes the form unless it is empty.
                If strArray.Length = 5 AndAlso strArray(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If

            End If

        End If


    End Sub


    ''' <summary>
    ''' Replaces only Ü, ü, Ä, ä, Ö, ö and ß with two-letter forms, so "Größe" becomes "Groesse";
    ''' all other characters pass through unchanged, and the debug flag shows the text before and
    ''' after.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim strBear As String
        strBear = parStrOriginal

        If parDoMsgBoxForDebug Then MsgBox(strBear)



        '-------------START---------
        ' alle Chars weg, die das XML kaput machen

        If strBear.Contains("Ü") Then
            strBear = strBear.Replace("Ü", "Ue")
        End If
        If strBear.Contains("ü") Then
            strBear = strBear.Replace("ü", "ue")
        End If

        If strBear.Contains("Ä") Then
            strBear = strBear.Replace("Ä", "Ae")
        End If
        If strBear.Contains("ä") Then
            strBear = strBear.Replace("ä", "ae")
        End If

        If strBear.Contains("Ö") Then
            strBear = strBear.Replace("Ö", "Oe")
        End If
        If strBear.Contains("ö") Then
            strBear = strBear.Replace("ö", "oe")
        End If

        If strBear.Contains("ß") Then
            strBear = strBear.Replace("ß", "ss")
        End If

        '-------------ENDE---------


        If parDoMsgBoxForDebug Then MsgBox(strBear)


        Return strBear

    End Function

    ''' <summary>
    ''' Caches the license folder in a static that lives for the process; passing bInitStatic True
    ''' forces a new lookup.
    ''' </summary>
    Public Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String
        Dim sPfad As String = ""
        Static sLizPfad As String = ""
        If bInitStatic Then
            sLizPfad = ""
        End If
        If sLizPfad = "" Then
            ' The LIZENZ folder from WinPfad is the fallback, with a message if it is missing; a
            ' LIZENZ_A entry from the same INI group replaces it only when it names an existing
            ' directory, after gaining a trailing backslash.
            sLizPfad = WinPfad("LIZENZ", False)
            sPfad = Calletra_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
            If sPfad <> "" Then
                If Right(sPfad, 1) <> "\" And Right(sPfad, 1) <> ":" Then
                    sPfad = sPfad & "\"
                End If
                If Directory.Exists(sPfad) Then
                    sLizPfad = sPfad
                End If
            End If
        End If
        ' An empty result is not kept as found, so the next call repeats both INI reads.
        Return sLizPfad
    End Function

    ''' <summary>
    ''' Counts above the length are clamped, so Left("abc", 5) gives "abc"; Nothing or a negative
    ''' count gives "" instead of an exception.
    ''' </summary>
    Public Function Left(sText As String, nLen As Integer) As String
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
    ''' Right("abc", 2) gives "bc"; counts above the length return the whole text, and Nothing or a
    ''' negative count gives "".
    ''' </summary>
    Public Function Right(sText As String, nLen As Integer) As String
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
    ''' An empty sInternTestVers_Wanted always gives True; otherwise the result is True only when it
    ''' equals the INTERN/TestVers entry of AldeTra.INI.
    ''' </summary>
    Public Function bIsNewVers(Optional sInternTestVers_Wanted As String = "", Optional bSetGlobaleVari As Boolean = False) As Boolean
        Static sTestVers As String
        Dim sVers As String
        Dim bRet As Boolean
        If sInternTestVers_Wanted = "" Then
            bRet = True
        Else
            ' The entry is read once per process and cached in sTestVers, with "NO_TESTVERS"
            ' marking an empty entry so it is not reread; with entry "B", bIsNewVers("B") is True
            ' and bIsNewVers("C") is False, and neither call rereads the INI after the first.
            If sTestVers <> "" Then
                If sTestVers = "NO_TESTVERS" Then
                    sVers = ""
                Else
                    sVers = sTestVers
                End If
            Else
                sVers = Calletra_Eintrag("INTERN", "TestVers", "")
            End If
            If sVers = sInternTestVers_Wanted Then
                bRet = True
            End If
            sTestVers = sVers
            If sTestVers = "" Then
                sTestVers = "NO_TESTVERS"
            End If
        End If
        bIsNewVers = bRet
    End Function

End Module
