Imports System.IO
Imports System.Drawing
Imports Qualevia.Allgemein.DB

''' <summary>
''' Reads and writes entries in AldeTra.INI through the Win32 private-profile API. It also resolves
''' paths and builds temp file names.
''' </summary>
Public Module ModBpIniNET
    'hilfs-Funktionen mit win-Api um bp-Einträge in *.Ini zu schreiben und zu lesen. 
    'Handles the whole bp-.ini-ablage-mechanism. Includes env-variables and gruppen
    '
    '.lesen des jeweilg. ersten Programms, das das bezügliche Bp-..Ini-File aufruft:
    ' Wenn Eintrag nicht da kann fix Default-Wert gesetzt werden. 
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname$, ByRef sAppKey$, ByVal vSetDefault) As String
        ' Returns the entry, or the default when the entry is missing. A non-empty default is also
        ' written back, so later reads find it. Errors show a message box and return "".
        Dim strValue$, strRet$
        Dim lLenRet%
        Dim sAppFileName$

        Bechwin_Eintrag = ""
        Try
            ' The name has no folder, so the API looks for the file in the Windows directory.
            sAppFileName = "AldeTra.INI"
            ' Values longer than the 2000-character buffer come back cut short.
            strValue = New String(Chr(0), 2000)
            strRet = "Entry Not Found"
            lLenRet = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, strRet, strValue, Len(strValue), _
                                            sAppFileName)

            ' An entry that exists but is empty also returns length 0. It is treated as missing,
            ' so a non-empty default overwrites it.
            If lLenRet = 0 Or Left$(strValue, lLenRet) = "Entry Not Found" Then 'Eintrag nicht da kann fix Default-Wert gesetzt werden. 
                ' Oder Gruppe
                If vSetDefault.ToString <> "" Then
                    Bechwin_Eintrag = vSetDefault.ToString
                    ' The write result only reuses lLenRet and is never checked.
                    lLenRet = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Bechwin_Eintrag = ""
                End If
            Else
                '-- Trim terminating zero --
                strValue = Left$(strValue, lLenRet)
                'And send it on back.
                Bechwin_Eintrag = strValue
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try

    End Function

    Function Bechwin_Schreiben(ByRef sAppGruppenname$, ByRef sAppKey$, ByVal vToSet) As Integer
        Dim sAppFileName$, strToSet$

        Bechwin_Schreiben = 0
        Try
            sAppFileName = "AldeTra.INI"

            ' A Nothing value writes nothing and returns 0.
            If vToSet Is Nothing Then
                Exit Function
            End If
            strToSet = vToSet.ToString

            ' The API returns non-zero on success.
            Bechwin_Schreiben = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, strToSet, sAppFileName)
        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
        End Try

    End Function

    Public Function TextStringToByteArray(ByRef str$) As Byte()
        ' Encoding.Default is the system ANSI code page, so characters outside it are lost.
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    'File-Path ermitteln.

    Function WinPfad(ByRef sKennung$, _
                     Optional ByRef bNoMsgIfNotFound As Boolean = False _
                     ) _
           As String

        Dim sUserGrp$, sKey$
        Dim sRet$
        Dim iLen%
        Dim sSuchIni$   'suchen eine Datei der nur mit Suchwegen eingetragenen Path-.ini

        '----------------------------------------------------------------------------------------
        WinPfad = ""

        ' Every error, such as a failing API call, is skipped and the code goes on.
        On Error Resume Next

        sSuchIni = "AldeTra.INI"
        sUserGrp = "Datei Verzeichnisse"
        sKey = Trim(sKennung)
        sRet = New String(Chr(0), 255)
        iLen = KonstantenNET.GetPrivateProfileString(sUserGrp, sKey, "Entry Not Found", sRet, _
                                        Len(sRet), sSuchIni)
        ' Only the sentinel counts as missing. An empty entry gives length 0 and comes back as "".
        If Left$(sRet, iLen) = "Entry Not Found" Then   'If V3-Kennung fehlt oder Datei nicht gefunden: Message und Ende:
            If bNoMsgIfNotFound Then Exit Function
            MsgBox("Eintrag '" & sKey & "'=.. oder Gruppe [" & sUserGrp & "]" & _
                  " oder Datei '" & sSuchIni & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            Exit Function
        End If
        If iLen = 0 Then Exit Function
        sRet = Left$(sRet, iLen)
        ' A trailing backslash is added unless the value ends in ":". "D:\Daten" becomes
        ' "D:\Daten\", while "D:" stays as it is.
        If Right(sRet, 1) <> ":" And Right(sRet, 1) <> "\" Then sRet = sRet & "\"
                    'Netzwerk-Erkennung: Implizite Netzwerk-Erkennung wenn {4=Drive-Remote} Windows-seig als 
                    '                 Remote-Drive erkannt ist oder wenn der bp-Datei-Eintrag für irgend 
                    '                 eine Kennung mit 2 Back-Slashes beginnt:
        If bImNetz = False Then
            ' bImNetz is only ever set to True here, never back to False. A remote drive letter, a
            ' UNC path or any non-empty SYS/Netz entry switches it on.
            If KonstantenNET.GetDriveType(Left(sRet, 2)) = KonstantenNET.DRIVE_REMOTE Or Left(sRet, 2) = "\\" Then _
                bImNetz = True _
            Else _
                If Bechwin_Eintrag("SYS", "Netz", "") <> "" Then bImNetz = True
            '------
        End If
        WinPfad = sRet

    End Function

    '-Return full path to Temp-File
    Overloads Function GetTempFileName(Optional sTeilName4Sql As String = "") As String
        Return ModBpIniNET.sGetTempFileName(False, sTeilName4Sql)
    End Function

    '-Return full path to Temp-File
    Function sGetTempFileName( _
                        Optional parDontUseWrapper As Boolean = False, _
                        Optional parTeilName4Sql As String = "") _
    As String
        Dim sTempPath As String
        Dim sRet As String
        Dim sTempFil As String

        sRet = New String(Chr(0), 255)
        sTempPath = Environ("tmp")
        sTempFil = "~Bec"

        ' With 0 as the unique number, the API creates the empty file itself and uses only the
        ' first three prefix characters.
        Call KonstantenNET.GetWinApiTempFileName(sTempPath, sTempFil, 0, sRet)

        ' Cut the buffer at the first null character.
        If InStr(sRet, Chr(0)) > 0 Then sRet = Left$(sRet, InStr(sRet, Chr(0)) - 1)

        ' When GETDBMode is above 1, the API name is replaced. The new name is "~Bec" +
        ' yyMMddHHmmss + the part name or a random number + ".tmp". Two calls in the same second
        ' with the same part name get the same name.
        If BPDBEngine.GETDBMode > 1 And Not parDontUseWrapper Then
            If IO.File.Exists(sRet) Then IO.File.Delete(sRet)
            ' Seeds Rnd from the timer so the random part differs between runs.
            Randomize()
            sRet = Environ("tmp")
            If Right(sRet, 1) <> "\" Then sRet = sRet & "\"
            sRet = sRet & "~Bec" & Format(Now(), "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sRet = sRet & parTeilName4Sql & ".tmp"
            Else
                sRet = sRet & Format((Rnd() * 10000), "#####") & ".tmp"
            End If

        End If
        sGetTempFileName = sRet
    End Function


    Public Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean

        ' True if even one pixel overlaps a working area. Working areas exclude the taskbar.
        For Each screen__1 As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            If screen__1.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function BuildSettingsStringOfForm(parForm As Form) As String
        ' A maximized form saves its RestoreBounds, so restoring it keeps the normal size.
        ' Example: "10;20;800;600;maximized".
        If parForm.WindowState = FormWindowState.Maximized Then
            Return parForm.RestoreBounds.Left & ";" &
                parForm.RestoreBounds.Top & ";" &
                parForm.RestoreBounds.Width & ";" &
                parForm.RestoreBounds.Height & ";" &
                "maximized"
        Else
            Return parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function

    Public Sub LoadSettingStringToForm(parForm As Form, parStr As String)
        ' Errors are suppressed only without a debugger, so bad numbers still show up while
        ' debugging.
        If IsDesignNET() = False Then On Error Resume Next

        Dim localStr As String = parStr

        If localStr.Contains(";") Then
            Dim arr() As String = localStr.Split(";"c)
            ' Strings with fewer than four fields are ignored.
            If arr.Length >= 4 Then
                Dim left As Integer = Integer.Parse(arr(0))
                Dim top As Integer = Integer.Parse(arr(1))
                Dim width As Integer = Integer.Parse(arr(2))
                Dim height As Integer = Integer.Parse(arr(3))

                Dim rect As New Rectangle(left, top, width, height)
                ' Bounds lying off every screen, e.g. on a removed monitor, are not applied. The
                ' maximized state is still applied.
                If IsVisibleOnAnyScreen(rect) = True Then
                    parForm.Left = left
                    parForm.Top = top
                    parForm.Width = width
                    parForm.Height = height
                End If

                ' A fifth field that is not empty maximizes the form.
                If arr.Length = 5 AndAlso arr(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If

    End Sub


    Public Function ReplaceUmlaute(parStrOriginal As String, parDoMsgBoxForDebug As Boolean) As String
        Dim myStr As String = parStrOriginal

        If parDoMsgBoxForDebug Then MsgBox(myStr)

        ' Only German umlauts and ß are replaced. "Größe" becomes "Groesse".
        If myStr.Contains("Ü") Then
            myStr = myStr.Replace("Ü", "Ue")
        End If
        If myStr.Contains("ü") Then
            myStr = myStr.Replace("ü", "ue")
        End If
        If myStr.Contains("Ä") Then
            myStr = myStr.Replace("Ä", "Ae")
        End If
        If myStr.Contains("ä") Then
            myStr = myStr.Replace("ä", "ae")
        End If
        If myStr.Contains("Ö") Then
            myStr = myStr.Replace("Ö", "Oe")
        End If
        If myStr.Contains("ö") Then
            myStr = myStr.Replace("ö", "oe")
        End If
        If myStr.Contains("ß") Then
            myStr = myStr.Replace("ß", "ss")
        End If
        If parDoMsgBoxForDebug Then MsgBox(myStr)

        Return myStr
    End Function


    Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String
        'BP-ini-Wert-Zugriff, Gibt den Lizenz-Pfad zurück
        'Optional bInitStatic: Hierbei RESET der Static-Variable um den Pfad neu zu holen. 

        Static sLizPath As String = ""

        Dim sSektor As String = "LIZENZ"
        Dim bHideMessagIfNotExist As Boolean = False
        Dim sAccess As String = "LIZENZ_A"
        Dim sPath4A As String = ""

        ' The Static path lasts for the whole process and is only cleared through bInitStatic.
        If bInitStatic Then sLizPath = ""

        ' An empty result is not cached, so the INI file is read again on every call.
        If sLizPath = "" Then

            ' A missing LIZENZ entry shows the installation error box.
            sLizPath = WinPfad(sSektor, bHideMessagIfNotExist)

            ' LIZENZ_A replaces LIZENZ only if that directory exists.
            sPath4A = Bechwin_Eintrag("Datei Verzeichnisse", sAccess, "")

            If sPath4A <> "" Then
                If Right(sPath4A, 1) <> "\" And Right(sPath4A, 1) <> ":" Then sPath4A = sPath4A & "\"
                If System.IO.Directory.Exists(sPath4A) Then

                    sLizPath = sPath4A
                End If
            End If

        End If

        LizPfad4USER = sLizPath

    End Function

    ''' <summary>
    ''' These shadow the VB Left/Right inside this module. nLen is capped at the string length.
    ''' Nothing or a negative length returns "".
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String

        'use String.Substring to get left hand portion of string

        Try

            If sText Is Nothing Then

                Return ""

            End If

            If nLen > sText.Length Then

                nLen = sText.Length

            End If

            Return sText.Substring(0, nLen)

        Catch

            Return ""

        End Try

    End Function
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String


        'use String.Substring to get right hand portion of string

        Try

            If sText Is Nothing Then

                Return ""

            End If

            If nLen > sText.Length Then

                nLen = sText.Length

            End If

            Return sText.Substring(sText.Length - nLen)

        Catch

            Return ""

        End Try

    End Function

    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        'True als OK angeben wenn dem BP.Ini-oder Bp-Groß-Var-Inhalt der in sInternTestVers_Wanted übergeben wurde
        'mit dem Inhalt von sInternTestVersionBehelfsKennung entspricht.
        'Gibt True wenn eben nur ohne Parameter aufgerufen!

        'Gibt True wenn ohne Parameter aufgerufen wurde
        If sInternTestVers_Wanted = "" Then
            bIsNewVers = True
            Exit Function
        End If

        Dim sAktVersKennung As String
        ' Caches the INI value for all later calls. "NO_TESTVERS" marks a missing entry, so the
        ' file is never read again. A stored "NO_TESTVERS" is treated like an empty entry.
        Static sInternTestVersionBehelfsKennung As String

        'Bp.Ini-Test-Vers-Kenung-Eintrag ermitteln, wenn noch nicht in Bp-Groß-Var gemacht. f. Folgegng-Aufrufe
        If sInternTestVersionBehelfsKennung <> "" Then
            If sInternTestVersionBehelfsKennung = "NO_TESTVERS" Then
                sAktVersKennung = ""
            Else
                sAktVersKennung = sInternTestVersionBehelfsKennung
            End If
        Else
            sAktVersKennung = Bechwin_Eintrag("INTERN", "TestVers", "")
        End If

        If sAktVersKennung = sInternTestVers_Wanted Then  'Wenn Wunsch-Vers-Eintrag u. Aktueller Ini-Eintrag gleich
            bIsNewVers = True
        End If

        'für weitere Aufrufe (Behelfs-)Groß-Var füllen
        sInternTestVersionBehelfsKennung = sAktVersKennung
        If sInternTestVersionBehelfsKennung = "" Then sInternTestVersionBehelfsKennung = "NO_TESTVERS"

    End Function
End Module
