Imports Qualevia.Allgemein.DB

''' <summary>
''' Helpers around AldeTra.INI. The file name has no path, so the Win32 profile functions look
''' for it in the Windows directory.
''' </summary>
Public Module ModBpIniNET

    ''' <summary>
    ''' Liefert von [sGruppename][parVar]=..
    ''' </summary>
    ''' <param name="parVar">sgruppenname"AVA-BP" und sKey</param>
    ''' <param name="parSetDefault">Zu setzender Default--Wert, falls Gruppe oder Key nicht vorhanden ist.</param>
    ''' <returns>Den Wert zu [sGruppename][parVar]=.. oder vSetDefault falls Key oder Gruppe nicht in INI vorhanden</returns>
    ''' <remarks>diese Funktion kann nicht in einer DLL mit reiner API-Anbindung (also zum Anmelde .exe-prg) benutzt werden.</remarks>
    Public Function Bechwin_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String
        ' Returns the value of [sAppGruppenname] sAppKey. If the entry is missing or empty and
        ' vSetDefault is not empty, it returns the default and also writes it into the INI, so
        ' the key exists afterwards. A Nothing default throws on ToString; that is caught, a
        ' message box appears and "" is returned.
        Dim sBuffer As String, sDefault As String, lBufferSize As Integer, sPfadDateiName As String

        Bechwin_Eintrag = ""
        Try

            sPfadDateiName = "AldeTra.INI"

            ' The API writes into this NUL-filled buffer and truncates longer values to 1999
            ' characters.
            sBuffer = New String(CChar(Chr(0)), 2000)
            ' Marker for a missing entry. A stored value that equals this text is treated as
            ' missing too.
            sDefault = "Entry Not Found"

            lBufferSize = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, sDefault, sBuffer, Len(sBuffer), sPfadDateiName)

            ' A present but empty key returns length 0, so it is handled the same way as a
            ' missing key and gets the default.
            If lBufferSize = 0 Or Left(sBuffer, lBufferSize) = "Entry Not Found" Then
                If vSetDefault.ToString <> "" Then
                    Bechwin_Eintrag = CStr(vSetDefault.ToString)
                    ' The write result is not checked. A failed write still returns the
                    ' default.
                    lBufferSize = Bechwin_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Bechwin_Eintrag = ""
                End If
            Else
                ' Keeps only the characters the API reported and drops the NUL padding.
                sBuffer = Left(sBuffer, lBufferSize)
                Bechwin_Eintrag = sBuffer
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Schreibt in Gruppe den Wert vToSet zu dem sAppKey in BP-INI oder erzeugt neuen KEY und GRUPPE-
    ''' </summary>
    ''' <param name="vToSet">Der Wert der zu setzen ist.</param>
    ''' <returns>Zeigt den Erfolg: 1=Ok, 0=Failure</returns>
    ''' <remarks>Groß/Kleinschreibung wird berücksichtigt und sAppGruppenname und sAppKey können Leerzeichen enthalten
    ''' diese Funktion kann nicht in einer DLL mit reiner API-Anbindung (also zum Anmelde .exe-prg) benutzt werden.</remarks>
    Public Function Bechwin_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer
        ' Returns the nonzero API result on success and 0 on failure. A Nothing value writes
        ' nothing and returns 0.
        Dim sBuffer As String, sPfadDateiName As String, bReturn As Integer
        bReturn = 0

        Try
            sPfadDateiName = "AldeTra.INI"

            If vToSet Is Nothing Then Return bReturn

            sBuffer = vToSet.ToString
            bReturn = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, sBuffer, sPfadDateiName)

        Catch ex As Exception
            MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " & ex.Message)
        End Try
        Bechwin_Schreiben = bReturn
    End Function

    ''' <summary>
    ''' Wandelt einen Text ins Default-Encoding (z.B: für ODBC-Funktionen)
    ''' </summary>
    ''' <param name="str"># Neue Version: Das Default-Encoding wird bei der Anmeldung festgelegt.
    ''' # Alte Version: StringToByteArray to ARRAY, STRING * 1</param>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        ' Encoding.Default is the machine's ANSI code page in .NET Framework. Characters
        ' missing from that code page come out as '?'.
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function


    ''' <summary>
    ''' Demo-Funktion um aus [Datei Verzeichnisse] den entsprechenden Eintrag zu sKennung also
    ''' dann z.B. LIZENZ = x:\dsdsfds.ini zu liefern.
    ''' </summary>
    ''' <param name="sKennung">Wird als "KEY" auf Gruppe [Datei Verzeichnisse] interpretiert z.B. LIZENZ</param>
    ''' <returns>Kompletter Pfad, wenn "..", sonst String = ""</returns>
    ''' <remarks>Es wird kein Test auf Laufwerk-Existenz gemacht. Hier auch noch kein Beispiel wie man bCheckExists =0 setzt, also unterdrücken der Msgbox.</remarks>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String
        ' Returns the [Datei Verzeichnisse] path for sKennung with a trailing "\", or "" if
        ' not found. On Error Resume Next means any runtime error simply ends with the value
        ' set so far.
        Dim sGruppe As String
        Dim sKey As String
        Dim sBuffer As String
        Dim sDefault As String
        Dim lBufferSize As Integer
        Dim sPfadDateiName As String

        WinPfad = ""
        On Error Resume Next

        'Das ist Pfad/ INI
        sPfadDateiName = "AldeTra.INI"

        'Gruppe
        sGruppe = "Datei Verzeichnisse"
        sKey = Trim(sKennung)
        'Setzt größeren Puffer und füllt ihn mit Füllzeichen
        sBuffer = New String(CChar(Chr(0)), 255)
        sDefault = "Entry Not Found"
        lBufferSize = KonstantenNET.GetPrivateProfileString(sGruppe, sKey, sDefault, sBuffer, Len(sBuffer), sPfadDateiName)

        ' Only the marker counts as missing. An empty entry shows no message and comes back as "".
        If Left(sBuffer, lBufferSize) = "Entry Not Found" Then
            If Not bNoMsgIfNotFound Then
                MsgBox("Eintrag '" & sKey & "'=.. oder Gruppe [" & sGruppe & "] oder Datei '" & sPfadDateiName & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
        ElseIf lBufferSize > 0 Then
            sBuffer = Left(sBuffer, lBufferSize)
            ' "D:\Daten" becomes "D:\Daten\". A bare drive "C:" is left unchanged.
            If Right(sBuffer, 1) <> ":" And Right(sBuffer, 1) <> "\" Then sBuffer = sBuffer & "\"
            'Nur beim ersten mal muss der Test laufen
            If KonstantenNET.bImNetz = False Then
                ' A UNC path or drive-type result 4 sets the flag. Otherwise a non-empty [SYS]
                ' Netz entry does; its empty default causes no write.
                If KonstantenNET.GetDriveType(Left(sBuffer, 2)) = 4 Or Left(sBuffer, 2) = "\\" Then
                    KonstantenNET.bImNetz = True
                Else
                    If Bechwin_Eintrag("SYS", "Netz", "") <> "" Then
                        KonstantenNET.bImNetz = True
                    End If
                End If
            End If
            WinPfad = sBuffer
        End If

    End Function


    ''' <summary>
    ''' Liefert einen temporären FileNamen im Win-TEMP-Pfad
    ''' </summary>
    ''' <returns>Ein Temp-Filename</returns>
    ''' <remarks></remarks>
    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        Return sGetTempFileName(False, sTeilName4Sql)
    End Function

    ''' <summary>
    ''' Stellt dir einen noch nicht angelegten temporären Datei-Name zur Verfügung. Doch aufpassen es kann bei mehreren Userzugriffen zu Problemen führen!!!
    ''' </summary>
    ''' <param name="parDontUseWrapper">Optional wahr -> Der Wrapper wird immer übergangen. Default = False.</param>
    ''' <param name="parTeilName4Sql">Optionaler TeilName, der zur Eindeutigkeit des Dateinames beitragen soll. Dies ist sinnvoll wenn diese Funktion in einer Schleife verwendet werden soll. Default = "".</param>
    ''' <returns>Eurn temporären Dateinamen</returns>
    ''' <remarks></remarks>
    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String
        ' Builds a temp file name. In DB mode above 1 (unless parDontUseWrapper), the API name
        ' is replaced by a timestamp name.
        Dim sNewTempf As String
        Dim sPath As String
        Dim sprefix As String

        sNewTempf = New String(CChar(Chr(0)), 255) 'möglichst MAX_PATH(255 Bytes)
        sPath = Environ("tmp")
        sprefix = "~Bec"
        KonstantenNET.GetWinApiTempFileName(sPath, sprefix, 0, sNewTempf)
        ' Cuts the buffer at the first NUL.
        If InStr(sNewTempf, Chr(0)) > 0 Then sNewTempf = Left(sNewTempf, InStr(sNewTempf, Chr(0)) - 1)

        If BPDBEngine.GETDBMode > 1 And parDontUseWrapper = False Then
            If IO.File.Exists(sNewTempf) Then IO.File.Delete(sNewTempf)
            Randomize()
            sNewTempf = Environ("tmp")
            If Right(sNewTempf, 1) <> "\" Then sNewTempf = sNewTempf & "\"
            ' Gives "C:\Temp\~Bec" plus a 12-digit second-resolution stamp. Two calls in the
            ' same second differ only by the suffix.
            sNewTempf = sNewTempf & "~Bec" & Format(Now(), "yyMMddHHmmss")
            If parTeilName4Sql <> "" Then
                sNewTempf = sNewTempf & parTeilName4Sql & ".tmp" 'Weil .. 8 chars max
            Else
                ' Rnd()*10000 formatted with "#####" gives 0 to 5 digits. A value below 0.5
                ' adds nothing.
                sNewTempf = sNewTempf & Format(Rnd() * 10000, "#####") & ".tmp"
            End If

        End If

        Return sNewTempf

    End Function

    ''' <summary>
    ''' Testet ob die Form sichtbar ist (--> Form könnte beim nächsten Systemstart außerhalb des Sichtbereichs landen, falls man aus Kolloquy den 2.Monitor rausfasst.)
    ''' </summary>
    ''' <param name="Rect">Das FormRechteck, dessen Sichtbarkeit überprüft werden soll.</param>
    ''' <returns>Boolean -> Wahr, falls Form-Sichtbar, sonst Falsch.</returns>
    ''' <remarks></remarks>
    Public Function IsVisibleOnAnyScreen(Rect As Rectangle) As Boolean
        ' Any overlap with a working area counts as visible, even one pixel.
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(Rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Erzeugt einen kompletten Setting String (=IniEintrag) für die Form. ("Left;Top;Width;Height" optional mit zusätzlich "; MaximizedWindow"). Konvensionskonform als Funktion ohne Nebeneffekt.
    ''' </summary>
    ''' <param name="parForm">Die Form die eingelesen werden soll.</param>
    ''' <returns>Einen String der auch in die Registry/Ini-Datei zurückgeschrieben werden kann. Mit Hilfe der Funktion LoadSettingStringToForm(Form, String) kann wiederhergestellt werden.</returns>
    ''' <remarks></remarks>
    Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String
        ' When maximized, RestoreBounds is saved, so the normal size survives. This produces
        ' the fifth field that triggers re-maximizing.
        If parForm.WindowState = FormWindowState.Maximized Then
            Return parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";" & "maximized"
        Else
            Return parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height
        End If
    End Function

    ''' <summary>
    ''' Setzt die Formen Bounds aus dem übergebenen Settings-String. Optional geht auch Maximized, falls dieses ";Maximized" enthält. Der Bounds-Teil muss mit einem Semikolon abgeschlossen werden.
    ''' </summary>
    ''' <param name="parForm">Die Form, der die Bounds gesetzt werden sollen.</param>
    ''' <param name="parStr">Der Settings-String, der die geforderten Werte besitzt.</param>
    ''' <remarks></remarks>
    Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        ' Outside the debugger, errors are skipped. A field that fails Int32.Parse leaves that
        ' value 0, so "x;10;300;200" sets Left to 0.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If
        Dim strorg As String = parStr
        If strorg.Contains(";") Then
            Dim str() As String = strorg.Split(";"c)
            ' Fewer than four fields leaves the form unchanged.
            If str.Length >= 4 Then
                Dim l As Integer = Int32.Parse(str(0))
                Dim t As Integer = Int32.Parse(str(1))
                Dim w As Integer = Int32.Parse(str(2))
                Dim h As Integer = Int32.Parse(str(3))
                Dim r As Rectangle = New Rectangle(l, t, w, h)
                ' Off-screen bounds are not applied, but the maximized flag below still is.
                If IsVisibleOnAnyScreen(r) Then
                    parForm.Left = l
                    parForm.Top = t
                    parForm.Width = w
                    parForm.Height = h
                End If
                ' A fifth field maximizes only if it is not empty. "1;2;3;4;" splits into five
                ' fields but does not maximize.
                If str.Length = 5 AndAlso str(4).Trim() <> "" Then
                    parForm.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
    End Sub

    ''' <summary> BechTools.ReplaceUmlaut()
    ''' Wandelt alle Umlaute eines Strings in zusammengesetzte Buchstaben (z.B. ü -> ue) um
    ''' </summary>
    ''' <param name="parStrOriginal">Der umzuwandelnde String, der Umlaute enthält</param>
    ''' <param name="parDoMsgBoxForDebug">Falls wahr, wird angezeigt, was gerade bearbeitet wird.</param>
    ''' <returns>Der um-bastelte String.</returns>
    ''' <remarks>Umlaute werden so umgewandelt: ß -> ss, in Länder-Amerika werden dann z.B. größer/kleiner korrekt interpretiert</remarks>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        ' Replaces only these seven characters, so the result can be longer than the input.
        ' Other accented letters stay as they are.
        Dim strRet As String = parStrOriginal
        If parDoMsgBoxForDebug Then MsgBox(strRet)
        If strRet.Contains("Ü") Then strRet = strRet.Replace("Ü", "Ue")
        If strRet.Contains("ü") Then strRet = strRet.Replace("ü", "ue")
        If strRet.Contains("Ä") Then strRet = strRet.Replace("Ä", "Ae")
        If strRet.Contains("ä") Then strRet = strRet.Replace("ä", "ae")
        If strRet.Contains("Ö") Then strRet = strRet.Replace("Ö", "Oe")
        If strRet.Contains("ö") Then strRet = strRet.Replace("ö", "oe")
        If strRet.Contains("ß") Then strRet = strRet.Replace("ß", "ss")
        If parDoMsgBoxForDebug Then MsgBox(strRet)
        Return strRet
    End Function

    ''' <summary>
    ''' Liefert den Lizenz-Pfad des aktuellen Users.  
    ''' In H:.. liegt die DB !!  LIZENZ_A = x:\Meta\EDV\lizenz
    ''' </summary>
    ''' <param name="bInitStatic">bInitStatic optional, falls True-> setzt den statischen Speicher initial/leere (Nötig zb. beim User-Wechsel im Kolloquy).</param>
    ''' <returns>Den Pfad oder "" falls nicht gefunden</returns>
    ''' <remarks>Systematik im Namen: LizPfad4USER, VAssignLDB(), GetPrivateProfileString, INI-Dateizugriff 
    ''' In H:\ liegt die DB also so auch lizenz_A .. der Name des Wurzelordners muss nicht H sein</remarks>
    Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String
        ' Caches the license path in a Static variable. bInitStatic clears it, and an empty
        ' result is looked up again on the next call.
        Dim sGruppe As String
        Static sLizenzPfad As String = ""
        Dim sAbt As String
        LizPfad4USER = ""

        If bInitStatic Then sLizenzPfad = "" 'Im User-Wechsel notwendig

        If sLizenzPfad = "" Then
            'Gruppe
            sGruppe = "LIZENZ"

            'Globale Persistenz des internen Lizenzpfad (i.d.R mit H:\.. auf den Infosystem Servern)
            sLizenzPfad = WinPfad(sGruppe)

            sAbt = Bechwin_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
            If sAbt <> "" Then

                If Right(sAbt, 1) <> "\" And Right(sAbt, 1) <> ":" Then sAbt = sAbt & "\"
                ' LIZENZ_A replaces the LIZENZ path only if that directory exists.
                If IO.Directory.Exists(sAbt) Then sLizenzPfad = (sAbt)

            End If

        End If

        LizPfad4USER = sLizenzPfad


    End Function

    ''' <summary>
    ''' Entspricht weitgehend der Anwendung von VB-Left(), nur dass keine Exception bei zu großem Lenght-Parameter erfolgt.
    ''' </summary>
    ''' <param name="sText">Soll geschnitten werden</param>
    ''' <param name="nLen">Gewünschte Länge, wird bei Überschreitung durch sText einfach ignoriert</param>
    ''' <returns>Den geschnittenen String, oder "" wenn sText.Lenght leer oder Exception-Fall aufgetreten ist.</returns>
    ''' <remarks>Zb a$ = Left("Hallo Welt", 5) möchte dann a$="Hallo" zurückbekommen!</remarks>
    Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        ' Null returns "". A negative nLen makes Substring throw, which is caught as "".
        Try
            If Not sText Is Nothing Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(0, nLen)
            End If
            Return ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Entspricht weitgehend der Anwendung von VB-Right(), nur dass keine Exception bei zu großem Lenght-Parameter erfolgt.
    ''' </summary>
    ''' <param name="sText">Soll geschnitten werden</param>
    ''' <param name="nLen">Gewünschte Länge, wird bei Überschreitung durch sText einfach ignoriert</param>
    ''' <returns>Den geschnittenen String, oder "" wenn sText.Lenght leer</returns>
    ''' <remarks>Zb a$ = Right("Hallo Welt", 4) möchte dann a$="Welt" zurückbekommen!</remarks>
    Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        ' Null returns "". A negative nLen makes the start index exceed the length, and the
        ' exception is caught as "".
        Try
            If Not sText Is Nothing Then
                If nLen > sText.Length Then nLen = sText.Length
                Return sText.Substring(sText.Length - nLen)
            End If
            Return ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' BPBase-Entspricht-Funktion .. fragt die INI nach einem besonderen Key und liefert Booleans und das ggf. festlegen im Static Speicher.
    ''' </summary>
    ''' <param name="sInternTestVers_Wanted">Wird in der Bechwin_Eintrag INI gesucht.</param>
    ''' <param name="bSetGlobaleVari">Empfehlung: als Property definieren innerhalb der jeweiligen Klasse. Par=true setzt Klassen-Var Empfehlung: Property.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional ByVal bSetGlobaleVari As Boolean = False) As Boolean
        ' True when sInternTestVers_Wanted is empty or equals [INTERN] TestVers. The INI value
        ' is read once and cached; "NO_TESTVERS" marks a value that was read and found empty.
        Dim bReturn As Boolean
        Dim strGefunden As String
        Static sCurrentModuleVers As String
        'ERst mal alle anderen durchlassen ..
        If sInternTestVers_Wanted = "" Then 'Falls Empfehlung nicht beachtet wurde
            bReturn = True
        Else

            ' The Static starts as Nothing, which VB compares equal to "", so the first call
            ' reads the INI.
            If sCurrentModuleVers <> "" Then
                If sCurrentModuleVers = "NO_TESTVERS" Then
                    strGefunden = ""
                Else
                    strGefunden = sCurrentModuleVers
                End If
            Else
                strGefunden = Bechwin_Eintrag("INTERN", "TestVers", "")
            End If

            ' With TestVers=B, wanted "B" gives True and wanted "A" gives False. An empty INI
            ' value never matches a non-empty request.
            If strGefunden = sInternTestVers_Wanted Then
                bReturn = True
            End If
            sCurrentModuleVers = strGefunden
            If sCurrentModuleVers = "" Then
                sCurrentModuleVers = "NO_TESTVERS"
            End If
        End If

        Return bReturn
    End Function

End Module
