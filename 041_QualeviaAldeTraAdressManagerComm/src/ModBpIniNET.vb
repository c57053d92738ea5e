' Reads and writes entries in the INI file through the profile-string functions, and turns
' directory entries into folder paths. It also builds temporary file names, stores and restores
' form bounds as a semicolon string, and replaces German umlauts. Calletra_Eintrag calls
' Calletra_Schreiben to store a default that was missing. WinPfad calls Calletra_Eintrag to decide
' network mode and sets the module flag bImNetz, which nothing here resets. Failures are shown in
' message boxes instead of being thrown to the caller.
Imports System.Windows.Forms

Module ModBpIniNET

    '-----------------------------------------------------------
    '----------------- EINLESEN AUS DER INI-DATEI --------------
    '-----------------------------------------------------------

    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String

        Dim sRet As String
        Dim wErg As Integer
        Dim wResult As String

        ' Reads a key from AldeTra.INI. A missing key with a non-empty default returns the
        ' default and also writes it to the file. Errors show a message box and return "".
        Calletra_Eintrag = ""
        Try

            wResult = "AldeTra.INI"
            ' The function fills this 2000-character NUL buffer and returns the number of
            ' characters it copied, so longer values come back truncated.
            sRet = New String(Chr(0), 2000)
            ' The marker default lets a missing key be told apart from a real value. A key whose
            ' stored text is the marker itself also counts as missing.
            wErg = GetPrivateProfileString(sAppGruppenname, sAppKey, "Entry Not Found", sRet, Len(sRet), wResult)
            ' wErg = 0 also matches a key that exists but is empty. With default "0", that returns
            ' "0" and writes "0" into the file.
            If wErg = 0 Or Left$(sRet, wErg) = "Entry Not Found" Then
                ' If vSetDefault is Nothing, ToString throws. The Catch shows a message box, and
                ' the function returns the "" set before the Try.
                If vSetDefault.ToString <> "" Then
                    Calletra_Eintrag = vSetDefault.ToString
                    ' The write result is ignored; the default is returned whether or not the
                    ' write succeeded.
                    wErg = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Calletra_Eintrag = ""
                End If
            Else
                ' Keeps only the wErg copied characters, which drops the trailing NUL padding.
                sRet = Left$(sRet, wErg)
                Calletra_Eintrag = sRet
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
        End Try
    End Function

    '-----------------------------------------------------------
    '----------------- SCHREIBEN IN DIE INI-DATEI --------------
    ' Return: 0 = OK <>0 = ERROR
    '-----------------------------------------------------------
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer

        Dim sAppName As String = ""
        Dim iResult As Integer = 0
        Dim sResultIni As String = ""
        Dim x As Integer = 0

        Try
            sResultIni = "AldeTra.INI"

            ' A Nothing value writes nothing and returns 0.
            If vToSet Is Nothing Then
                Calletra_Schreiben = iResult
                Exit Function
            End If

            sAppName = vToSet.ToString

            iResult = WritePrivateProfileString(sAppGruppenname, sAppKey, sAppName, sResultIni)
            x = iResult
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
        End Try

        ' After an exception, x is still 0, so 0 is returned.
        Calletra_Schreiben = x
    End Function

    ''' <summary>
    ''' Looks up sKennung, with spaces trimmed, in section "Datei Verzeichnisse" and returns it as a
    ''' folder path. The result is "" when the entry is missing or empty.
    ''' </summary>
    Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String

        Dim wResultIni As String
        Dim sSectionGrp As String
        Dim sSectionKey As String
        Dim sDefault As String
        Dim sSectionGrpPath As String
        Dim wErg As Integer

        WinPfad = ""

        ' Any failing statement below is skipped and execution continues, so a problem in the API
        ' or drive checks cannot raise an error.
        On Error Resume Next


        wResultIni = "AldeTra.INI"


        sSectionGrp = "Datei Verzeichnisse"
        sSectionKey = Trim(sKennung)
        sSectionGrpPath = New String(Chr(0), 255)
        sDefault = "Entry Not Found"
        wErg = GetPrivateProfileString(sSectionGrp, sSectionKey, sDefault, sSectionGrpPath, Len(sSectionGrpPath), wResultIni)

        ' An empty value (wErg = 0) does not match the marker; it comes back as "" without a
        ' message.
        If Left$(sSectionGrpPath, wErg) = "Entry Not Found" Then
            ' Pass bNoMsgIfNotFound = True for optional entries, to get "" without the
            ' installation-error box.
            If bNoMsgIfNotFound = False Then
                MsgBox("Eintrag '" & sSectionKey & "'=.. oder Gruppe [" & sSectionGrp & "] oder Datei '" & wResultIni & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
            End If
        ElseIf wErg > 0 Then
            sSectionGrpPath = Left$(sSectionGrpPath, wErg)                                  ' BufferLänge an den reellen String anpassen: KEIN SPACE AM EINDE !

            '#############################################################################################################
            ' --------------------------------------------
            ' - PFADE STANDARDISIEREN
            ' --------------------------------------------
            If Right$(sSectionGrpPath, 1) <> ":" And Right$(sSectionGrpPath, 1) <> "\" Then
                sSectionGrpPath = sSectionGrpPath & "\"
            End If


            ' -----------------------------------------------
            ' --- IM LW-Block vor dem automatischen Einlesen der Berechtigungen des Anwenders
            ' -----------------------------------------------
            If Not bImNetz Then
                'Netzwerklaufwerk oder UNC-Pfad
                If (GetDriveType(Left$(sSectionGrpPath, 2)) = DRIVE_REMOTE) Or (Left$(sSectionGrpPath, 2) = "\\") Then
                    bImNetz = True
                Else
                    If Calletra_Eintrag("SYS", "Netz", "") <> "" Then
                        bImNetz = True
                    End If
                End If
            End If

            WinPfad = sSectionGrpPath
        End If

    End Function

    'Gibt einen Temporären Dateinamen zurück, der auf das Im-Temp-Directory liegt
    'und mit "~Bec" beginnt und einen zufälligen Inhalt hat
    Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String
        ' Same as sGetTempFileName with the wrapper path left enabled.
        GetTempFileName = sGetTempFileName(False, sTeilName4Sql)
    End Function

    Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String
        Dim sTemplate As String
        Dim sPath As String
        sTemplate = New String(Chr(0), 255)
        sPath = Environ("tmp")

        GetWinApiTempFileName(sPath, "~Bec", 0, sTemplate) 'doesnt work with Runtime 98! (MEMO) - Keine Ahnung wieso
        ' Keeps the text up to the first NUL that the API call left in the buffer.
        If InStr(sTemplate, Chr(0)) > 0 Then
            sTemplate = Left$(sTemplate, InStr(sTemplate, Chr(0)) - 1)
        End If

        ' When the DB mode is above 1, a new name is built from the TEMP folder, "~Bec" and a
        ' yyMMddHHmmss timestamp. It then gets either parTeilName4Sql or a random number, followed
        ' by ".tmp".
        If Qualevia.Allgemein.DB.BPDBEngine.GETDBMode() > 1 And Not parDontUseWrapper Then
            ' The name from the API call is dropped in this branch, so any file it left is deleted
            ' first.
            If IO.File.Exists(sTemplate) Then IO.File.Delete(sTemplate)

            ' Seeds Rnd from the timer so that the random part differs between runs.
            Randomize()

            '**************************************************************************************************
            sTemplate = Environ("tmp") ' TEMP-Pfad
            If Right$(sTemplate, 1) <> "\" Then
                sTemplate = sTemplate & "\"
            End If

            sTemplate = sTemplate & "~Bec" & Format$(Now, "yyMMddHHmmss")

            If parTeilName4Sql <> "" Then
                sTemplate = sTemplate & parTeilName4Sql & ".tmp"
            Else
                ' Rnd() * 10000 lies in [0, 10000). For example, 0.04213 gives 421.3, which
                ' "#####" formats as "421".
                sTemplate = sTemplate & Format$(Rnd() * 10000, "#####") & ".tmp"
            End If

        End If 'DBMode

        sGetTempFileName = sTemplate
    End Function


    ''' <summary>
    '''     Erzeugt einen kodierten String mit Felder- und Größeninfos.
    ''' </summary>
    ''' <param name="parForm">Das Form mit Steuerelementen, vom denen die Infos geholt werden sollen.</param>
    ''' <returns>kodierter String mit Setting</returns>
    Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String

        ' Left;Top;Width;Height. For example, "100;50;800;600" is read back in the same order by
        ' LoadSettingStringToForm.
        Return parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height

    End Function


    ''' <summary>
    '''     Diese Methoden liest einen erstellten Setting-String in das Übergebene Form.
    ''' </summary>
    ''' <param name="parForm">Das Form, in welches das Setting eingelesen werden soll.</param>
    ''' <param name="parStr">Der Formular-Settings-String.</param>
    Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)
        Dim strTemp As String = parStr
        ' Text without ";" leaves the form unchanged. "100;50" sets only Left and Top, and fields
        ' after the fourth are ignored. Integer.Parse throws on non-numeric parts, and nothing
        ' here catches it.
        If strTemp.Contains(";") Then
            Dim Split As String() = strTemp.Split(";")
            For i As Integer = 0 To Split.Length() - 1  Step 1
                Select Case i
                    Case 0
                        parForm.Left = Integer.Parse(Split(i))
                    Case 1
                        parForm.Top = Integer.Parse(Split(i))
                    Case 2
                        parForm.Width = Integer.Parse(Split(i))
                    Case 3
                        parForm.Height = Integer.Parse(Split(i))
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces Ü, ü, Ä, ä, Ö, ö with two-letter forms and ß with "ss". For example, "Müßig"
    ''' becomes "Muessig". With the debug flag set, message boxes show the text before and after.
    ''' </summary>
    Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String
        Dim retStr As String = parStrOriginal

        If parDoMsgBoxForDebug = True Then
            MsgBox(retStr)
        End If

        If retStr.Contains("Ü") = True Then
            retStr = retStr.Replace("Ü", "Ue")
        End If
        If retStr.Contains("ü") = True Then
            retStr = retStr.Replace("ü", "ue")
        End If

        If retStr.Contains("Ä") = True Then
            retStr = retStr.Replace("Ä", "Ae")
        End If
        If retStr.Contains("ä") = True Then
            retStr = retStr.Replace("ä", "ae")
        End If

        If retStr.Contains("Ö") = True Then
            retStr = retStr.Replace("Ö", "Oe")
        End If
        If retStr.Contains("ö") = True Then
            retStr = retStr.Replace("ö", "oe")
        End If

        If retStr.Contains("ß") = True Then
            retStr = retStr.Replace("ß", "ss")
        End If

        If parDoMsgBoxForDebug = True Then
            MsgBox(retStr)
        End If

        Return retStr

    End Function

End Module
