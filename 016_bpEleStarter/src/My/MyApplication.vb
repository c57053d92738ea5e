' Handles application-level events: a second launch passes its command line to the open main form,
' and an unhandled exception always ends the program after a message box. For a lost database
' connection, the box shows the message and stack trace and nothing more happens. For any other
' exception, the user may agree to send a report. In that case, version data and the exception
' details go into files in the tmp folder, and an email description pointing at those files is
' serialized to XML there. An external mail program is then started with the path of that XML
' file.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
Imports Qualevia.Allgemein.DB

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        End Sub

        ''' <summary>
        ''' A further start while the program runs hands its arguments to the running one, which
        ''' takes them the way of the first start.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            My.Forms.Form1.OpenKatalog(e.CommandLine)
        End Sub

        ''' <summary>
        ''' Every path through this handler ends with ExitApplication set to True, so the program
        ''' never continues after an unhandled exception. Any failure while building the report is
        ''' swallowed by the empty Catch, and the Finally still forces the exit.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                ' The type is compared exactly, so an exception derived from
                ' ExceptionOpenConnectionFailed takes the general branch with the report offer.
                If e.Exception.GetType().Equals(GetType(ExceptionOpenConnectionFailed)) Then
                    MsgBox(ModAllgTranNet.Trt("Das Programm wird auf Grund eines Verbindungsfehlers zur Datenbank geschlossen.") & vbCrLf & e.Exception.Message & vbCrLf & e.Exception.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Verbindungsfehler"))
                    e.ExitApplication = True
                Else
                    ' The report is built only when the user answers Yes. On No, the handler goes
                    ' straight to setting the exit flag.
                    If MsgBox(ModAllgTranNet.Trt("Das Programm ist auf einen unbehandelten Fehler aufgelaufen und wird beendet.") & vbCrLf & ModAllgTranNet.Trt("Wollen Sie per E-Mail einen Fehlerbericht an die Firma 'Qualevia + Partner' schicken?") & vbCrLf & vbCrLf & e.Exception.Message, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Unbehandelter Fehler")) = MsgBoxResult.Yes Then
                        ' getApplicationInfo always returns text containing line breaks, so the
                        ' info file below is written on every Yes.
                        Dim appInfo As String = getApplicationInfo()
                        Dim exceptionXml As String = ""
                        Dim innerExceptionXml As String = ""
                        If e.Exception IsNot Nothing Then
                            ' Only the outer exception and one level of InnerException are
                            ' captured. Deeper inner exceptions are not written to any file.
                            exceptionXml = New clsExceptionXElement(e.Exception).ToString()
                            If e.Exception.InnerException IsNot Nothing Then
                                innerExceptionXml = New clsExceptionXElement(e.Exception.InnerException).ToString()
                            End If
                        End If

                        Dim infoFile As String = ""
                        If appInfo <> "" Then
                            infoFile = Environ("tmp")
                            ' A trailing backslash is cut so that exactly one separator is added.
                            ' For example, both "C:\Temp\" and "C:\Temp" become "C:\Temp\"
                            ' followed by the app name and "_Fehlerbericht.txt".
                            If infoFile.EndsWith("\") Then
                                infoFile = infoFile.Substring(0, infoFile.Length - 1)
                            End If
                            infoFile = infoFile & "\" & modEleStarter.GlobalAppName & "_Fehlerbericht.txt"
                            ' File.WriteAllText replaces any earlier report file of the same name,
                            ' so only the latest crash is kept.
                            File.WriteAllText(infoFile, appInfo)
                        End If

                        Dim exceptionFile As String = ""
                        If exceptionXml <> "" Then
                            exceptionFile = Environ("tmp")
                            If exceptionFile.EndsWith("\") Then
                                exceptionFile = exceptionFile.Substring(0, exceptionFile.Length - 1)
                            End If
                            exceptionFile = exceptionFile & "\" & modEleStarter.GlobalAppName & "_Fehlerbericht.xml"
                            File.WriteAllText(exceptionFile, exceptionXml)
                        End If

                        Dim innerExceptionFile As String = ""
                        If innerExceptionXml <> "" Then
                            innerExceptionFile = Environ("tmp")
                            If innerExceptionFile.EndsWith("\") Then
                                innerExceptionFile = innerExceptionFile.Substring(0, innerExceptionFile.Length - 1)
                            End If
                            ' The "IE" suffix keeps the inner exception's XML apart from the outer
                            ' one's in the same folder.
                            innerExceptionFile = innerExceptionFile & "\" & modEleStarter.GlobalAppName & "_FehlerberichtIE.xml"
                            File.WriteAllText(innerExceptionFile, innerExceptionXml)
                        End If

                        Dim mail As New netbppopemail()
                        Dim oldAddress As String = "info@oldvendor.example"
                        Dim defaultAddress As String = "support@vendor.example"
                        Dim toAddress As String
                        Dim bodyText1, bodyText2, bodyText3, bodyText4 As netbppopemailBodytext
                        Dim attachment1, attachment2 As netbppopemailAttachment
                        Dim mailXmlFile As String
                        Dim stream As FileStream

                        ' The default address is passed as the fallback value for the
                        ' "ErrorToAdress" entry under the app name.
                        toAddress = Calletra_Eintrag(modEleStarter.GlobalAppName, "ErrorToAdress", defaultAddress)
                        ' A stored value equal to the old address is replaced by the default, so
                        ' outdated settings still reach the current recipient.
                        If toAddress = oldAddress Then
                            toAddress = defaultAddress
                        End If
                        mail.toaddress = toAddress
                        mail.subject = "KdNr.: " & CStr(modLicenseServerNET.GetKundenNummer()) & "   Unerwarteter Fehler im Modul (" & modEleStarter.GlobalAppName & ") aufgetreten!"

                        ' In Visual Basic the bound is the last index, so (3) makes four body
                        ' lines, indices 0 to 3. The middle two are left empty.
                        mail.bodytext = New netbppopemailBodytext(3) {}
                        bodyText1 = New netbppopemailBodytext()
                        bodyText1.Value = "Bitte ergänzen Sie diese E-Mail um Informationen zum Fehler: "
                        mail.bodytext(0) = bodyText1
                        bodyText2 = New netbppopemailBodytext()
                        bodyText2.Value = ""
                        mail.bodytext(1) = bodyText2
                        bodyText3 = New netbppopemailBodytext()
                        bodyText3.Value = ""
                        mail.bodytext(2) = bodyText3
                        bodyText4 = New netbppopemailBodytext()
                        bodyText4.Value = "Danke, Ihr Qualevia Team "
                        mail.bodytext(3) = bodyText4

                        ' Three slots, indices 0 to 2. The third stays Nothing when there is no
                        ' inner exception, and the first two are filled even when their path is
                        ' empty.
                        mail.attachment = New netbppopemailAttachment(2) {}
                        attachment1 = New netbppopemailAttachment()
                        attachment1.Value = infoFile
                        mail.attachment(0) = attachment1
                        attachment2 = New netbppopemailAttachment()
                        attachment2.Value = exceptionFile
                        mail.attachment(1) = attachment2
                        Dim attachment3 As netbppopemailAttachment
                        If innerExceptionFile <> "" Then
                            attachment3 = New netbppopemailAttachment()
                            attachment3.Value = innerExceptionFile
                            mail.attachment(2) = attachment3
                        End If

                        mailXmlFile = Environ("tmp")
                        If mailXmlFile.EndsWith("\") Then
                            mailXmlFile = mailXmlFile.Substring(0, mailXmlFile.Length - 1)
                        End If
                        ' The description file has a fixed name, and FileMode.Create below
                        ' truncates any previous one.
                        mailXmlFile &= "\~NetBPPopEMail.xml"
                        stream = New FileStream(mailXmlFile, FileMode.Create)
                        Dim serializer As New XmlSerializer(mail.GetType())
                        serializer.Serialize(stream, mail)
                        ' The stream is closed before the mail program starts, so the file is
                        ' complete when that program reads it.
                        stream.Close()

                        ' The path is quoted directly after the switch with no space. For example,
                        ' the argument becomes -XML"C:\Temp\~NetBPPopEMail.xml".
                        Process.Start(WinPfad("PROGRAMM", False) & "dotNet\BPPopEMail.exe", "-XML""" & mailXmlFile & """")
                    End If
                    e.ExitApplication = True
                End If
            Catch ex As Exception
            Finally
                e.ExitApplication = True
            End Try
        End Sub

        ''' <summary>
        ''' Builds plain text with the app name, the exe's file version, and the four-part assembly
        ''' version. It adds a program version read with Calletra_Eintrag, then one line per loaded
        ''' assembly with its full name, a GAC marker and its file version.
        ''' </summary>
        Private Function getApplicationInfo() As String
            ' Assumes the executable lies in the application folder and is named after the
            ' assembly, with ".exe" appended.
            Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
            Dim fileVersion As String = "{0}"
            fileVersion = String.Format(fileVersion, versionInfo.FileVersion)
            Dim assemblyVersion As String = "{0}.{1}.{2}.{3}"
            assemblyVersion = String.Format(assemblyVersion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
            Dim programVersion, loadedAssemblies As String
            programVersion = Calletra_Eintrag("Programm Version", "Version", "")
            loadedAssemblies = ""
            For Each loadedAssembly As Assembly In My.Application.Info.LoadedAssemblies
                Dim assemblyFileVersion As String = ""
                Try
                    ' Indexing (0) throws when the assembly has no AssemblyFileVersionAttribute.
                    ' The Catch turns that case into an empty version instead of failing the whole
                    ' report.
                    assemblyFileVersion = CType(loadedAssembly.GetCustomAttributes(GetType(AssemblyFileVersionAttribute), False)(0), AssemblyFileVersionAttribute).Version
                Catch ex As Exception
                    assemblyFileVersion = ""
                End Try
                ' IIf returns Object, hence ToString. Each assembly line ends with a line break,
                ' so the list ends with one too.
                loadedAssemblies = loadedAssemblies & loadedAssembly.FullName & IIf(loadedAssembly.GlobalAssemblyCache, " aus GAC", "").ToString() & " Fileversion: " & assemblyFileVersion & vbCrLf
            Next
            Return modEleStarter.GlobalAppName & vbCrLf & ModAllgTranNet.Trt("Dateiversion") & ": " & fileVersion & vbCrLf & ModAllgTranNet.Trt("Assemblyversion") & ": " & assemblyVersion & vbCrLf & ModAllgTranNet.Trt("QUALEVIA AVA - Version") & ": " & programVersion & vbCrLf & vbCrLf & ModAllgTranNet.Trt("Geladene Assemblies") & ": " & vbCrLf & loadedAssemblies
        End Function

    End Class

End Namespace
