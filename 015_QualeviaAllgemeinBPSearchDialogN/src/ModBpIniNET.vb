' Reads and writes keys of AldeTra.INI through the Windows profile-string API, and builds helpers
' on top of that: directory lookups in group [Datei Verzeichnisse], a license path, a test-version
' check, temp file names, form position strings and umlaut replacement. Bechwin_Eintrag is the
' central reader; WinPfad, LizPfad4USER, bIsNewVers and the debug module call it, and it writes
' missing defaults back through Bechwin_Schreiben. WinPfad also sets the flag bImNetz, and
' LizPfad4USER and bIsNewVers keep Static caches for the life of the process.
' BuildSettingsStringOfForm and LoadSettingStringToForm share the format left;top;width;height,
' with an optional fifth field for maximized.
Imports System.Text
Imports Qualevia.Allgemein.DB

Public Module ModBpIniNET

    '*******************************************************************************************************************************************************
    '*******************************************************************************************************************************************************
    'Die Schlüsselwerte und der Abschnitt, nach denen gesucht wird, werden als Stringausdrücke < Und > angegeben, nicht als Zeigerausdrücke (Sternausdrücke).
    '*******************************************************************************************************************************************************
    '*******************************************************************************************************************************************************

    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String
        ' Achtung vSetDefault wird als String gespeichert......
        Dim sText As String, sKeyDefault As String
        ' Reads a key from AldeTra.INI. Without a path, Windows looks for the file in the
        ' Windows directory. A missing or empty key returns vSetDefault and also writes it into
        ' the INI, unless it is "". Errors show a message and return "".
        Dim nlen As Integer
        Dim sWinDriveName As String
        Bechwin_Eintrag = ""

        Try
            sWinDriveName = "AldeTra.INI"
            ' The 2000-character buffer caps the value: GetPrivateProfileString cuts longer values
            ' to fit, and the returned length then counts only the characters it copied.
            sText = New String(Chr(0), 2000)
            sKeyDefault = "Entry Not Found"
            nlen = GetPrivateProfileString(sAppGruppenname, sAppKey, sKeyDefault, sText, Len(sText), sWinDriveName)

            ' For a missing key the API copies the default into the buffer, so the call returns
            ' length 15 and the first 15 characters equal the sentinel. An empty value returns 0.
            ' A stored value that is literally the sentinel text is also treated as missing.
            If nlen = 0 Or Left(sText, nlen) = "Entry Not Found" Then
                ' A Nothing default makes ToString throw here, which goes to the Catch, shows the
                ' message and returns "".
                If vSetDefault.ToString <> "" Then
                    Bechwin_Eintrag = vSetDefault.ToString
                    ' The write result only overwrites nlen and is never checked, so the default
                    ' is returned even when writing it fails.
                    nlen = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Bechwin_Eintrag = ""
                End If
            Else
                ' Removes the Chr(0) padding that remains after the copied characters.
                sText = Left(sText, nlen)
                Bechwin_Eintrag = sText
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes vToSet as text under the given group and key of AldeTra.INI and returns the API
    ''' result, which is nonzero on success. It returns 0 when vToSet is Nothing, when the write
    ''' fails, or after an exception.
    ''' </summary>
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer
        Dim sText As String
        Dim sWinDriveName As String
        Bechwin_Schreiben = 0
        Try
            sWinDriveName = "AldeTra.INI"
            ' This check comes before ToString, so a Nothing value writes nothing instead of
            ' throwing.
            If vToSet Is Nothing Then Exit Function
            sText = vToSet.ToString
            Bechwin_Schreiben = WritePrivateProfileString(sAppGruppenname, sAppKey, sText, sWinDriveName)
        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " + ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' The bytes depend on whichever encoding Encoding.Default supplies on the running runtime.
    ''' </summary>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Return Encoding.Default.GetBytes(str)
    End Function

    '************************************************************************
    Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        '************************************************************************
        '   liest aus vom Ini. Verzeichnis

        Const sGruppenname As String = "Datei Verzeichnisse"

        Dim sAppKey As String, sText As String, nRetLen As Integer, sKeyDefault As String, sWinDriveName2 As String
        Dim sd As String

        WinPfad = ""

        ' From here on, a runtime error skips only the failing statement and the rest still runs.
        ' For example, a failing drive check leaves bImNetz unchanged, but the path is still
        ' returned.
        On Error Resume Next   ' bei Win98 kommt beim hochfahren Fehler für: sWinDriveName2 = Left(WinPfad("WINDOWS"), 2)

        sWinDriveName2 = "AldeTra.INI"
        sAppKey = Trim(sKennung)
        ' Only 255 characters are read here, compared with 2000 in Bechwin_Eintrag.
        sText = New String(Chr(0), 255)
        sKeyDefault = "Entry Not Found"

        ' erster versucht aus Eintrag auszulesen:
        nRetLen = GetPrivateProfileString(sGruppenname, sAppKey, sKeyDefault, sText, Len(sText), sWinDriveName2)

        ' Only the sentinel counts as missing. An empty value gets past this check and is
        ' returned as "".
        If Left(sText, nRetLen) = "Entry Not Found" Then
            ' Unless the message is suppressed, a missing entry shows a critical message and End
            ' stops the whole application. With bNoMsgIfNotFound True, the function returns ""
            ' instead.
            If Not bNoMsgIfNotFound Then
                MsgBox("Eintrag '" & sAppKey & "'=.. oder Gruppe [" & sGruppenname & "] oder Datei '" & sWinDriveName2 & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
                End
            End If
        ElseIf nRetLen > 0 Then
            sText = Left(sText, nRetLen)
            ' Makes the path end in a separator: D:\Daten becomes D:\Daten\, while D: and
            ' D:\Daten\ stay as they are.
            If Right(sText, 1) <> ":" And Right(sText, 1) <> "\" Then
                sText = sText & "\"
            End If

            ' bImNetz is only ever set to True, never back to False, and once it is True the drive
            ' letter is not taken again.
            If Not bImNetz Then sd = Left(sText, 2)
            ' GetDriveType value 4 is a remote drive. A UNC path starting with \\ also counts as
            ' network.
            If GetDriveType(sd) = 4 Or Left(sText, 2) = "\\" Then 'DriveLetter/Netzwerk Laufwerk?
                bImNetz = True
            Else
                ' Otherwise, any non-empty value of key Netz in group [SYS] marks the installation
                ' as networked. The empty default means a missing key is not written to the INI.
                sd = "SYS" : Dim sw As String = "Netz"
                If Bechwin_Eintrag(sd, sw, "") <> "" Then bImNetz = True
            End If

            ' Only this branch assigns a result, so an empty value, or a missing entry with the
            ' message suppressed, returns "".
            WinPfad = sText

        End If
    End Function

    ''' <summary>
    ''' Always requests the DB-mode-dependent name by passing False for parDontUseWrapper.
    ''' </summary>
    Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function

    Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String

        Const TMP_MAX As Long = 255

        Dim sTempFileName As String = New String(Chr(0), TMP_MAX)

        Call GetWinApiTempFileName(Environ("tmp"), "~Bec", 0, sTempFileName)

        ' Cuts the name at the first Chr(0) terminator.
        If InStr(sTempFileName, Chr(0)) > 0 Then sTempFileName = Left(sTempFileName, InStr(sTempFileName, Chr(0)) - 1)

        ' When GETDBMode() is above 1 and the wrapper is not disabled, any file the first call
        ' left at that name is deleted and a new name is built. The new name is the TMP folder,
        ' then ~Bec, then 12 timestamp digits, then parTeilName4Sql, then .tmp, and it is not
        ' created on disk. Two calls within one second with the same non-empty parTeilName4Sql
        ' produce the same name.
        If BPDBEngine.GETDBMode() > 1 And Not parDontUseWrapper Then
            If IO.File.Exists(sTempFileName) Then IO.File.Delete(sTempFileName)
            Call Randomize()
            sTempFileName = Environ("tmp") : If Right(sTempFileName, 1) <> "\" Then sTempFileName = sTempFileName & "\"
            sTempFileName = sTempFileName & "~Bec" & Format(Now, "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sTempFileName = sTempFileName & parTeilName4Sql & ".tmp"
            Else
                ' Without a name part, a random number up to 10000 is appended. The "#####" format
                ' prints nothing for values that round to 0.
                sTempFileName = sTempFileName & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
        End If

        sGetTempFileName = sTempFileName

    End Function


    ''' <summary>
    ''' Partial overlap with any screen's working area is enough. A rectangle entirely outside every
    ''' working area returns False.
    ''' </summary>
    Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean
        For Each myScreen In Screen.AllScreens
            If myScreen.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        ' For a maximized form, RestoreBounds is saved so the normal size survives, e.g.
        ' 100;50;800;600;maximized. Otherwise only the four numbers are written.
        If parForm.WindowState = FormWindowState.Maximized Then
            BuildSettingsStringOfForm = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";" & "maximized"
        Else
            BuildSettingsStringOfForm = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function


    Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        Dim myTempStr As String
        ' Errors such as a non-numeric field are skipped statement by statement only when no
        ' debugger is attached. Under a debugger they are thrown.
        If Not IsDesignNET() Then
            On Error Resume Next ' Sub Lädt eiegntich nur wenn da .....
        End If
        myTempStr = parStr
        ' A string without ";" or with fewer than four fields leaves the form untouched.
        If myTempStr.Contains(";") Then
            Dim myTeile() As String = myTempStr.Split(";")
            If myTeile.Length >= 4 Then
                Dim myLeft As Integer = Integer.Parse(myTeile(0))
                Dim myTop As Integer = Integer.Parse(myTeile(1))
                Dim myWidth As Integer = Integer.Parse(myTeile(2))
                Dim myHeight As Integer = Integer.Parse(myTeile(3))
                Dim myRect As Rectangle = New Rectangle(myLeft, myTop, myWidth, myHeight)
                ' Saved bounds are applied only while they still touch some screen, so a window
                ' saved on a monitor that is gone keeps its current bounds. The maximize flag
                ' below is applied either way.
                If IsVisibleOnAnyScreen(myRect) Then
                    parForm.Left = myLeft
                    parForm.Top = myTop
                    parForm.Width = myWidth
                    parForm.Height = myHeight
                End If
                ' A fifth field that is not empty maximizes the form. Six or more fields do
                ' not.
                If myTeile.Length = 5 AndAlso myTeile(4).Trim() <> "" Then parForm.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces each umlaut and ß with its two-letter spelling, e.g. Müller Straße becomes Mueller
    ''' Strasse. Capitals become a capital plus lowercase e, so ÜBER becomes UeBER. With
    ''' parDoMsgBoxForDebug, the text is shown before and after.
    ''' </summary>
    Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim myString As String = parStrOriginal
        If parDoMsgBoxForDebug Then MsgBox(myString)
        If myString.Contains("Ü") Then myString = myString.Replace("Ü", "Ue")
        If myString.Contains("ü") Then myString = myString.Replace("ü", "ue")
        If myString.Contains("Ä") Then myString = myString.Replace("Ä", "Ae")
        If myString.Contains("ä") Then myString = myString.Replace("ä", "ae")
        If myString.Contains("Ö") Then myString = myString.Replace("Ö", "Oe")
        If myString.Contains("ö") Then myString = myString.Replace("ö", "oe")
        If myString.Contains("ß") Then myString = myString.Replace("ß", "ss")
        If parDoMsgBoxForDebug Then MsgBox(myString)
        Return myString
    End Function

    Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String 'Per User oder NT im User-Profile für alles.
        ' Cached for the life of the process. The lookup runs again only when bInitStatic is True
        ' or the cached path is still empty.
        Static sPath As String = ""
        Dim sRegPath As String = ""
        Dim bPfadOK As Boolean
        If bInitStatic Then sPath = ""
        If sPath = "" Then
            ' bPfadOK is still False here, so a missing LIZENZ entry shows the installation error
            ' and ends the application.
            sPath = WinPfad("LIZENZ", bPfadOK)
            Dim sName = "Datei Verzeichnisse" : Dim sKey = "LIZENZ_A"
            ' LIZENZ_A replaces the LIZENZ path only when it names an existing directory. The
            ' empty default keeps a missing key from being written to the INI.
            sRegPath = Bechwin_Eintrag(sName, sKey, "")
            If sRegPath <> "" Then
                If Right(sRegPath, 1) <> "\" And Right(sRegPath, 1) <> ":" Then sRegPath = sRegPath & "\"
                If IO.Directory.Exists(sRegPath) Then sPath = sRegPath
            End If
        End If
        LizPfad4USER = sPath
    End Function

    ''' <summary>
    ''' Calls to Left within this module resolve to this version. Nothing gives "", and an nLen
    ''' beyond the length is clamped, e.g. Left("abc", 5) gives "abc". A negative nLen makes
    ''' Substring throw, which returns "".
    ''' </summary>
    Function Left(ByVal sText As String, ByVal nLen As Integer) As String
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
    ''' Works like Left but from the end: Right("abc", 2) gives "bc", Right("abc", 5) gives "abc",
    ''' and Nothing or a negative nLen gives "".
    ''' </summary>
    Function Right(ByVal sText As String, ByVal nLen As Integer) As String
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
    ''' An empty wanted version counts as a match without reading the INI. Otherwise the TestVers
    ''' key of group [INTERN] is read once and kept in sTestVers, with NO_TESTVERS marking an empty
    ''' result. For example, with TestVers=T5.0, a request for T5.0 returns True and a later request
    ''' for T6.0 returns False from the cache. With no key, every non-empty request returns False.
    ''' </summary>
    Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "",
                      Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        '       sInternTestVers_Wanted   'Welches Version es sein muss:
        Static sTestVers As String
        Dim sIniVers As String

        If sInternTestVers_Wanted = "" Then  ' Enwicklung
            bIsNewVers = True
        Else

            If sTestVers <> "" Then
                ' The NO_TESTVERS marker turns back into "", so the comparison below sees an empty
                ' INI value and the INI is not read again.
                If sTestVers = "NO_TESTVERS" Then sIniVers = "" Else sIniVers = sTestVers
            Else
                sIniVers = Bechwin_Eintrag("INTERN", "TestVers", "")  'EX Eintrag : TestVers=T5.0 im INI Datei unter Gruppe [INTERN].
            End If
            If sIniVers = sInternTestVers_Wanted Then
                bIsNewVers = True
            Else
                bIsNewVers = False
            End If
            sTestVers = sIniVers
            If sTestVers = "" Then sTestVers = "NO_TESTVERS"
        End If
    End Function


End Module
