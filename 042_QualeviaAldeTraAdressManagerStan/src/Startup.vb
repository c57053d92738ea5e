' Starts the application: Main parses the first command-line argument into ApplicationStartup
' fields, shows a splash screen and hands control to ApplicationStartup.RunApplication. A command
' line containing JUST_TO_SPEED_UP_LOAD skips both the parsing and the splash screen. Any
' exception that escapes startup can be sent as an error report. Version and exception details are
' written to files in %tmp%, an e-mail description is serialized to XML and a separate mailer
' executable is started with it. The process then ends.
Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.IO

Public Class Startup
    ''' <summary>
    ''' Used in the report file names, as the INI section holding the error recipient, and in the
    ''' mail subject.
    ''' </summary>
    Private Shared GlobalAppName As String = "AdressManager.exe"

    ''' <summary>
    ''' STAThread is required for Windows Forms. Only argument 1 is read; arguments 2 and 3 are
    ''' matched and ignored.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Dim CommandArgArray() As String = System.Environment.GetCommandLineArgs
        ' Character code 158 separates the fields inside argument 1.
        Dim trenner As Short = 158
        Dim parseJustSpeedUp As Boolean = False
        Dim PrgParameter As String = ""
        If System.Environment.CommandLine.Contains("JUST_TO_SPEED_UP_LOAD") Then
            parseJustSpeedUp = True
        Else
            Dim ind As Integer
            For ind = 0 To UBound(CommandArgArray)
                Select Case ind
                    Case 2
                    Case 3
                    Case 1
                        PrgParameter = CommandArgArray(1).ToString
                        ' Only a leading quote is removed; taking Length - 1 characters from index
                        ' 1 keeps everything after it.
                        If PrgParameter.StartsWith("""") Then
                            PrgParameter = PrgParameter.Substring(1, PrgParameter.Length - 1)
                            CommandArgArray(1) = PrgParameter.ToString
                        End If
                        Dim parameters() As String = CommandArgArray(1).Split(Chr(trenner))
                        Try
                            ' Fields are assigned in order, and a missing field throws into the
                            ' empty Catch, so earlier fields keep their values. Example: "MOD" &
                            ' Chr(158) & "17" sets ModulKennung and AdressID, then stops, and
                            ' Caption stays unset. With six or more fields, field 5 replaces the
                            ' default caption.
                            ApplicationStartup.ModulKennung = parameters(0)
                            ApplicationStartup.AdressID = parameters(1)
                            ApplicationStartup.DatabasePath = parameters(2)
                            ApplicationStartup.ViewMode = parameters(3)
                            ApplicationStartup.SBIDwanted = parameters(4)
                            ApplicationStartup.Caption = ApplicationStartup.ModulKennung
                            If parameters.Length > 5 Then ApplicationStartup.Caption = parameters(5)
                        Catch
                        End Try
                End Select
            Next
        End If

        Try
            Dim sFrm As frmSplashScreen = Nothing
            If parseJustSpeedUp = False Then
                sFrm = New frmSplashScreen
                sFrm.Show()
                Application.DoEvents()
                'Form mouse cursor hack:
                ' PURPOSE - Brings window to focus when app is
                ' just starting up and splash screen is visible (ie,
                ' it fixes the bug where the cursor would turn into
                ' the typing cursor over an edit box on an existing
                ' window and you'd have to move it off of and onto
                ' the window before the edit box got focus)
                sFrm.TopMost = True
                sFrm.TopMost = False
            End If
            ' Stays Nothing in speed-up mode.
            ApplicationStartup.MySplashScreen = sFrm
            ApplicationStartup.RunApplication(parseJustSpeedUp)

        Catch ex As Exception
            ' The report is built only when the user answers Yes; End below ends the process
            ' either way.
            If MsgBox(ModAllgTranNet.Trt("Das Programm ist auf einen unbehandelten Fehler aufgelaufen und wird beendet.") & vbCrLf _
                        & ModAllgTranNet.Trt("Wollen Sie per E-Mail einen Fehlerbericht an die Firma 'Qualevia + Partner' schicken?") & vbCrLf & vbCrLf _
                        & ex.Message, vbSystemModal Or vbCritical Or vbYesNo, ModAllgTranNet.Trt("Unbehandelter Fehler")) = vbYes Then 'unbehandelter Fehler allgemein!
                Try
                    Dim appInfTimeStampStr As String = getApplicationInfo()
                    Dim exInf As String = ""
                    Dim exIEInf As String = ""
                    If ex IsNot Nothing Then
                        exInf = New clsExceptionXElement(ex).ToString
                        If ex.InnerException IsNot Nothing Then
                            exIEInf = New clsExceptionXElement(ex.InnerException).ToString
                        End If
                    End If

                    ' Each file is written only when its text is non-empty; otherwise its name
                    ' stays "". That empty name is still attached in the first two attachment
                    ' slots.
                    Dim appInfTimeStampStrFN As String = ""
                    If appInfTimeStampStr <> "" Then
                        appInfTimeStampStrFN = Environ("tmp")
                        If appInfTimeStampStrFN.EndsWith("\") Then appInfTimeStampStrFN = appInfTimeStampStrFN.Substring(0, appInfTimeStampStrFN.Length - 1)
                        appInfTimeStampStrFN = appInfTimeStampStrFN & "\" & GlobalAppName & "_Fehlerbericht.txt"
                        File.WriteAllText(appInfTimeStampStrFN, appInfTimeStampStr)
                    End If

                    Dim exInfFN As String = ""
                    If exInf <> "" Then
                        exInfFN = Environ("tmp")
                        If exInfFN.EndsWith("\") Then exInfFN = exInfFN.Substring(0, exInfFN.Length - 1)
                        exInfFN = exInfFN & "\" & GlobalAppName & "_Fehlerbericht.xml"
                        File.WriteAllText(exInfFN, exInf)
                    End If

                    Dim exIEInfFN As String = ""
                    If exIEInf <> "" Then
                        exIEInfFN = Environ("tmp")
                        If exIEInfFN.EndsWith("\") Then exIEInfFN = exIEInfFN.Substring(0, exIEInfFN.Length - 1)
                        exIEInfFN = exIEInfFN & "\" & GlobalAppName & "_FehlerberichtIE.xml"
                        File.WriteAllText(exIEInfFN, exIEInf)
                    End If

                    Dim xepe As New netbppopemail
                    Dim defundoerrtoadr As String = "info@helpdesk-one.example"
                    Dim bakdefundoerrtoadr As String = "support@helpdesk-two.example"

                    ' The recipient comes from key ErrorToAdress in the section named after
                    ' GlobalAppName, with the backup address as default, which is also written
                    ' there on first use. A stored primary address is swapped for the backup.
                    xepe.toaddress = Calletra_Eintrag(GlobalAppName, "ErrorToAdress", bakdefundoerrtoadr)

                    If xepe.toaddress = defundoerrtoadr Then
                        xepe.toaddress = bakdefundoerrtoadr
                    End If

                    xepe.subject = "KdNr.: " & modLicenseServerNET.GetKundenNummer() & "   " & "Unerwarteter Fehler im Modul (" & GlobalAppName & ") aufgetreten!"
                    ' New T(3) {} makes four elements, indices 0 to 3; the two middle body lines
                    ' are left empty for the user to fill in.
                    xepe.bodytext = New netbppopemailBodytext(3) {}
                    Dim bodyText0 As New netbppopemailBodytext
                    bodyText0.Value = "Bitte ergänzen Sie diese E-Mail um Informationen zum Fehler: "
                    xepe.bodytext(0) = bodyText0
                    Dim bodyText1 As New netbppopemailBodytext
                    bodyText1.Value = ""
                    xepe.bodytext(1) = bodyText1
                    Dim bodyText2 As New netbppopemailBodytext
                    bodyText2.Value = ""
                    xepe.bodytext(2) = bodyText2
                    Dim bodyText3 As New netbppopemailBodytext
                    bodyText3.Value = "Danke, Ihr Qualevia Team "
                    xepe.bodytext(3) = bodyText3
                    ' Three slots; slot 2 stays Nothing when there is no inner exception.
                    xepe.attachment = New netbppopemailAttachment(2) {}
                    Dim appInfTimeStampStrFN1 As New netbppopemailAttachment
                    appInfTimeStampStrFN1.Value = appInfTimeStampStrFN
                    xepe.attachment(0) = appInfTimeStampStrFN1
                    Dim exInfFN1 As New netbppopemailAttachment
                    exInfFN1.Value = exInfFN
                    xepe.attachment(1) = exInfFN1
                    If exIEInfFN <> "" Then
                        Dim exIEInfFN1 As New netbppopemailAttachment
                        exIEInfFN1.Value = exIEInfFN
                        xepe.attachment(2) = exIEInfFN1
                    End If

                    Dim xePath As String = Environ("tmp")
                    If xePath.EndsWith("\") Then xePath = xePath.Substring(0, xePath.Length - 1)
                    xePath = xePath & "\~NetBPPopEMail.xml"
                    ' FileMode.Create overwrites the fixed XML file in %tmp% on each report.
                    Dim xmlfs As New FileStream(xePath, FileMode.Create)
                    Dim xmls As New XmlSerializer(xepe.GetType)
                    xmls.Serialize(xmlfs, xepe)
                    xmlfs.Close()

                    ' The mailer is found through GetEXEmitPfad and gets the quoted XML path
                    ' directly after -XML.
                    Process.Start(GetEXEmitPfad("BPPopEMail.exe"), "-XML""" & xePath & """")

                Catch exoErr As Exception
                End Try
            End If
            End
        End Try
    End Sub

    ''' <summary>
    ''' Builds the plain-text report: the executable's file version, the assembly version, the INI
    ''' entry Programm Version/Version, and one line per loaded assembly.
    ''' </summary>
    Private Shared Function getApplicationInfo() As String
        Dim executing_assembly As Assembly = Assembly.GetExecutingAssembly
        Dim AMAssemblyInfos As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        AMAssemblyInfos = New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(executing_assembly)

        Dim fvi As FileVersionInfo
        fvi = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Dim file_version As String = "{0}"
        file_version = String.Format(file_version,
            fvi.FileVersion)
        Dim assembly_version As String = "{0}.{1}.{2}.{3}"
        assembly_version = String.Format(assembly_version,
            AMAssemblyInfos.Version.Major,
            AMAssemblyInfos.Version.Minor,
            AMAssemblyInfos.Version.Build,
            AMAssemblyInfos.Version.Revision)
        Dim sVers As String = Calletra_Eintrag("Programm Version", "Version", "")
        Dim sAssemblies As String = ""
        For Each asblyTmp As Reflection.Assembly In AMAssemblyInfos.LoadedAssemblies
            Dim FileVer As String = ""
            Try
                ' An assembly without AssemblyFileVersionAttribute makes index 0 fail, and the
                ' Catch leaves its version empty.
                FileVer = DirectCast(asblyTmp.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version
            Catch ex As Exception
                FileVer = ""
            End Try
            ' Assemblies loaded from the GAC are tagged " aus GAC".
            sAssemblies = sAssemblies & asblyTmp.FullName & IIf(asblyTmp.GlobalAssemblyCache, " aus GAC", "").ToString & " Fileversion: " & FileVer & vbCrLf
        Next
        Return GlobalAppName & vbCrLf & ModAllgTranNet.Trt("Dateiversion") & ": " & file_version & vbCrLf & ModAllgTranNet.Trt("Assemblyversion") & ": " & assembly_version & vbCrLf & ModAllgTranNet.Trt("QUALEVIA AVA - Version") & ": " & sVers & vbCrLf & vbCrLf & ModAllgTranNet.Trt("Geladene Assemblies") & ": " & vbCrLf & sAssemblies
    End Function

End Class
