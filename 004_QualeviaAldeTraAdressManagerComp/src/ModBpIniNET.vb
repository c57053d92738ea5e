Imports Qualevia.Allgemein
Imports BpDataTable

''' <summary>
''' Reads and writes entries of AldeTra.INI through the KonstantenNET profile-string calls and
''' builds on them: directory entries from section "Datei Verzeichnisse" become paths ending in a
''' separator, temp file names are made, form bounds are saved and restored as a semicolon string,
''' and Left and Right cut strings without throwing. Bechwin_Eintrag writes a non-empty default back
''' through Bechwin_Schreiben when an entry is missing, so the first read creates the entry. WinPfad
''' can switch KonstantenNET.bImNetz on, and LizPfad4USER keeps its answer in a static until it is
''' asked to read the INI again.
''' </summary>
Public Module ModBpIniNET
    '**********************************************
    '******* Exists in: Allgemine / INI ***********
    '**********************************************
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, _
                                         ByRef sAppKey As String, _
                                         ByVal vSetDefault As Object) As String
        Dim sSearchStr As String
        Dim sWinIniPfad As String
        Dim nCurrIniStrLen As Integer

        Dim sRC As String

        sRC = ""
        Try
            sWinIniPfad = "AldeTra.INI"
            ' The buffer is 2000 NUL characters, and only the length the call returns tells where
            ' the value ends.
            sSearchStr = New String(CChar(Chr(0)), 2000)
            ' "Entry Not Found" is the default handed to the call and compared below, so a stored
            ' value that is exactly this text counts as missing too.
            nCurrIniStrLen = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, "Entry Not Found", sSearchStr, Len(sSearchStr), sWinIniPfad)

            ' A length of 0 also counts as missing, so a key that is present but empty is
            ' overwritten when a non-empty default is given.
            If (nCurrIniStrLen = 0) Or _
          Left(sSearchStr, nCurrIniStrLen) = "Entry Not Found" Then
                If vSetDefault.ToString() <> "" Then
                    sRC = vSetDefault.ToString()
                    ' After the default is written back, the next read finds it as a real entry.
                    nCurrIniStrLen = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    sRC = ""
                End If
            Else
                sSearchStr = Left(sSearchStr, nCurrIniStrLen)
                sRC = sSearchStr
            End If
        Catch ex As Exception

            ' After any exception the user sees a message box and the function returns sRC, which
            ' is still "" unless the default was already taken.
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try

        Return sRC
    End Function

    ''' <summary>
    ''' Returns the result of WritePrivateProfileString, or 0 when vToSet is Nothing or the write
    ''' throws.
    ''' </summary>
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, _
                                           ByRef sAppKey As String, _
                                           ByVal vToSet As Object) As Integer
        Dim sWinIniPfad As String
        Dim nRC As Integer


        nRC = 0
        Try


            sWinIniPfad = "AldeTra.INI"
            ' Nothing writes nothing, but an empty string is still written as an empty value.
            If vToSet Is Nothing Then
                Return nRC
            End If

            '20.Sep.2014
            Dim ToSET As String = vToSet.ToString()
            ' The value is stored as its ToString text, so a Boolean True is written as "True".
            nRC = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, ToSET, sWinIniPfad)


        Catch ex As Exception

            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
        End Try

        Return nRC
    End Function

    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        TextStringToByteArray = System.Text.Encoding.Default.GetBytes(str)
    End Function
    '02.Feb.10
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        Dim sRC As String
        Dim sSearchStr As String
        Dim nCurrIniStrLen As Integer
        Dim sWinIniPfad As String
        Dim sGruppenname As String
        Dim sEntry As String


        sRC = ""

        ' On Error Resume Next skips any failing step, and the function still returns sRC.
        On Error Resume Next
        sWinIniPfad = "AldeTra.INI"

        sGruppenname = "Datei Verzeichnisse"
        sEntry = Trim(sKennung)
        sSearchStr = New String(CChar(Chr(0)), 255)
        nCurrIniStrLen = KonstantenNET.GetPrivateProfileString(sGruppenname, sEntry, "Entry Not Found", sSearchStr, Len(sSearchStr), sWinIniPfad)

        ' A missing entry shows a critical message unless bNoMsgIfNotFound is True. An entry of
        ' length 0 matches neither branch and gives "".
        If Left(sSearchStr, nCurrIniStrLen) = "Entry Not Found" Then
            '18.08.04
            If bNoMsgIfNotFound = False Then
                MsgBox("Eintrag '" & sEntry & "'=.. oder Gruppe [" & _
                       sGruppenname & "] oder Datei '" & _
                       sWinIniPfad & "' Nicht gefunden !", _
                       MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")


            End If

            sSearchStr = ""
        ElseIf nCurrIniStrLen > 0 Then
            sSearchStr = Left(sSearchStr, nCurrIniStrLen)

            If Right(sSearchStr, 1) <> ":" And Right(sSearchStr, 1) <> "\" Then
                sSearchStr = sSearchStr & "\"
            End If

            'Dieser Netzpfad ist gemapped
            If KonstantenNET.bImNetz = False Then

                Const cNETSYSKENNUNG As String = "Netz"
                Const cSECTION_NETZ_KENNUNG As String = "SYS"

                ' A UNC path starting with "\\" or a drive-type result of 4 switches network mode
                ' on. Otherwise a non-empty entry Netz in section SYS does.
                If (KonstantenNET.GetDriveType(Left(sSearchStr, 2)) = 4) Or _
                (Left(sSearchStr, 2)) = "\\" Then
                    KonstantenNET.bImNetz = True
                Else
                    Dim str1, str2 As String
                    str1 = cSECTION_NETZ_KENNUNG
                    str2 = cNETSYSKENNUNG
                    ' The empty default means this read writes nothing back to the INI.
                    Dim rc As String = Bechwin_Eintrag(str1, str2, "")
                    If Not rc = "" Then
                        KonstantenNET.bImNetz = True
                    End If
                End If
            End If

            sRC = sSearchStr

        End If
        Return sRC
    End Function

    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        Return sGetTempFileName(False, sTeilName4Sql)
    End Function
    ''' <summary>
    ''' Gets a "~Bec" temp name in the %tmp% directory from the API. When BPDBEngine.GETDBMode() is
    ''' above 1 and parDontUseWrapper is False, that name is dropped and a name built from the
    ''' current time is returned instead.
    ''' </summary>
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, _
           Optional ByVal parTeilName4Sql As String = "") As String
        '29.Nov.07 Problem beim loaden Benutzerdef Filter Editor EV
        Dim sRC2 As String
        Dim sRC As String

        sRC = New String(CChar(Chr(0)), 255)
        '30.Nov.09 Pfad der Temp
        '19.Aug.2020
        Const cSTRTEMP As String = "tmp"
        sRC2 = Environ$(cSTRTEMP)
        '07.09.15
        KonstantenNET.GetWinApiTempFileName(sRC2, "~Bec", 0, sRC)
        ' The API fills the 255-character NUL buffer, so the name is cut at the first NUL.
        If InStr(sRC, Chr(0)) > 0 Then
            sRC = Left(sRC, InStr(sRC, Chr(0)) - 1)
        End If
        '29.Jan.2013
        '13.10.2020
        Dim mode As Long = Qualevia.Allgemein.DB.BPDBEngine.GETDBMode()
        If mode > 1 And parDontUseWrapper = False Then
            ' This removes the file under the API name, if the call above created one, before the
            ' name is replaced.
            If IO.File.Exists(sRC) Then IO.File.Delete(sRC)
            Randomize()
            sRC = Environ$(cSTRTEMP)
            If Right(sRC, 1) <> "\" Then
                sRC = sRC & "\"
            End If
            ' The timestamp has 12 digits (yyMMddHHmmss). With parTeilName4Sql "Adr" the name ends
            ' in that timestamp followed by "Adr.tmp".
            sRC = sRC & "~Bec" & Format(Now, "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sRC = sRC & parTeilName4Sql & ".tmp"
            Else
                ' Without a name part, a random number from Rnd() * 10000, formatted without
                ' decimals, goes before ".tmp".
                sRC = sRC & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
        End If
        Return sRC
    End Function

    ''' <summary>
    ''' True when the rectangle overlaps the working area of at least one screen. With no screens
    ''' the result is False.
    ''' </summary>
    Public Function IsVisibleOnAnyScreen(Rect As Rectangle) As Boolean
        For Each oneScreen As Screen In Screen.AllScreens
            If oneScreen.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gives "left;top;width;height", for example "100;50;800;600". For a maximized form it uses
    ''' RestoreBounds and appends ";maximized", so the normal size is kept as well.
    ''' </summary>
    Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        Dim regkey As String
        '18.Nov.13
        If parForm.WindowState = FormWindowState.Maximized Then
            regkey = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            regkey = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
        Return regkey
    End Function
    Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Errors are skipped only when no debugger is attached. Under a debugger a bad number
        ' throws to the caller.
        If IsDesignNET() = False Then On Error Resume Next
        Dim regkey As String = parStr
        If regkey.Contains(";") Then
            Dim regValues() As String = regkey.Split(";"c)
            If regValues.Length >= 4 Then
                Dim l As Integer = Integer.Parse(regValues(0))
                Dim t As Integer = Integer.Parse(regValues(1))
                Dim w As Integer = Integer.Parse(regValues(2))
                Dim h As Integer = Integer.Parse(regValues(3))
                Dim currRect As New System.Drawing.Rectangle(l, t, w, h)
                Dim isWithinScreen As Boolean = IsVisibleOnAnyScreen(currRect)
                ' Bounds that would lie on no screen are not applied, and the form keeps its
                ' current position and size.
                If isWithinScreen Then
                    parForm.Left = l
                    parForm.Top = t
                    parForm.Width = w
                    parForm.Height = h
                End If
                ' Any non-blank fifth field maximizes the form, whether or not the bounds were
                ' applied.
                If regValues.Length = 5 AndAlso regValues(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Replaces German umlauts and ß by two-letter forms, for example "Größe Übermaß" gives
    ''' "Groesse Uebermass". The flag shows the text in a message box before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, _
                      ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim strChengedVers As String = parStrOriginal
        If parDoMsgBoxForDebug Then MsgBox(strChengedVers)
        If strChengedVers.Contains("Ü") Then strChengedVers = strChengedVers.Replace("Ü", "Ue")
        If strChengedVers.Contains("ü") Then strChengedVers = strChengedVers.Replace("ü", "ue")

        If strChengedVers.Contains("Ä") Then strChengedVers = strChengedVers.Replace("Ä", "Ae")
        If strChengedVers.Contains("ä") Then strChengedVers = strChengedVers.Replace("ä", "ae")

        If strChengedVers.Contains("Ö") Then strChengedVers = strChengedVers.Replace("Ö", "Oe")
        If strChengedVers.Contains("ö") Then strChengedVers = strChengedVers.Replace("ö", "oe")
        If strChengedVers.Contains("ß") Then strChengedVers = strChengedVers.Replace("ß", "ss")
        If parDoMsgBoxForDebug Then MsgBox(strChengedVers)
        Return strChengedVers
    End Function

    ''' <param name="bInitStatic">if true the Liz-Var is initialized new</param>
    Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String
        Dim sSecondLocalLizpath As String
        Static sGlobalLizpath As String = ""

        sSecondLocalLizpath = ""
        If bInitStatic = True Then
            sGlobalLizpath = ""
        End If
        If sGlobalLizpath = "" Then
            Dim str1 As String
            Dim bo1 As Boolean
            str1 = "LIZENZ"
            bo1 = False
            sGlobalLizpath = WinPfad(str1, bo1)
            '18.Sep.12
            str1 = "Datei Verzeichnisse"
            Dim str2 As String
            str2 = "LIZENZ_A"
            ' The empty default means a missing LIZENZ_A entry is not written to the INI.
            sSecondLocalLizpath = Bechwin_Eintrag(str1, str2, "")
            If Not sSecondLocalLizpath = "" Then
                If Right(sSecondLocalLizpath, 1) <> "\" And _
                   Right(sSecondLocalLizpath, 1) <> ":" Then
                    sSecondLocalLizpath = sSecondLocalLizpath + "\"
                End If
                '03.Nov.08
                If System.IO.Directory.Exists(sSecondLocalLizpath) = True Then
                    sGlobalLizpath = sSecondLocalLizpath
                End If
            End If

        End If

        '16.12.2003
        Return sGlobalLizpath
    End Function


    ''' <summary>
    ''' Calls to Left inside this module reach this function. Nothing gives "", a length above the
    ''' text length is clipped (Left("abc", 5) gives "abc"), and a negative length makes Substring
    ''' throw, so the Catch gives "".
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length() Then
                    nLen = sText.Length()
                End If
                Left = sText.Substring(0, nLen)
            Else
                Left = ""
            End If
        Catch
            Left = ""
        End Try

    End Function

    ''' <summary>
    ''' Works like Left from the end, so Right("abc", 2) gives "bc". Nothing or a negative length
    ''' gives "".
    ''' </summary>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText IsNot Nothing Then
                If nLen > sText.Length() Then
                    nLen = sText.Length()
                End If
                Right = sText.Substring(sText.Length() - nLen)
            Else
                Right = ""
            End If
        Catch
            Right = ""
        End Try

    End Function

    ''' <summary>
    ''' hier globale Var sSpecialVersName definieren wenn Versuchsvers
    ''' </summary>
    Private sSpecialVersName As String
    ' Diese Fkt kann verschiedene Versuchsvers bereithalten
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean

        Dim bRC As Boolean
        Dim sVersNameGentest As String


        If sInternTestVers_Wanted = "" Then
            bRC = True
        Else

            If Not sSpecialVersName = "" Then
                If sSpecialVersName = "NO_TESTVERS" Then
                    sVersNameGentest = ""
                Else
                    sVersNameGentest = sSpecialVersName
                End If
            Else
                sVersNameGentest = Bechwin_Eintrag("INTERN", "TestVers", "")
            End If

            If sVersNameGentest = sInternTestVers_Wanted Then
                bRC = True
            End If
            sSpecialVersName = sVersNameGentest

            If sSpecialVersName = "" Then
                sSpecialVersName = "NO_TESTVERS"
            End If

        End If
        bIsNewVers = bRC

    End Function

End Module
