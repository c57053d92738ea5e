''' <summary>
''' Wraps a COM license object from bp_Runtime that is kept in module state. InitLicenseServer
''' creates that object once. TakeLicense logs in for an application ID, while IsLicensed only asks
''' for license counts; both then parse slash switches from the license tag into module flags, which
''' the getters at the end report. TerminateLicenseServer logs out and releases the object, so the
''' next InitLicenseServer call creates a new one. With bNO_LIZ set, the server is bypassed:
''' TakeLicense returns True and IsLicensed returns False.
''' </summary>
Public Module modLicenseServerNET
    ' --------------> Darauf achten das z.B. in Formular 'frmLBVBearbeiten' das Login nicht mehrfach vorkommt <---
    Dim clsAVALS As bp_Runtime.AldeTra_Lizenz
    ''' <summary>
    ''' Passed to each newly created license object as its Application.
    ''' </summary>
    Dim App As New clsApp
    ''' <summary>
    ''' Passed to Login and bGetLicenseData; its sTag text holds the switches parsed in this module.
    ''' </summary>
    Dim tLicenseData As bp_Runtime.typeLicenseData
    ''' <summary>
    ''' Zero means not yet read; GetKundenNummer caches the customer number here.
    ''' </summary>
    Dim lKundennummer As Long = 0
    ''' <summary>
    ''' These flags are only ever set to True in this module and never reset, so a switch seen once
    ''' stays on for later calls.
    ''' </summary>
    Dim bDemo, bEasy, bPower, bStudent, bMultiLanguage As Boolean
    ''' <summary>
    ''' Values read with Val from the two characters after /T5= and /SPECIAL=; Val gives 0 when
    ''' those characters are not digits.
    ''' </summary>
    Dim nTake5, iSpecial As Integer
    Public bNO_LIZ As Boolean
    ''' <summary>
    ''' Holds the ten characters following /TE= or /TD= in the tag.
    ''' </summary>
    Dim sTimeExpired As String

    Dim AktAppId As enumAppID
    Sub TerminateLicenseServer(ByVal eAppID As Integer)
        If clsAVALS Is Nothing Then Exit Sub
        Call clsAVALS.Logout(eAppID)
        Call DestroyLicenseServer()
    End Sub

    Sub TerminateLicenseServer2(ByVal eAppID1 As Integer, ByVal eAppID2 As Integer)
        If clsAVALS Is Nothing Then Exit Sub
        Call clsAVALS.Logout(eAppID1)
        Call clsAVALS.Logout(eAppID2)
        Call DestroyLicenseServer()
    End Sub

    ''' <summary>
    ''' Releasing the COM reference and clearing the field makes the next InitLicenseServer create a
    ''' fresh instance.
    ''' </summary>
    Sub DestroyLicenseServer()
        If clsAVALS IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(clsAVALS)
            clsAVALS = Nothing
        End If
    End Sub

    Function InitLicenseServer() As Boolean
        InitLicenseServer = False
        Try
            ' TakeLicense and IsLicensed test bNO_LIZ themselves before calling this function, so
            ' this branch only matters for other callers.
            If bNO_LIZ = True Then
                InitLicenseServer = False
                Exit Function
            End If

            If clsAVALS Is Nothing Then        ' Ist beim ersten Aufruf in einem Programm Nothing
                ' In database mode 1, the license file must exist in the LIZENZ path before the
                ' object is created; otherwise the thrown FileNotFoundException leads to the
                ' activation hint below.
                If Qualevia.Allgemein.DB.BPDBEngine.GETDBMode() = 1 Then
                    If UexistNet(WinPfad("LIZENZ", False) & "LICENSE.BP3DB", False, True) = False Then
                        Throw New System.IO.FileNotFoundException("Lizenzdatei nicht gefunden!")
                    End If
                End If
                clsAVALS = New bp_Runtime.AldeTra_LizenzClass
                clsAVALS.Application = App
            End If
            Return True
        Catch FileNotFoundException As System.IO.FileNotFoundException
            MsgBox(FileNotFoundException.Message & vbNewLine & Trt("Vermutlich wurde die Produktaktivierung im Startmenü nicht durchgeführt."), vbCritical + vbSystemModal, Trt("Lizenzabfrage fehlgeschlagen"))
        Catch ex As Exception
            MsgBox("Message:" & vbNewLine & ex.Message & vbNewLine & "StackTrace:" & vbNewLine & ex.StackTrace & vbNewLine & "Source:" & vbNewLine & ex.Source, vbCritical + vbSystemModal, Trt("Lizenzabfrage fehlgeschlagen"))
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the time register, the login and the tag date checks all pass. On the
    ''' Fehler path the return value is never assigned, so the function returns False.
    ''' </summary>
    Function TakeLicense(ByVal eAppID As Integer, Optional ByVal bNoMsgIfNoLiz As Boolean = False) As Boolean
        On Error GoTo Fehler
        Dim clsRegister As bp_Runtime.bp_Register
        Dim clsLS As bp_Runtime.bp_LS
        Dim iPos As Integer

        If bNO_LIZ = True Then
            TakeLicense = True
            Exit Function
        End If
        If InitLicenseServer() = False Then TakeLicense = False : Exit Function

        ' The ID is stored in the record passed to Login and is also kept in AktAppId.
        tLicenseData.iAppID = eAppID
        AktAppId = eAppID

        clsRegister = New bp_Runtime.bp_Register
        clsRegister.TimeRegister()
        ' A time register that asks the application to end refuses the license; the register
        ' object is released on both paths.
        If clsRegister.EndApplication = True Then
            TakeLicense = False
            Runtime.InteropServices.Marshal.ReleaseComObject(clsRegister)
            clsRegister = Nothing
            Exit Function
        End If
        Runtime.InteropServices.Marshal.ReleaseComObject(clsRegister)
        clsRegister = Nothing

        Dim iLocalErrorNr As Integer
        ' When Login fails, codes -23 and -22 give the no-free-license message (unless
        ' bNoMsgIfNoLiz is set) and a False result; any other code is raised and ends in Fehler.
        If clsAVALS.Login(eAppID, tLicenseData) = False Then

            iLocalErrorNr = clsAVALS.ErrNumber

            Select Case iLocalErrorNr
                Case -23, -22
                    If bNoMsgIfNoLiz = False Then
                        Beep()
                        System.Windows.Forms.Application.DoEvents()
                        MsgBox(vbNewLine & Trt("Applikation besitzt keine Lizenz oder alle Lizenzen sind belegt.") & vbNewLine & vbNewLine, vbSystemModal)
                    End If
                    TakeLicense = False
                    Exit Function
                Case Else
                    Err.Raise(clsAVALS.lErrorNumber, , clsAVALS.ErrDescription)
            End Select
        End If

        clsLS = New bp_Runtime.bp_LS
        ' The expression parses as (clsLS Is Nothing) = False, so this branch runs when the object
        ' exists.
        If clsLS Is Nothing = False Then
            Dim cd As bp_Runtime.typeCorporateData
            cd = clsLS.CorporateData_Customer
            ' The customer tag is searched case-insensitively; either [ML] or [ENG] turns on
            ' multi-language.
            If InStr(1, cd.sTag, "[ML]", vbTextCompare) > 0 OrElse InStr(1, cd.sTag, "[ENG]", vbTextCompare) > 0 Then
                bMultiLanguage = True
            End If
            Runtime.InteropServices.Marshal.ReleaseComObject(clsLS)
        End If

        ' The switch is found in the upper-cased tag, but the ten characters are cut from the
        ' original tag. Text that DateValue cannot parse raises an error and ends in Fehler.
        iPos = InStr(1, UCase(tLicenseData.sTag), "/TE=")               ' Time Expired
        If iPos > 0 Then
            sTimeExpired = Mid(tLicenseData.sTag, iPos + 4, 10)
            ' DateValue gives midnight of that day, so an expiry date equal to today already
            ' counts as expired once the day has begun.
            If DateValue(sTimeExpired) < Now Then
                MsgBox(Trt("Lizenz abgelaufen!") & vbNewLine & Trt("Applikation:") & " <" & tLicenseData.sAppLabel & ">" & vbCrLf &
                         Trt("Setzen Sie sich bitte mit unserem Support in Verbindung..."),
                             vbInformation + vbSystemModal)
                TakeLicense = False
                Exit Function
            End If
        End If
        iPos = InStr(1, UCase(tLicenseData.sTag), "/T5=")               'Einfachversion = 05 Projekte
        If iPos > 0 Then
            ' For example, /T5=05 gives 5, which MaxProjektAnzahl later returns.
            nTake5 = Val(Mid(tLicenseData.sTag, iPos + 4, 2))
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

        iPos = InStr(1, UCase(tLicenseData.sTag), "/SPECIAL=")        'Liefert Spezialkennzeichen für Anpassungen
        ' Val stops at the first non-digit, so /SPECIAL=3/DEMO still gives 3.
        If iPos > 0 Then iSpecial = Val(Mid(tLicenseData.sTag, iPos + 9, 2))

        iPos = InStr(1, UCase(tLicenseData.sTag), "/TD=")
        If iPos > 0 Then
            Dim bpsi As New bp_Runtime.bp_SystemInfo
            sTimeExpired = Mid(tLicenseData.sTag, iPos + 4, 10)
            ' Unlike /TE=, the /TD= text is passed through Ersetz with the system date separator
            ' before DateValue parses it.
            Ersetz(sTimeExpired, ".", bpsi.DatumTrennzeichen, vbTextCompare)
            Runtime.InteropServices.Marshal.ReleaseComObject(bpsi)
            If DateValue(sTimeExpired) < Now Then
                Beep()
                System.Windows.Forms.Application.DoEvents()
                MsgBox(vbNewLine & Trt("Für die Demoversion QUALEVIA AVA ist die Testzeit abgelaufen.") & vbCrLf & vbCrLf &
                       Trt("Setzen Sie sich bitte mit uns in Verbindung...") & vbCrLf & vbCrLf & Space(30) & "Tel. 0000/000000" &
                           vbCrLf & Space(29) & "info@vendor.example" & vbCrLf, MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                TakeLicense = False
                Exit Function
            End If
        End If

        TakeLicense = True
        Exit Function

' Reached from Err.Raise or from any runtime error above; shows the error number and description.
Fehler:
        MsgBox(Err.Number.ToString & vbNewLine & Err.Description & vbNewLine & vbNewLine & "Modul:   modLicenseServer" & vbNewLine & "Routine: Unbekannt", vbInformation + vbSystemModal, Trt("Lizenz-Server"))
    End Function

    ''' <summary>
    ''' Returns True when AnzahlLizenzen reports at least one license for eAppID, without logging
    ''' in, and then refreshes the license data and tag flags.
    ''' </summary>
    Function IsLicensed(ByVal eAppID As Integer, Optional ByVal bWithMsg As Boolean = False, Optional ByVal bDontSetSpecialVaries As Boolean = False) As Boolean
        On Error GoTo Fehler
        ' The result is still unassigned here, so licensing switched off gives False, unlike
        ' TakeLicense.
        If bNO_LIZ = True Then Exit Function
        If InitLicenseServer() = False Then
            If bWithMsg = True Then
                MsgBox(Trt("Fehler bei Initialisierung des LicenseServers"), vbQuestion + vbCritical + vbSystemModal, Trt("Lizenzabfrage"))
            End If
            Return False
        End If

        tLicenseData.iAppID = eAppID
        If clsAVALS Is Nothing Then Return False
        If clsAVALS.AnzahlLizenzen(eAppID) > 0 Then

            IsLicensed = True
        Else
            If bWithMsg = True Then
                MsgBox(Trt("Keine Lizenz vorhanden! "), vbQuestion + vbCritical + vbSystemModal, Trt("Lizenzabfrage"))
            End If
            IsLicensed = False
        End If

        ' If reading the license data fails, codes other than -23 are raised only when bWithMsg is
        ' set. For IDs other than 16 the flags are then left unchanged.
        If clsAVALS.bGetLicenseData(tLicenseData) = False Then
            If clsAVALS.lErrorNumber <> -23 Then
                If bWithMsg = True Then Err.Raise(clsAVALS.lErrorNumber, , "-------")
            End If
            If eAppID <> 16 Then Exit Function ' also wenn Listgenerator
        End If

        Dim iPos As Integer

        ' Setting bDontSetSpecialVaries keeps the /SPECIAL= and /EASY values from earlier calls;
        ' /T5=, /DEMO and /STUDENT are always read.
        If bDontSetSpecialVaries = False Then
            iPos = InStr(1, UCase(tLicenseData.sTag), "/SPECIAL=")  ' Liefert Spezialkennzeichen für Anpassungen
            If iPos > 0 Then iSpecial = Val(Mid(tLicenseData.sTag, iPos + 9, 2))
            If InStr(1, UCase(tLicenseData.sTag), "/EASY") > 0 Then bEasy = True
        End If
        iPos = InStr(1, UCase(tLicenseData.sTag), "/T5=")           'Einfachversion = 05 Projekte
        If iPos > 0 Then
            nTake5 = Val(Mid(tLicenseData.sTag, iPos + 4, 2))
        End If
        If InStr(1, UCase(tLicenseData.sTag), "/DEMO") > 0 Then
            bDemo = True
        End If
        If InStr(1, UCase(tLicenseData.sTag), "/STUDENT") > 0 Then
            bStudent = True
        End If

        Exit Function

' A value assigned before the error stays in place, so an error raised after AnzahlLizenzen
' reported licenses still returns True.
Fehler:
        MsgBox("IsLicensed : ErrorDetected!!!! " & Str(Err.Number) & " - " & Err.Description)
    End Function

    ''' <summary>
    ''' Caches the first four characters of the customer code as a number. If they are not numeric,
    ''' Val gives 0, so the code is read again on the next call.
    ''' </summary>
    Function GetKundenNummer() As Long
        Dim clsLS As New bp_Runtime.bp_LS

        Try
            If lKundennummer = 0 Then
                If clsLS Is Nothing = False Then
                    lKundennummer = Val(Left(clsLS.CorporateData_Customer.sCode, 4))
                    Runtime.InteropServices.Marshal.ReleaseComObject(clsLS)
                End If
                clsLS = Nothing
            End If
            GetKundenNummer = lKundennummer
        Catch ex As Exception
            If bIstEntwicklungNET() = True Then MsgBox(ex.Message & "GetKundennummer", vbSystemModal, "bIstEntwicklung")
            If clsLS IsNot Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(clsLS)
            GetKundenNummer = lKundennummer
        End Try

    End Function

    Function GetLizenzNummer() As Long
        Dim clsLS As New bp_Runtime.bp_LS

        ' Characters 6 and 7 of the customer code become the license number, or 0 if they are not
        ' digits.
        GetLizenzNummer = Val(Mid(clsLS.CorporateData_Customer.sCode, 6, 2))
        If clsLS Is Nothing = False Then Runtime.InteropServices.Marshal.ReleaseComObject(clsLS)
        clsLS = Nothing
    End Function

    Function GetKundenName() As String
        Dim clsLS As New bp_Runtime.bp_LS
        GetKundenName = clsLS.CorporateData_Customer.sFirm & " " & clsLS.CorporateData_Customer.sName
        If clsLS Is Nothing = False Then Runtime.InteropServices.Marshal.ReleaseComObject(clsLS)
        clsLS = Nothing
    End Function

    ''' <summary>
    ''' Calls IsLicensed for each application in a fixed order (which also refreshes the tag flags
    ''' each time) and writes the comma-separated IDs under Startmenü\AppList as SortAppID. The
    ''' list-generator ID and 30,29 are always appended.
    ''' </summary>
    Sub LizenzierteApplist()
        Dim BPAPPS$ = ""

        If IsLicensed(enumAppID.BP_PRJHUT) = True Then
            ' Str puts a leading space before positive numbers, so Trim is needed to keep the list
            ' free of spaces.
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_PRJHUT)) & ","
        End If

        If IsLicensed(enumAppID.BP_AVA) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_AVA)) & ","
        End If

        If IsLicensed(enumAppID.BP_EASYKALK) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_EASYKALK)) & ","
        End If

        If IsLicensed(enumAppID.BP_ELE) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_ELE)) & ","
        End If

        If IsLicensed(enumAppID.BP_OBJ) = True Then BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_OBJ)) & ","

        If IsLicensed(enumAppID.BP_KOS) = True Then BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_KOS)) & ","

        If IsLicensed(enumAppID.BP_KPL) = True Then BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_KPL)) & ","

        If IsLicensed(enumAppID.BP_ADR) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_ADR)) & ","
        End If

        If IsLicensed(enumAppID.BP_BRF) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_BRF)) & ","
        End If

        If IsLicensed(enumAppID.BP_PRJKW) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_PRJKW)) & ","
        End If

        If IsLicensed(enumAppID.BP_DATN) = True Then BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_DATN)) & ","

        If IsLicensed(enumAppID.BP_RAUM) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_RAUM)) & ","
        End If

        If IsLicensed(enumAppID.BP_WOH) = True Then
            BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_WOH)) & ","
        End If

        BPAPPS = BPAPPS & Trim(Str(enumAppID.BP_LISTGEN)) & "," ' Der Listgenerator ist in allen Lizenzfelder drin(Siehe auch Dat_AVA.in_Parameter('22'))

        BPAPPS = BPAPPS & "30,29"
        Calletra_Schreiben("Startmenü\AppList", "SortAppID", BPAPPS)
    End Sub

    Function IsStudent() As Boolean
        IsStudent = bStudent
    End Function

    Function IsMultiLanguage() As Boolean
        IsMultiLanguage = bMultiLanguage
    End Function
    ''' <summary>
    ''' Returns the /T5= value from the last parsed tag, or 0 if no tag has had one.
    ''' </summary>
    Function MaxProjektAnzahl() As Integer
        MaxProjektAnzahl = nTake5
    End Function

End Module
