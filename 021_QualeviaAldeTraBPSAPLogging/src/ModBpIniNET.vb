' Builds on INI lookups and writes against the fixed file name AldeTra.INI. Bechwin_Eintrag writes
' a non-empty default back when a key is absent, so reading can change the file. WinPfad reads
' folder paths from [Datei Verzeichnisse], adds the trailing backslash and sets the shared
' KonstantenNET.bImNetz flag. LizPfad4USER and bIsNewVers keep their INI results in Static
' variables across calls. Further helpers build temp file names, save and restore form bounds as a
' semicolon string, and transliterate German umlauts.
Imports System.Text
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Runtime.InteropServices

''' <summary>
''' Reads and writes settings in AldeTra.INI. The module's own Left and Right take precedence
''' over the VB string functions for calls made inside this module.
''' </summary>
Public Module ModBpIniNET
    ''' <summary>
    ''' Looks up sAppKey in section sAppGruppenname. The sentinel "Entry Not Found" as API default
    ''' marks a missing key, and a length of 0 counts as missing too, so an empty entry is treated
    ''' like an absent one. Example: key absent, vSetDefault "5" returns "5" and writes the key as
    ''' 5; vSetDefault "" returns "" and writes nothing. Errors show a message box and return "".
    ''' </summary>
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String
        Dim sReturn As String = ""
        Dim nLen As Integer
        Dim sDef As String
        Dim sBuffer As String
        Dim sTemp As String

        Try

            'wo liegt die INI ?
            sTemp = "AldeTra.INI"

            'DEFINITION UND DIMENSION DER SCHNITTSTELLENVARIABLEN
            sBuffer = New String(Chr(0), 2000)
            sDef = "Entry Not Found"

            'AUFRUF UND SUCHE
            nLen = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, sDef, sBuffer, Len(sBuffer), sTemp)

            'SUCHERGEBNIS ÜBERPRÜFEN
            If nLen = Nothing Or Left(sBuffer, nLen) = "Entry Not Found" Then
                If vSetDefault.ToString <> "" Then
                    'RÜCKGABEWERT FÜR IM FALLE DES NICHTAUFFINDENS DES EINTRAGES


                    'SETZE STANDARDWERT !
                    sReturn = vSetDefault.ToString
                    nLen = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)

                Else
                    sReturn = ""
                End If
            Else
                'EXTRAKTION DER DATEN
                sBuffer = Left(sBuffer, nLen)

                'RÜCKGABEWERT FÜR DIE FUNKTION
                sReturn = sBuffer
            End If

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try

        Return sReturn

    End Function

    ''' <summary>
    ''' Writes vToSet.ToString() as the key's value and returns the API's integer result. It returns
    ''' 0 without writing when vToSet is Nothing, and 0 after an error, which also shows a message
    ''' box.
    ''' </summary>
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer
        Dim nReturn As Integer = 0
        Dim sEntry As String
        Dim sTemp As String

        Try
            'wo liegt die INI ?
            sTemp = "AldeTra.INI"

            If vToSet Is Nothing Then Return nReturn
            sEntry = vToSet.ToString
            nReturn = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, sEntry, sTemp)

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
        End Try

        Return nReturn

    End Function

    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        ' Encoding.Default is used, so the bytes depend on the runtime's default code page.
        Dim enc As System.Text.Encoding = System.Text.Encoding.Default
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns the folder stored under the trimmed sKennung in [Datei Verzeichnisse], with a
    ''' backslash added unless it ends in \ or a colon. For example, "H:\Daten" becomes "H:\Daten\",
    ''' while "H:" stays "H:". A missing entry returns "" and shows a critical message box unless
    ''' bNoMsgIfNotFound is set.
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        Dim nLen As Integer
        Dim sDef As String
        Dim hKey As String
        Dim hEntry As String
        Dim sBuffer As String
        Dim hIni As String

        WinPfad = ""
        On Error Resume Next

        'wo liegt die INI ?
        hIni = "AldeTra.INI"

        hKey = "Datei Verzeichnisse"
        hEntry = Trim$(sKennung)

        'DEFINITION UND DIMENSION DER SCHNITTSTELLENVARIABLEN
        sBuffer = New String(Chr(0), 255)
        sDef = "Entry Not Found"
        'AUFRUF UND SUCHE
        nLen = KonstantenNET.GetPrivateProfileString(hKey, hEntry, sDef, sBuffer, Len(sBuffer), hIni)
        'SUCHERGEBNIS ÜBERPRÜFEN
        If (Left(sBuffer, nLen) = "Entry Not Found") Then
            If Not bNoMsgIfNotFound Then MsgBox("Eintrag '" & hEntry & "'=.. oder Gruppe [" & hKey & "] oder Datei '" & hIni & "' Nicht gefunden !", vbCritical, "INSTALLATIONS-FEHLER")
            'FUNKTION BEENDEN
            Exit Function
        Else
            'EXTRAKTION DER DATEN
            sBuffer = Left(sBuffer, nLen)
        End If
        ' An existing empty entry is not treated as missing here; it comes back as "".
        If nLen = 0 Then Exit Function
        If Right(sBuffer, 1) <> ":" And Right(sBuffer, 1) <> "\" Then
            sBuffer = sBuffer & "\"
        End If
        ' bImNetz is only ever set to True here, so once set the check is skipped on later calls.
        ' A path counts when GetDriveType on its first two characters returns 4 or it starts with
        ' \\. Otherwise, a non-empty [SYS] Netz entry sets the flag.
        If Not KonstantenNET.bImNetz Then
            If KonstantenNET.GetDriveType(Left(sBuffer, 2)) = 4 Or Left(sBuffer, 2) = "\\" Then
                KonstantenNET.bImNetz = True
            Else
                If ModBpIniNET.Bechwin_Eintrag("SYS", "Netz", "") <> "" Then
                    KonstantenNET.bImNetz = True
                End If
            End If
        End If
        'RÜCKGABEWERT FÜR DIE FUNKTION
        WinPfad = sBuffer

        Exit Function
    End Function

    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function

    ''' <summary>
    ''' Gets an API name with prefix ~Bec in the TMP folder and cuts it at the first null character.
    ''' When GETDBMode is above 1 and parDontUseWrapper is False, any file at that name is deleted
    ''' and a name is built instead. It is the TMP folder plus ~Bec, a yyMMddHHmmss timestamp,
    ''' parTeilName4Sql or a random number, and .tmp. This name is not created on disk, and two
    ''' calls in the same second with the same parTeilName4Sql give the same name.
    ''' </summary>
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String
        Dim TempPath As String
        Dim PreFix As String

        TempPath = New String(Chr(0), 255)
        PreFix = "~Bec"            'Prefix for temp file.

        KonstantenNET.GetWinApiTempFileName(Environ("tmp"), PreFix, 0, TempPath)
        If (InStr(TempPath, Chr(0)) > 0) Then
            TempPath = Left(TempPath, InStr(TempPath, Chr(0)) - 1)
        End If

        If Qualevia.Allgemein.DB.BPDBEngine.GETDBMode > 1 And parDontUseWrapper = False Then
            If IO.File.Exists(TempPath) Then IO.File.Delete(TempPath)
            Randomize()
            TempPath = Environ("tmp")
            If Right(TempPath, 1) <> "\" Then
                TempPath = TempPath & "\"
            End If
            TempPath = TempPath & "~Bec" & Format(DateTime.Now, "yyMMddHHmmss")

            If parTeilName4Sql <> "" Then
                TempPath = TempPath & parTeilName4Sql & ".tmp"
            Else
                ' "#####" rounds and prints no leading zeros, so Rnd()*10000 = 0.3 adds nothing
                ' and 9999.6 adds 10000.
                TempPath = TempPath & Format(Rnd() * 10000, "#####") & ".tmp"
            End If
        End If

        sGetTempFileName = TempPath
    End Function

    ''' <summary>
    ''' A rectangle overlapping any screen's working area, even partly, counts as visible.
    ''' </summary>
    Public Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean
        For Each scr As Screen In Screen.AllScreens
            If scr.WorkingArea.IntersectsWith(Rect) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Produces the string that LoadSettingStringToForm parses. A maximized form stores its
    ''' RestoreBounds so the normal size survives, e.g. "100;50;800;600;maximized".
    ''' </summary>
    Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        Dim rv As String
        Dim lRect As Rectangle

        If parForm.WindowState = FormWindowState.Maximized Then
            lRect = parForm.RestoreBounds
            rv = lRect.Left & ";" & lRect.Top & ";" & lRect.Width & ";" & lRect.Height & ";maximized"
        Else
            rv = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If

        Return rv
    End Function

    Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Errors are resumed only without a debugger, so a bad number raises while debugging.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If

        Dim lstr As String = parStr

        If lstr.Contains(";") Then
            Dim arr() As String = lstr.Split(";"c)

            If arr.Length >= 4 Then
                Dim nLeft As Integer = Integer.Parse(arr(0))
                Dim top As Integer = Integer.Parse(arr(1))
                Dim width As Integer = Integer.Parse(arr(2))
                Dim height As Integer = Integer.Parse(arr(3))
                Dim mRect As Rectangle = New Rectangle(nLeft, top, width, height)

                ' Bounds that lie on no present screen are ignored, and the form keeps its
                ' position and size.
                If IsVisibleOnAnyScreen(mRect) Then
                    parForm.Left = nLeft
                    parForm.Top = top
                    parForm.Width = width
                    parForm.Height = height
                End If

                ' A fifth field that is not empty maximizes the form, even when the bounds
                ' were rejected. Six or more fields do not maximize it.
                If arr.Length = 5 AndAlso arr(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces umlauts and ß with two-letter forms, so "Größe Übung" becomes "Groesse Uebung". No
    ''' replacement contains an umlaut, so the order does not matter.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim rv As String = parStrOriginal

        If parDoMsgBoxForDebug Then
            MsgBox(rv)
        End If

        If rv.Contains("Ü") Then rv = rv.Replace("Ü", "Ue")
        If rv.Contains("ü") Then rv = rv.Replace("ü", "ue")
        If rv.Contains("Ä") Then rv = rv.Replace("Ä", "Ae")
        If rv.Contains("ä") Then rv = rv.Replace("ä", "ae")
        If rv.Contains("Ö") Then rv = rv.Replace("Ö", "Oe")
        If rv.Contains("ö") Then rv = rv.Replace("ö", "oe")
        If rv.Contains("ß") Then rv = rv.Replace("ß", "ss")

        If parDoMsgBoxForDebug Then
            MsgBox(rv)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Returns the license folder, cached until bInitStatic clears it. It starts from
    ''' WinPfad("LIZENZ") and is replaced by LIZENZ_A, with a backslash added, when that names an
    ''' existing folder. An empty result is not cached, so the INI is read again on the next call.
    ''' </summary>
    Public Function LizPfad4USER(Optional bInitStatic As Boolean = False) As String
        Static sLizPfad As String = ""
        LizPfad4USER = ""
        'Lizenzschlüssel vom PC wg. Lizenzanzahl:
        'wir nehmen für den AldeTra-LIZENZ-PFAD den Eintrag im Abschntt [Datei Verzeichnisse] der BEC.INI
        'LIZENZ=H:\AVASchub\RulesNET\Lizenzen
        'LIZENZ_A= (eintrag kopieren, oder leer, dann wird LIZENZ genommen)

        If bInitStatic Then
            sLizPfad = ""
        End If

        If sLizPfad = "" Then
            sLizPfad = WinPfad("LIZENZ")
            Dim sEx As String = Bechwin_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")

            If sEx <> "" Then
                If Right(sEx, 1) <> "\" And Right(sEx, 1) <> ":" Then sEx = sEx & "\"
                If Directory.Exists(sEx) Then
                    sLizPfad = sEx
                End If
            End If
        End If
        LizPfad4USER = sLizPfad
    End Function


    ''' <summary>
    ''' nLen beyond the length is clamped, and Nothing or a negative nLen returns "". For example,
    ''' Left("abc", 5) gives "abc".
    ''' </summary>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText Is Nothing Then Return ""

            If nLen > sText.Length Then
                nLen = sText.Length
            End If

            Return sText.Substring(0, nLen)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The same rules apply from the end: Right("abc", 5) gives "abc" and Right("abc", 0) gives "".
    ''' </summary>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        Try
            If sText Is Nothing Then Return ""

            If nLen > sText.Length Then
                nLen = sText.Length
            End If

            Return sText.Substring(sText.Length - nLen)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True when sInternTestVers_Wanted is empty or equals [INTERN] TestVers. The entry is read
    ''' once, and "NO_TESTVERS" caches an empty entry. Example: with TestVers=B2, "B2" returns True,
    ''' and a later "C" returns False without rereading.
    ''' </summary>
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional bSetGlobaleVari As Boolean = False) As Boolean
        Static sTestVersion As String
        Dim bRet As Boolean
        Dim sEx As String

        If sInternTestVers_Wanted = "" Then
            bRet = True
        Else
            ' A Static String starts as Nothing, which compares equal to "", so the first call
            ' reads the INI.
            If sTestVersion <> "" Then
                If sTestVersion = "NO_TESTVERS" Then
                    'kein Eintrag
                    sEx = ""
                Else
                    sEx = sTestVersion
                End If
            Else
                'Standard BEC!.INI ex. scheinbar nicht
                sEx = Bechwin_Eintrag("INTERN", "TestVers", "")
            End If

            If sEx = sInternTestVers_Wanted Then
                'Antwort JA, ist TestVers
                bRet = True
            Else
                'Antwort NEIN, ist keine TestVers
            End If

            sTestVersion = sEx

            If sTestVersion = "" Then sTestVersion = "NO_TESTVERS"
        End If

        bIsNewVers = bRet
    End Function

End Module
