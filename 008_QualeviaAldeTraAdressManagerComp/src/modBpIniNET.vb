Imports System
Imports System.Runtime.InteropServices
Public Module ModBpIniNET


    ''' <summary>
    ''' Reads one key from AldeTra.INI. A missing or empty value falls back to vSetDefault, and a
    ''' non-empty default is also written to the file, so the next read finds it. vSetDefault must
    ''' not be Nothing: its ToString throws, the catch shows a message and "" is returned.
    ''' </summary>
    Function Bechwin_Eintrag _
    (ByRef sAppGruppenname As String,
    ByRef sAppKey As String,
    ByVal vSetDefault As Object) _
     As String
        Dim sRet As String = ""
        Dim sWertBuffer As String
        Dim sDefBuffer As String
        Dim nLen As Integer
        Dim sIniName As String

        Try
            sIniName = "AldeTra.INI"


            ' 2000 characters is the most that is read; longer values come back cut to what fits.
            sWertBuffer = New String(Chr(0), 2000)

            ' The default doubles as the not-found marker, so a stored value equal to this text
            ' counts as missing.
            sDefBuffer = "Entry Not Found"
            nLen = GetPrivateProfileString _
                (sAppGruppenname,
                 sAppKey,
                 sDefBuffer,
                 sWertBuffer,
                 Len(sWertBuffer),
                 sIniName)

            ' nLen excludes the terminating null; 0 covers both an empty entry and an empty
            ' default.
            If nLen = 0 Or Left(sWertBuffer, nLen) = "Entry Not Found" Then
                If vSetDefault.ToString <> "" Then
                    sRet = vSetDefault.ToString
                    ' eintrag Nicht gefunden, vSetDefault enthaelt einen wert -> eintragen:
                    nLen = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    sRet = ""
                End If
            Else
                ' Zeichen Abschneiden, die hinter dem ersten '0' kommen.
                sWertBuffer = Left(sWertBuffer, nLen)
                sRet = sWertBuffer
            End If

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try

        Return sRet
    End Function


    ''' <summary>
    ''' Writes vToSet as text into AldeTra.INI and returns the API result; 0 when vToSet is
    ''' Nothing or the write fails.
    ''' </summary>
    Function Bechwin_Schreiben _
    (ByRef sAppGruppenname As String,
     ByRef sAppKey As String,
     ByVal vToSet As Object) _
     As Integer

        Dim nRet As Integer = 0
        Dim sWert As String
        Dim sIniName As String

        Try
            sIniName = "AldeTra.INI"

            If vToSet Is Nothing Then
                Return nRet
            End If

            sWert = vToSet.ToString
            nRet = WritePrivateProfileString _
            (sAppGruppenname, sAppKey, sWert, sIniName)

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
        End Try

        Return nRet

    End Function


    ''' <summary>
    ''' Uses the system ANSI code page, so one byte per character only holds for single-byte code
    ''' pages.
    ''' </summary>
    Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function


    ''' <summary>
    ''' Looks up sKennung under [Datei Verzeichnisse] and returns it ending in '\' or ':', or ""
    ''' when the entry is missing. It may also set bImNetz, which this function only ever turns on,
    ''' never off.
    ''' </summary>
    Function WinPfad _
(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) _
     As String
        ' in AldeTra.ini Fkt. und INI MAsken sorgen dafuer, dass
        ' unter Win95 eine kurze Form fuer die Pfade gefunden wird.
        ' unter NT geht das eh nicht, daher kann davon
        ' ausgegangen werden, dass ein direkter Eintrag steht:

        Dim nLen As Integer
        Dim sDefLen As String
        Dim sIniName, sGruppe, sSchluessel, sWert As String

        ' Errors do not stop the function; each failing line is skipped.
        On Error Resume Next

        sIniName = "AldeTra.INI"
        sGruppe = "Datei Verzeichnisse"
        sSchluessel = Trim(sKennung)


        ' Paths longer than 255 characters come back cut.
        sWert = New String(Chr(0), 255)

        sDefLen = "Entry Not Found"

        nLen = GetPrivateProfileString _
                (sGruppe,
                 sSchluessel,
                 sDefLen,
                 sWert,
                 Len(sWert),
                 sIniName)

        ' Unlike Bechwin_Eintrag, an empty entry is not treated as missing: nLen = 0 gives "",
        ' without a message.
        If Left(sWert, nLen) = "Entry Not Found" Then
            If Not bNoMsgIfNotFound Then
                MsgBox _
                    ("Eintrag '" & sSchluessel & _
                     "'=.. oder Gruppe [" & _
                     sGruppe & "] oder Datei '" & _
                     sIniName & "' Nicht gefunden !",
                  MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
                  "INSTALLATIONS-FEHLER")
            End If

            Return ""
        End If
        If nLen = 0 Then Return ""

        ' Zeichen Abschneiden, die hinter dem ersten '0' kommen.
        sWert = Left(sWert, nLen)

        ' Terminierendes '\' erzwingen.
        If Right(sWert, 1) <> ":" And Right(sWert, 1) <> "\" Then sWert = sWert & "\"

        ' vor testen: von wo ? (Lokal oder Netz)
        If bImNetz = False Then
            ' den konkreten pfad getestet:
            If GetDriveType(Left(sWert, 2)) = 4 Or _
                    Left(sWert, 2) = "\\" Then
                bImNetz = True
            Else
                ' Wenn die Netzwerk-Management Datei sagt, auf welchem laufwerk die Daten liegen,
                ' dann hat das Vorrang, auch wenn der cliente auch ein lokales Laufwerk hat,
                ' das die gleichen Buchstaben hat.
                If Bechwin_Eintrag("SYS", "Netz", "") <> "" Then
                    bImNetz = True
                End If
            End If
        End If

        Return sWert
    End Function


    Public Function GetTempFileName(Optional sTeilName4Sql As String = "") As String
        Return sGetTempFileName(False, sTeilName4Sql)
    End Function
    ''' <summary>
    ''' Windows is always asked for a temp name first. When GETDBMode() &gt; 1 and the wrapper is
    ''' allowed, that name is replaced by tmp + "~Bec" + a 12-digit timestamp + parTeilName4Sql or a
    ''' random number + ".tmp".
    ''' </summary>
    Public Function sGetTempFileName(Optional parDontUseWrapper As Boolean = False, Optional parTeilName4Sql As String = "") As String
        Dim sTempFile As String
        sTempFile = New String(vbNullChar, 255)
        GetWinApiTempFileName(Environ("tmp"), "~Bec", 0, sTempFile)
        ' The buffer comes back null-padded, so it is cut at the first null.
        If InStr(sTempFile, vbNullChar) > 0 Then sTempFile = Left(sTempFile, InStr(sTempFile, vbNullChar) - 1)


        If Qualevia.Allgemein.DB.BPDBEngine.GETDBMode() > 1 And parDontUseWrapper = False Then
            If IO.File.Exists(sTempFile) Then IO.File.Delete(sTempFile)
            Randomize()
            sTempFile = Environ("tmp")
            If Right(sTempFile, 1) <> "\" Then sTempFile = sTempFile & "\"
            sTempFile = sTempFile & "~Bec" & Format(Now, "yyMMddHHmmss")

            If parTeilName4Sql <> "" Then
                ' to have the option for customer to switch on SQL Logging we use a
                ' common name here:
                sTempFile = sTempFile & parTeilName4Sql & ".tmp"
            Else
                ' The random part has no fixed width: 42.7 formats as "43", and values below 0.5
                ' give no digits at all.
                sTempFile = sTempFile & Format(Rnd() * 10000, "#####") & ".tmp"
            End If

        End If
        Return sTempFile
    End Function


    ''' <summary>
    ''' One pixel of overlap with any screen's working area is enough to return True.
    ''' </summary>
    Public Function IsVisibleOnAnyScreen(Rect As Rectangle) As Boolean 'auf allen Screens 
        For Each myScreen As Screen In Screen.AllScreens
            ' Determine if you want only to be within the working area 
            If myScreen.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Format "left;top;width;height", plus ";maximized" for maximized forms, e.g.
    ''' "100;50;800;600;maximized". RestoreBounds keeps the normal size, so restoring later returns
    ''' to it.
    ''' </summary>
    Public Function BuildSettingsStringOfForm(parForm As System.Windows.Forms.Form) As String
        Dim str As String
        If parForm.WindowState = FormWindowState.Maximized Then
            str = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";maximized"
        Else
            str = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
        Return str
    End Function
    ''' <summary>
    ''' Reverses BuildSettingsStringOfForm. Outside the debugger parse errors are skipped line by
    ''' line; under it they are raised. Fewer than four fields change nothing; exactly five maximize
    ''' unless the fifth is empty, six or more do not.
    ''' </summary>
    Public Sub LoadSettingStringToForm(parForm As System.Windows.Forms.Form, parStr As String)
        If IsDesignNET() = False Then
            On Error Resume Next
        End If

        Dim str As String = parStr
        If str.Contains(";") Then
            Dim arr As String()
            arr = str.Split(";"c)
            If arr.Length >= 4 Then

                Dim x As Integer = Integer.Parse(arr(0))
                Dim y As Integer = Integer.Parse(arr(1))
                Dim w As Integer = Integer.Parse(arr(2))
                Dim h As Integer = Integer.Parse(arr(3))

                Dim myRec As New System.Drawing.Rectangle(x, y, w, h)
                ' Off-screen bounds are dropped, but maximizing below still applies.
                If IsVisibleOnAnyScreen(myRec) = True Then
                    ' set only if form would be visible:
                    parForm.Left = x
                    parForm.Top = y
                    parForm.Width = w
                    parForm.Height = h
                End If
                If arr.Length = 5 AndAlso arr(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' "Größe" becomes "Groesse". With parDoMsgBoxForDebug the text is shown before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(parStrOriginal As String, parDoMsgBoxForDebug As Boolean) As String
        Dim str As String = parStrOriginal
        If parDoMsgBoxForDebug Then MsgBox(str)
        If str.Contains("Ü") Then str = str.Replace("Ü", "Ue")
        If str.Contains("ü") Then str = str.Replace("ü", "ue")
        If str.Contains("Ä") Then str = str.Replace("Ä", "Ae")
        If str.Contains("ä") Then str = str.Replace("ä", "ae")
        If str.Contains("Ö") Then str = str.Replace("Ö", "Oe")
        If str.Contains("ö") Then str = str.Replace("ö", "oe")
        If str.Contains("ß") Then str = str.Replace("ß", "ss")
        If parDoMsgBoxForDebug Then MsgBox(str)
        Return str
    End Function

    ''' <summary>
    ''' The licence path is cached in a static; bInitStatic clears it so the INI is read again.
    ''' LIZENZ_A wins only if that directory exists. An empty result is not cached, so the next call
    ''' reads again.
    ''' </summary>
    Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String
        Dim gruppe As String
        Dim schluessel As String
        Dim sAdditionalPath As String = ""
        Static sPath As String = ""
        If bInitStatic Then
            sPath = ""
        End If
        If sPath = "" Then
            sPath = WinPfad("LIZENZ", False)
            gruppe = "Datei Verzeichnisse"
            schluessel = "LIZENZ_A"
            ' Der Schluessel LIZENZ_A steht konkret fuer einen User-Lizenzpfad, 
            ' Evt ist er nicht gesetzt. Wenn vorhanden und das Verzeichnis existiert, hat er Vorrang.
            sAdditionalPath = Bechwin_Eintrag(gruppe, schluessel, "")
            If sAdditionalPath <> "" Then
                If Right(sAdditionalPath, 1) <> "\" And Right(sAdditionalPath, 1) <> ":" Then sAdditionalPath = sAdditionalPath & "\"
                If IO.Directory.Exists(sAdditionalPath) Then
                    sPath = (sAdditionalPath)
                End If
            End If

        End If


        Return sPath
    End Function


    ''' <summary>
    ''' nLen is clamped to the length; Nothing or a negative nLen returns "".
    ''' </summary>
    Function Left(sText As String, nLen As Integer) As String
        Try
            If Not IsNothing(sText) Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(0, nLen)
            End If
        Catch
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Right("abc", 5) returns "abc"; Nothing or a negative nLen returns "".
    ''' </summary>
    Function Right(sText As String, nLen As Integer) As String
        Try
            If Not IsNothing(sText) Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(sText.Length - nLen)
            End If
        Catch
            Return ""
        End Try
        Return ""
    End Function



    ''' <summary>
    ''' With no wanted version the result is always True. Otherwise it compares with [INTERN]
    ''' TestVers, read from the INI once and then cached.
    ''' </summary>
    Function bIsNewVers(Optional sInternTestVers_Wanted As String = "", Optional bSetGlobaleVari As Boolean = False) As Boolean
        Dim bRet As Boolean
        Dim sInternTestVers_Live As String
        Static sInternTestVers As String


        If sInternTestVers_Wanted = "" Then
            ' wenn keine angabe, dann immer testversion
            bRet = True
        Else
            If sInternTestVers <> "" Then
                If sInternTestVers = "NO_TESTVERS" Then
                    sInternTestVers_Live = ""
                Else
                    sInternTestVers_Live = sInternTestVers
                End If
            Else

                ' testversion laden:
                sInternTestVers_Live = Bechwin_Eintrag _
                    ("INTERN", "TestVers", "")
            End If

            ' testen:
            If sInternTestVers_Live = sInternTestVers_Wanted Then bRet = True

            ' sichern:
            sInternTestVers = sInternTestVers_Live
            ' The marker keeps a cached empty setting apart from "not loaded yet", so an empty
            ' TestVers does not cause repeated INI reads.
            If sInternTestVers = "" Then sInternTestVers = "NO_TESTVERS"

        End If


        Return bRet

    End Function

End Module
