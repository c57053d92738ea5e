''' <summary>
''' Manages the application's connection to a licensing runtime object and turns its license data
''' into feature flags. InitLicenseServer creates the shared clsAVALS object on first use.
''' TakeLicense logs in an application ID, and IsLicensed checks that license counts are available.
''' Both parse the license tag string into module-level flags that IsStudent, IsMultiLanguage and
''' MaxProjektAnzahl later return. TerminateLicenseServer or DestroyLicenseServer must run at
''' shutdown to log out and release the COM object. Setting bNO_LIZ bypasses all license handling.
''' </summary>
Public Module modLicenseServerNET

    ''' <summary>
    ''' Shared licensing object, created lazily by InitLicenseServer and released by
    ''' DestroyLicenseServer; every other routine relies on it through InitLicenseServer.
    ''' </summary>
    Dim clsAVALS As bp_Runtime.AldeTra_Lizenz
    Dim App As New clsApp
    ''' <summary>
    ''' Filled by clsAVALS.Login or bGetLicenseData; its sTag field is scanned for markers such as
    ''' "/DEMO" or "/T5=".
    ''' </summary>
    Dim tLicenseData As bp_Runtime.typeLicenseData
    ''' <summary>
    ''' These flags are only ever set to True here, so a marker seen once stays in effect until the
    ''' module is reloaded.
    ''' </summary>
    Dim bDemo As Boolean
    Dim bEasy As Boolean
    Dim bPower As Boolean
    Dim bStudent As Boolean
    Dim bMultiLanguage As Boolean
    ''' <summary>
    ''' Two-digit number read after "/T5=", returned by MaxProjektAnzahl; stays 0 if no tag
    ''' contained the marker.
    ''' </summary>
    Dim nTake5 As Integer
    Dim iSpecial As Integer
    ''' <summary>
    ''' Cache for GetKundenNummer; 0 means not yet read, so a code that parses to 0 is read again on
    ''' every call.
    ''' </summary>
    Dim lKundennummer As Long = 0
    ''' <summary>
    ''' Holds the raw ten-character date taken from "/TE=" or "/TD=", kept between calls.
    ''' </summary>
    Dim sTimeExpired As String
    Dim AktAppId As KonstantenNET.enumAppID

    'für TSA  wegen Kontingentlizenz Erfahrungsklasse
    Public bNO_LIZ As Boolean

    ''' <summary>
    ''' Logs the given application out before releasing the object; does nothing if
    ''' InitLicenseServer never succeeded.
    ''' </summary>
    Public Sub TerminateLicenseServer(ByVal eAppID As Integer)
        If Not clsAVALS Is Nothing Then
            clsAVALS.Logout(eAppID)
            DestroyLicenseServer()
        End If
    End Sub

    ''' <summary>
    ''' Same as TerminateLicenseServer but logs out two application IDs, in order, against one
    ''' shared object.
    ''' </summary>
    Public Sub TerminateLicenseServer2(ByVal eAppID1 As Integer, ByVal eAppID2 As Integer)
        If Not clsAVALS Is Nothing Then
            clsAVALS.Logout(eAppID1)
            clsAVALS.Logout(eAppID2)
            DestroyLicenseServer()
        End If
    End Sub

    ''' <summary>
    ''' Setting the field to Nothing after releasing lets the next InitLicenseServer call build a
    ''' fresh object instead of reusing a released wrapper.
    ''' </summary>
    Public Sub DestroyLicenseServer()
        If Not clsAVALS Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsAVALS)
            clsAVALS = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True once clsAVALS exists; repeated calls reuse the existing object. Failures are
    ''' shown in a message box and yield False rather than propagating.
    ''' </summary>
    Public Function InitLicenseServer() As Boolean
        Dim bOK As Boolean = False
        Try
            'für TSA  wegen Kontingentlizenz Erfahrungsklasse
            If bNO_LIZ Then
                Return bOK
            End If

            ' In database mode 1 the license file must exist in the configured license folder
            ' before the object is created. Otherwise a FileNotFoundException is thrown and caught
            ' below with an activation hint.
            If clsAVALS Is Nothing Then
                '34972 : 
                If Qualevia.Allgemein.DB.BPDBEngine.GETDBMode = 1 Then
                    'Lizenzdatei nicht verfügbar --> Exeption
                    If FunktionenNET.UexistNet(ModBpIniNET.WinPfad("LIZENZ", False) & "LICENSE.BP3DB", False, True) = False Then
                        Throw New System.IO.FileNotFoundException("Lizenzdatei nicht gefunden!")
                    End If
                End If
                clsAVALS = New bp_Runtime.AldeTra_Lizenz()
                clsAVALS.Application = App
            End If
            bOK = True
        Catch exFNFException As System.IO.FileNotFoundException
            ' The file-not-found case gets a user-oriented hint, while all other exceptions show
            ' message, stack trace and source.
            MsgBox(exFNFException.Message + vbCrLf + Trt("Vermutlich wurde die Produktaktivierung im Startmenü nicht durchgeführt."), MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, Trt("Lizenzabfrage fehlgeschlagen"))
        Catch ex As Exception
            MsgBox("Message:" + vbCrLf + ex.Message + vbCrLf + "StackTrace:" + vbCrLf + ex.StackTrace + vbCrLf + "Source:" + vbCrLf + ex.Source, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, Trt("Lizenzabfrage fehlgeschlagen"))
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Returns True only when every check passes; each early Exit Function leaves the default
    ''' False. Errors jump to the handler at the end, which also returns False unless the result was
    ''' already set.
    ''' </summary>
    Public Function TakeLicense(ByVal eAppID As Integer, Optional ByVal bNoMsgIfNoLiz As Boolean = False) As Boolean
        On Error GoTo ErrTakeLicense

        'für TSA  wegen Kontingentlizenz Erfahrungsklasse
        If bNO_LIZ Then
            Return True
        End If

        ' With bNO_LIZ set this line is never reached, because the early return above grants the
        ' license without contacting the server.
        If InitLicenseServer() = False Then Return False

        '29390
        tLicenseData.iAppID = CShort(eAppID)
        ' The application ID is stored in the license record before Login so the server fills data
        ' for this application.
        AktAppId = eAppID

        Dim clsbp_Register As bp_Runtime.bp_Register = New bp_Runtime.bp_Register
        ' TimeRegister runs first; if it flags EndApplication, the function stops with False
        ' before any login is attempted.
        clsbp_Register.TimeRegister()
        If clsbp_Register.EndApplication = True Then
            TakeLicense = False
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_Register)
            clsbp_Register = Nothing
            Exit Function
        Else
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_Register)
            clsbp_Register = Nothing
        End If

        Dim clsbp_LS As bp_Runtime.bp_LS

        ' Error numbers -23 and -22 mean no license or all licenses in use. They show a message
        ' unless bNoMsgIfNoLiz is set and return False; any other error is re-raised into the
        ' handler.
        If clsAVALS.Login(eAppID, tLicenseData) = False Then
            Select Case clsAVALS.ErrNumber
                Case -23, -22
                    If bNoMsgIfNoLiz = False Then
                        Beep()
                        System.Windows.Forms.Application.DoEvents()
                        MsgBox(vbCrLf & Trt("Applikation besitzt keine Lizenz oder alle Lizenzen sind belegt.") & vbCrLf & vbCrLf, MsgBoxStyle.SystemModal)
                    End If
                    Exit Function
                Case Else
                    Err.Raise(clsAVALS.lErrorNumber, , clsAVALS.ErrDescription)
            End Select
        End If


        ' Multi-language mode comes from the customer tag, not the license tag; "[ML]" or "[ENG]"
        ' match case-insensitively through CompareMethod.Text.
        clsbp_LS = New bp_Runtime.bp_LS
        If clsbp_LS IsNot Nothing Then
            With clsbp_LS.CorporateData_Customer
                If InStr(1, .sTag, "[ML]", CompareMethod.Text) > 0 OrElse InStr(1, .sTag, "[ENG]", CompareMethod.Text) > 0 Then
                    bMultiLanguage = True
                End If
            End With
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_LS)
        End If

        Dim p As Integer
        ' Markers are searched in the upper-cased tag but read from the original; the positions
        ' agree because upper-casing keeps the length. For "/TE=31.12.2030", Mid from p+4 takes
        ' ten characters, "31.12.2030", which is compared with the current time.
        p = InStr(1, UCase(tLicenseData.sTag), "/TE=")
        If p > 0 Then
            sTimeExpired = Mid(tLicenseData.sTag, p + 4, 10)
            If DateValue(sTimeExpired) < Now() Then
                MsgBox(Trt("Lizenz abgelaufen!") + vbCrLf + Trt("Applikation:") & " <" & tLicenseData.sAppLabel & ">" & vbCrLf & Trt("Setzen Sie sich bitte mit unserem Support in Verbindung..."), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
                Exit Function
            End If
        End If

        p = InStr(1, UCase(tLicenseData.sTag), "/T5=")
        If p > 0 Then
            ' Two characters after "/T5=" go through Val, so "/T5=12" gives 12 and "/T5=7/" gives
            ' 7.
            nTake5 = Val(Mid(tLicenseData.sTag, p + 4, 2))
        End If

        If InStr(1, UCase(tLicenseData.sTag), "/DEMO") > 0 Then
            bDemo = True
        End If

        If InStr(1, UCase(tLicenseData.sTag), "/EASY") > 0 Then
            bEasy = True
        End If

        If InStr(1, UCase(tLicenseData.sTag), "/STUDENT") > 0 Then
            bStudent = True
        End If

        p = InStr(1, UCase(tLicenseData.sTag), "/SPECIAL=")
        If p > 0 Then
            ' "/SPECIAL=" is nine characters long, hence p+9; "/SPECIAL=03" gives 3.
            iSpecial = Val(Mid(tLicenseData.sTag, p + 9, 2))
        End If

        ' The trial date is written with dots, so they are replaced by the system's date separator
        ' before DateValue parses it.
        p = InStr(1, UCase(tLicenseData.sTag), "/TD=")
        If p > 0 Then
            Dim clsbp_SystemInfo As New bp_Runtime.bp_SystemInfo
            sTimeExpired = Mid(tLicenseData.sTag, p + 4, 10)
            Ersetz(sTimeExpired, ".", clsbp_SystemInfo.DatumTrennzeichen, CompareMethod.Text)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_SystemInfo)
            If DateValue(sTimeExpired) < Now() Then
                Beep()
                System.Windows.Forms.Application.DoEvents()
                MsgBox(vbCrLf & Trt("Für die Demoversion QUALEVIA AVA ist die Testzeit abgelaufen.") + vbCrLf + vbCrLf + Trt("Setzen Sie sich bitte mit uns in Verbindung...") & vbCrLf & vbCrLf _
                        & Space(30) & "Tel. 0000/000000" & vbCrLf _
                        & Space(29) & "info@vendor.example" & vbCrLf, MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                Exit Function
            End If
        End If

        ' Reached only after login succeeded and neither the "/TE=" nor the "/TD=" date has
        ' passed.
        TakeLicense = True
        Exit Function
' Any runtime error, including one raised from the Login branch, lands here and shows its number
' and description.
ErrTakeLicense:
        MsgBox(Err.Number.ToString() & vbCrLf & Err.Description & vbCrLf & vbCrLf & "Modul:   modLicenseServer" & vbCrLf & "Routine: Unbekannt", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Lizenz-Server"))
        Return TakeLicense

    End Function

    ''' <summary>
    ''' Unlike TakeLicense this does not log in. It asks for the number of licenses and reads the
    ''' license data, updating the same flags as a side effect. With bNO_LIZ set it returns False.
    ''' </summary>
    Public Function IsLicensed(ByVal eAppID As Integer, Optional ByVal bWithMsg As Boolean = False, Optional ByVal bDontSetSpecialVaries As Boolean = False) As Boolean
        ' bDontSetSpecialVaries=true, wenn von bp_chef.ChkOptionen aufgerufen
        ' denn bp_cred.exe soll eigenst. die Varies setzen
        On Error GoTo ErrIsLicensed

        'für TSA  wegen Kontingentlizenz Erfahrungsklasse
        If bNO_LIZ Then
            Return False
        End If

        If InitLicenseServer() = False Then
            If bWithMsg = True Then
                MsgBox(Trt("Fehler bei Initialisierung des LicenseServers"), MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Lizenzabfrage"))
            End If
            Return False
        End If

        Dim p As Integer
        '29390
        tLicenseData.iAppID = CShort(eAppID)

        If clsAVALS Is Nothing Then
            IsLicensed = False
            Exit Function
        End If

        ' The result depends only on the license count; the later data read can still end the
        ' function, but it never changes this value.
        If clsAVALS.AnzahlLizenzen(eAppID) > 0 Then
            IsLicensed = True
        Else
            If bWithMsg = True Then
                MsgBox(Trt("Keine Lizenz vorhanden! "), MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Lizenzabfrage"))
            End If
            IsLicensed = False
        End If

        ' 18.07.02: -23 bleibt dann ohne Messagemeldung stehen...
        If clsAVALS.bGetLicenseData(tLicenseData) = False Then
            ' A data-read failure with error -23 stays silent. Other errors are raised into the
            ' handler only when bWithMsg is set, and that raise ends the function with the result
            ' decided above.
            If clsAVALS.lErrorNumber <> -23 Then
                If bWithMsg = True Then
                    Err.Raise(clsAVALS.lErrorNumber, , "-------")
                End If
            End If
            ' After a failed data read only application ID 16 continues, parsing whatever tag data
            ' the record still holds.
            If eAppID <> 16 Then
                Exit Function
            End If

        End If
        ' Callers pass bDontSetSpecialVaries so that iSpecial and bEasy are left for another
        ' process to set; the "/T5=", "/DEMO" and "/STUDENT" markers are still parsed.
        If Not bDontSetSpecialVaries Then
            p = InStr(1, UCase(tLicenseData.sTag), "/SPECIAL=")
            If p > 0 Then
                iSpecial = Val(Mid(tLicenseData.sTag, p + 9, 2))
            End If
            If InStr(1, UCase(tLicenseData.sTag), "/EASY") > 0 Then
                bEasy = True
            End If
        End If
        p = InStr(1, UCase(tLicenseData.sTag), "/T5=")
        If p > 0 Then
            nTake5 = Val(Mid(tLicenseData.sTag, p + 4, 2))
        End If

        If InStr(1, UCase(tLicenseData.sTag), "/DEMO") > 0 Then
            bDemo = True
        End If

        If InStr(1, UCase(tLicenseData.sTag), "/STUDENT") > 0 Then
            bStudent = True
        End If

        Exit Function
ErrIsLicensed:
        MsgBox("IsLicensed : ErrorDetected!!!! " & Str(Err.Number) & " - " & Err.Description)

    End Function

    Public Function GetKundenNummer() As Long
        Dim clsbp_LS As bp_Runtime.bp_LS
        clsbp_LS = New bp_Runtime.bp_LS
        Try
            ' Only the first four characters of the customer code are parsed, e.g. "1234-56" gives
            ' 1234.
            If lKundennummer = 0 Then
                If clsbp_LS IsNot Nothing Then
                    lKundennummer = Val(Left(clsbp_LS.CorporateData_Customer.sCode, 4))
                    If System.Runtime.InteropServices.Marshal.IsComObject(clsbp_LS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_LS)
                End If
                clsbp_LS = Nothing
            End If
            Return lKundennummer
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET() Then
                MsgBox(ex.Message + "GetKundennummer", MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
            If Not clsbp_LS Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_LS)
            Return lKundennummer
        End Try
    End Function

    Public Function GetLizenzNummer() As Long
        Dim clsbp_LS As bp_Runtime.bp_LS
        clsbp_LS = New bp_Runtime.bp_LS
        ' Characters six and seven of the customer code, so "1234-56" gives 56.
        GetLizenzNummer = Val(Mid(clsbp_LS.CorporateData_Customer.sCode, 6, 2))
        If clsbp_LS IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_LS)
        End If
        clsbp_LS = Nothing
    End Function

    ''' <summary>
    ''' Joins company and name with a single space, so an empty company leaves a leading space.
    ''' </summary>
    Public Function GetKundenName() As String
        Dim clsbp_LS As bp_Runtime.bp_LS
        clsbp_LS = New bp_Runtime.bp_LS
        GetKundenName = clsbp_LS.CorporateData_Customer.sFirm & " " & clsbp_LS.CorporateData_Customer.sName
        If clsbp_LS IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(clsbp_LS)
        End If
        clsbp_LS = Nothing

    End Function

    ''' <summary>
    ''' Builds a comma-separated list of licensed application IDs in a fixed order and stores it in
    ''' the settings entry "Startmenü\AppList"/"SortAppID". Each IsLicensed call also refreshes the
    ''' tag flags.
    ''' </summary>
    Public Sub LizenzierteApplist()
        Dim sAppList As String = ""

        If IsLicensed(KonstantenNET.enumAppID.BP_PRJHUT, False) Then
            ' Str puts a leading space before positive numbers, which Trim removes so the list has
            ' no spaces.
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_PRJHUT)) & ","
        End If

        If IsLicensed(KonstantenNET.enumAppID.BP_AVA, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_AVA)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_EASYKALK, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_EASYKALK)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_ELE, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_ELE)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_OBJ, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_OBJ)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_KOS, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_KOS)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_KPL, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_KPL)) & ","
        End If

        If IsLicensed(KonstantenNET.enumAppID.BP_ADR, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_ADR)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_BRF, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_BRF)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_PRJKW, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_PRJKW)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_DATN, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_DATN)) & ","
        End If


        If IsLicensed(KonstantenNET.enumAppID.BP_RAUM, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_RAUM)) & ","
        End If
        If IsLicensed(KonstantenNET.enumAppID.BP_WOH, False) Then
            sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_WOH)) & ","
        End If
        ' BP_LISTGEN is added without a license check, followed by the fixed IDs 30 and 29. The
        ' list therefore never ends with a trailing comma, e.g. "5,12,LISTGEN,30,29" with LISTGEN
        ' as that entry's number.
        sAppList &= Trim(Str(KonstantenNET.enumAppID.BP_LISTGEN)) & ","


        'Sonderapps
        sAppList &= "30,29"

        Bechwin_Schreiben("Startmenü\AppList", "SortAppID", sAppList)
    End Sub

    'Ist Student?
    Public Function IsStudent() As Boolean
        ' Reflects only tags parsed so far, so it stays False until TakeLicense or IsLicensed has
        ' run.
        Return bStudent
    End Function

    Public Function IsMultiLanguage() As Boolean '30.04.1201
        Return bMultiLanguage
    End Function


    ''' <summary>
    ''' Returns 0 when no "/T5=" marker has been parsed.
    ''' </summary>
    Public Function MaxProjektAnzahl() As Integer
        Return nTake5
    End Function

End Module
