' Handles the application's startup, shutdown and unhandled-exception events. Startup runs a fixed
' chain of checks: theme, license server, program type from the command line, running instances,
' database server reachability and login. Any failure sets e.Cancel, and the license is then
' released again. Shutdown releases the license chosen by the same global mode flags (combined,
' cost planning only, elements only). For an unhandled exception the user may send an error
' report: diagnostic text and exception XML are written to the temp folder, and an e-mail
' description is serialized to XML for an external mailer process. The application always exits
' afterwards.
Imports System.Xml.Serialization
Imports System.IO

Namespace My
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Releases the booked license according to the global mode flags, using the same branching
        ''' as the cancel path at the end of startup; if no mode flag is set, only a message is
        ''' shown.
        ''' </summary>
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
            Try
                If GlobalIsELE_KPL_Combi = True Then
                    ' In combined mode either license may have been booked, so the recorded name
                    ' decides which number is released: "BP_KPL" gives 33, anything else gives 5.
                    If WhichLicenseWasBooked = "BP_KPL" Then
                        TerminateLicenseServer(33)
                    Else
                        TerminateLicenseServer(5)
                    End If
                ElseIf GlobalIsKostenplanungOnly = True Then
                    TerminateLicenseServer(33)
                ElseIf GlobalIsElementeOnly = True Then
                    TerminateLicenseServer(5)
                Else
                    MsgBox(Trt("Fehler bei der Lizenzfreigabe!"), MsgBoxStyle.SystemModal, Trt("KoplaELE -> Lizenzfreigabe"))
                End If
            Catch ex As Exception
                ' Errors while releasing are shown only in the development environment; otherwise
                ' they are swallowed so shutdown continues.
                If bIstEntwicklungNET() = True Then
                    MsgBox("Exception in MyApplication_Shutdown: " & ex.Message, MsgBoxStyle.SystemModal, "KoplaELE Shutdown")
                Else
                    Exit Sub
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Each failing check sets e.Cancel, which stops the application framework from opening the
        ''' main form. The splash screen is hidden first so the message boxes are not covered.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            ' A missing or misnamed theme does not stop startup; the hint is shown only when
            ' running in design or development mode.
            If RegisterTheme("QualeviaKPL") = False Then
                If IsDesignNET() OrElse bIstEntwicklungNET() Then
                    Dim strText As String = "Beim Laden des passenden Themes zur Kostenplanung ist ein Feher aufgetreten." & vbCrLf & _
                        "Möglicherweise fehlt die datei ""QualeviaKPL.c1theme"" im PROGRAMM-Pfad Unterverzeichnis ""Styles""." & vbCrLf & _
                        "Oder der Name des Themes in der XML-Datei ""QualeviaKPL.c1theme"" differiert von ""QualeviaKPL""."
                    MsgBox(strText, MsgBoxStyle.Information, Trt("Kostenplanung"))
                End If
            End If

            'Lizenzserver initialisieren
            If InitLicenseServer() = False Then
                e.Cancel = True ' Das startup wird durch ein nicht funktionierenden Lizenzserver abgebrochen
                If Not Me.SplashScreen Is Nothing Then
                    Me.HideSplashScreen()
                End If

                ' Leaves before the program type, the instance check and the login are evaluated.
                Exit Sub
            End If


            '---- jetzt weitermachen mit öffnen der DB, benutzereinlesen und öffnen eines Formulars ----
            SetGlobalProgTypAktuell(Environment.CommandLine, True)

            If IsInstance_AlreadyRunning() Then
                If Not Me.SplashScreen Is Nothing Then
                    Me.HideSplashScreen()
                End If
                ' Only the answer No cancels startup; Yes falls through and a further instance
                ' keeps starting.
                Select Case MsgBox(Trt("Es wird bereits eine Instanz ausgeführt:   ") & GlobalAppName & vbCrLf & _
                                   Trt("Soll eine weitere Instanz geöffnet werden?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, GlobalAppName)
                    Case MsgBoxResult.No
                        e.Cancel = True

                        If Not Me.SplashScreen Is Nothing Then
                            Me.HideSplashScreen()
                        End If
                        Exit Sub
                End Select
            End If

            'check if we have a connection to the database server = db mode is higher than 1
            Dim iDbMode = Qualevia.Allgemein.DB.BPDBEngine.GETDBMode()
            ' The reachability test runs only for a database mode above 1; for example, mode 1
            ' skips it entirely.
            If iDbMode > 1 AndAlso Qualevia.Allgemein.DB.BPDBEngine.IsServerReachable = False Then
                e.Cancel = True 'if cancel is not triggered - we are connected to the server
                If Not Me.SplashScreen Is Nothing Then
                    Me.HideSplashScreen()
                End If

                MsgBox(Trt("Es konnte keine Verbindung zum Datenbankserver hergestellt werden.") + vbNewLine + Trt("Kostenplanung wird beendet!"), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Verbindungsfehler"))
                Exit Sub
            End If

            ' The login key depends on the mode: combined and cost-planning-only use "KPL_START",
            ' elements-only uses "ELEKALK_START".
            If GlobalIsELE_KPL_Combi = True Then
                If Not LoginOkNET("KPL_START") Then
                    e.Cancel = True
                    If Not Me.SplashScreen Is Nothing Then
                        Me.HideSplashScreen()
                    End If
                End If
            ElseIf GlobalIsKostenplanungOnly = True Then
                If Not LoginOkNET("KPL_START") Then
                    e.Cancel = True
                    If Not Me.SplashScreen Is Nothing Then
                        Me.HideSplashScreen()
                    End If
                End If
            ElseIf GlobalIsElementeOnly = True Then
                If Not LoginOkNET("ELEKALK_START") Then
                    e.Cancel = True
                    If Not Me.SplashScreen Is Nothing Then
                        Me.HideSplashScreen()
                    End If
                End If
            Else
                ' With no mode flag set there is no login to try, so startup is cancelled
                ' directly.
                e.Cancel = True
                If Not Me.SplashScreen Is Nothing Then
                    Me.HideSplashScreen()
                End If
            End If

            ' e.Cancel here reflects the outcome of the login block, so a failed login releases
            ' the license with the same mode-dependent numbers as Shutdown.
            If e.Cancel = True Then
                If GlobalIsELE_KPL_Combi = True Then
                    If WhichLicenseWasBooked = "BP_KPL" Then
                        TerminateLicenseServer(33) 'K_BP_KPL_*
                    Else
                        TerminateLicenseServer(5) 'K_BP_KALKULATION_01
                    End If
                ElseIf GlobalIsKostenplanungOnly = True Then
                    TerminateLicenseServer(33) 'K_BP_KPL_*
                ElseIf GlobalIsElementeOnly = True Then
                    TerminateLicenseServer(5) 'K_BP_KALKULATION_01
                Else
                    MsgBox(Trt("Fehler bei der Lizenzfreigabe!"), MsgBoxStyle.SystemModal, Trt("KoplaELE -> Lizenzfreigabe"))
                End If

                MsgBox(Trt("Programm wird beendet"), MsgBoxStyle.SystemModal, Trt("Programm nicht startbar"))
                ' Waits for pending finalizers before the cancelled startup ends the application.
                GC.WaitForPendingFinalizers()
                GC.WaitForFullGCComplete()

            End If

        End Sub

        ''' <summary>
        ''' Exceptions whose type is exactly the connection-failure type (GetType.Equals, so derived
        ''' types do not match) get a message with stack trace and no report offer. All others ask
        ''' whether an error report should be sent.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            Try
                If e.Exception.GetType.Equals(GetType(Qualevia.Allgemein.DB.ExceptionOpenConnectionFailed)) Then
                    MsgBox(Trt("Das Programm wird auf Grund eines Verbindungsfehlers zur Datenbank geschlossen.") + vbNewLine + e.Exception.Message + vbNewLine + e.Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Verbindungsfehler"))
                    e.ExitApplication = True
                Else
                    If MsgBox(Trt("Das Programm ist auf einen unbehandelten Fehler aufgelaufen und wird beendet.") + vbNewLine + _
                                  Trt("Wollen Sie per E-Mail einen Fehlerbericht an die Firma 'Qualevia + Partner' schicken?") + vbNewLine + vbNewLine + _
                                  e.Exception.Message, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Unbehandelter Fehler")) = MsgBoxResult.Yes Then

                        ' Collects up to three texts: application diagnostics, the exception as
                        ' XML, and its direct inner exception as XML. Deeper inner exceptions are
                        ' not followed.
                        Dim strAppInfo As String = getApplicationInfo()
                        Dim strExceptionInfo As String = ""
                        Dim strInnerExceptionInfo As String = ""
                        If e.Exception IsNot Nothing Then
                            strExceptionInfo = New clsExceptionXElement(e.Exception).ToString
                            If e.Exception.InnerException IsNot Nothing Then
                                strInnerExceptionInfo = New clsExceptionXElement(e.Exception.InnerException).ToString
                            End If
                        End If

                        Dim strFullFileNameAppInfo As String = ""
                        'Füllen mit AppInfo Text
                        'ACHTUNG, darf nicht leer sein!
                        If strAppInfo <> "" Then
                            ' The temp path is trimmed of a trailing backslash so exactly one
                            ' separator is added. For example, "C:\Temp\" becomes
                            ' "C:\Temp\<AppName>_Fehlerbericht.txt". Each report overwrites the
                            ' previous file.
                            strFullFileNameAppInfo = Environ("tmp")
                            If strFullFileNameAppInfo.EndsWith("\") = True Then
                                strFullFileNameAppInfo = strFullFileNameAppInfo.Substring(0, strFullFileNameAppInfo.Length - 1)
                            End If
                            strFullFileNameAppInfo += "\" & GlobalAppName & "_Fehlerbericht.txt"
                            File.WriteAllText(strFullFileNameAppInfo, strAppInfo)
                        End If

                        Dim strFullFileName As String = ""
                        'Füllen mit Exception Text
                        If strExceptionInfo <> "" Then
                            strFullFileName = Environ("tmp")
                            If strFullFileName.EndsWith("\") = True Then
                                strFullFileName = strFullFileName.Substring(0, strFullFileName.Length - 1)
                            End If
                            ' The outer exception goes to an .xml file next to the text file; the
                            ' inner exception below gets the suffix "IE" so both can coexist.
                            strFullFileName += "\" & GlobalAppName & "_Fehlerbericht.xml"
                            File.WriteAllText(strFullFileName, strExceptionInfo)
                        End If

                        Dim strFullFileNameIE As String = ""
                        'Füllen mit Inner Exception Text
                        If strInnerExceptionInfo <> "" Then
                            strFullFileNameIE = Environ("tmp")
                            If strFullFileNameIE.EndsWith("\") = True Then
                                strFullFileNameIE = strFullFileNameIE.Substring(0, strFullFileNameIE.Length - 1)
                            End If
                            strFullFileNameIE += "\" & GlobalAppName & "_FehlerberichtIE.xml"
                            File.WriteAllText(strFullFileNameIE, strInnerExceptionInfo)
                        End If

                        Dim xNetBPPopEMail As New netbppopemail
                        Dim strDefaultToAdress As String = "info@planning-vendor.example"
                        Dim strAlternativToAdress As String = "support@planning-vendor-help.example"
                        ' The configured "ErrorToAdress" value is read with the alternative
                        ' address as fallback. If it equals the default address, the alternative
                        ' is used instead, so the default address is never a recipient.
                        Dim strErrorToAdress As String = Bechwin_Eintrag(GlobalAppName, "ErrorToAdress", strAlternativToAdress)
                        If strErrorToAdress = strDefaultToAdress Then
                            strErrorToAdress = strAlternativToAdress
                        End If

                        xNetBPPopEMail.toaddress = strErrorToAdress
                        xNetBPPopEMail.subject = "KdNr.: " & GetKundenNummer() & "   Unerwarteter Fehler im Modul (" & GlobalAppName & ") aufgetreten!"
                        ' VB array bounds are upper indices, so (3) creates four body lines: a
                        ' request, two empty spacer lines and a closing line.
                        xNetBPPopEMail.bodytext = New netbppopemailBodytext(3) {}
                        Dim xBodyText As New netbppopemailBodytext
                        xBodyText.Value = "Bitte ergänzen Sie diese E-Mail um Informationen zum Fehler: "
                        xNetBPPopEMail.bodytext(0) = xBodyText
                        xBodyText = New netbppopemailBodytext
                        xBodyText.Value = ""
                        xNetBPPopEMail.bodytext(1) = xBodyText
                        xBodyText = New netbppopemailBodytext
                        xBodyText.Value = ""
                        xNetBPPopEMail.bodytext(2) = xBodyText
                        xBodyText = New netbppopemailBodytext
                        xBodyText.Value = "Danke, Ihr Qualevia Team "
                        xNetBPPopEMail.bodytext(3) = xBodyText

                        ' (2) creates three attachment slots. Slots 0 and 1 are set to whatever
                        ' the text and XML paths hold. Slot 2 is filled only when an inner
                        ' exception file was written; otherwise it stays Nothing.
                        xNetBPPopEMail.attachment = New netbppopemailAttachment(2) {}
                        Dim strErrorFileName As String = strFullFileNameAppInfo
                        Dim xAttachment As New netbppopemailAttachment
                        xAttachment.Value = strErrorFileName
                        xNetBPPopEMail.attachment(0) = xAttachment
                        strErrorFileName = strFullFileName
                        xAttachment = New netbppopemailAttachment
                        xAttachment.Value = strErrorFileName
                        xNetBPPopEMail.attachment(1) = xAttachment
                        If strFullFileNameIE <> "" Then
                            strErrorFileName = strFullFileNameIE
                            xAttachment = New netbppopemailAttachment
                            xAttachment.Value = strErrorFileName
                            xNetBPPopEMail.attachment(2) = xAttachment
                        End If
                        Dim strXmlFileName As String = Environ("tmp")
                        If strXmlFileName.EndsWith("\") = True Then
                            strXmlFileName = strXmlFileName.Substring(0, strXmlFileName.Length - 1)
                        End If
                        ' Fixed file name in the temp folder; FileMode.Create below truncates any
                        ' earlier mail description.
                        strXmlFileName += "\~NetBPPopEMail.xml"
                        Dim xWriter As New System.IO.FileStream(strXmlFileName, FileMode.Create)
                        ' The serializer is built from the runtime type of the mail object, so the
                        ' XML mirrors the netbppopemail structure that the mailer reads back.
                        Dim xSerial As New System.Xml.Serialization.XmlSerializer(xNetBPPopEMail.GetType())
                        xSerial.Serialize(xWriter, xNetBPPopEMail)
                        xWriter.Close()
                        ' The XML path follows the -XML switch in quotes so that a temp path with
                        ' spaces stays one argument. The mailer is started without waiting for it.
                        System.Diagnostics.Process.Start(GetEXEmitPfad("BPPopEMail.exe"), "-XML""" & strXmlFileName & """")
                    End If
                    ' Reached whether or not a report was sent, so the application closes after
                    ' the question.
                    e.ExitApplication = True
                End If
            Catch ex As Exception
                ' Errors inside this handler are shown, together with the original exception
                ' message, only in the development environment.
                If bIstEntwicklungNET() Then
                    MsgBox("Kostenplanung.exe ist in Routine (MyApplication_UnhandledException) auf eine Exception gelaufen: Shit happens" & vbNewLine & "Exception in MyApplication_UnhandledException:" & vbNewLine & ex.Message & vbNewLine & "Exception die den Sprung in MyApplication_UnhandledException ausgelöst hat:" & vbNewLine & e.Exception.Message)
                Else
                    Exit Sub
                End If
            Finally
                ' Runs on every path, including the Exit Sub in the Catch block, so an unhandled
                ' exception always ends the application.
                e.ExitApplication = True
            End Try

        End Sub

        Private Function getApplicationInfo() As String
            Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
            Dim strInfo As String = "{0}"
            strInfo = String.Format(strInfo, vi.FileVersion)

            Dim strInfo2 As String = "{0}.{1}.{2}.{3}"
            strInfo2 = String.Format(strInfo2, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

            Dim strVersionQualeviaAVA As String = Bechwin_Eintrag("Programm Version", "Version", "")

            Dim strDiagInfo As String = ""

            For Each assm As System.Reflection.Assembly In My.Application.Info.LoadedAssemblies
                Dim strFileVersion As String = ""
                'file version liefert nur zu NET Assembly eine Version - bei Interop gibts Exception
                Try
                    ' Index 0 throws when the assembly has no file version attribute, as with
                    ' interop assemblies. The catch leaves the version empty and the loop
                    ' continues.
                    strFileVersion = CType(assm.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version
                Catch ex As Exception
                    strFileVersion = ""
                End Try
                ' IIf returns Object, hence ToString. Assemblies from the GAC get " aus GAC"
                ' appended.
                strDiagInfo &= assm.FullName & IIf(assm.GlobalAssemblyCache, " aus GAC", "").ToString & " Fileversion: " & strFileVersion & vbNewLine
            Next

            Return GlobalAppName & vbNewLine & Trt("Dateiversion") & ": " & strInfo & vbNewLine & Trt("Assemblyversion") & ": " & strInfo2 & vbNewLine & Trt("QUALEVIA AVA - Version") & ": " & strVersionQualeviaAVA & vbNewLine & vbNewLine & Trt("Geladene Assemblies") & ": " & vbNewLine & strDiagInfo
        End Function

    End Class
End Namespace
