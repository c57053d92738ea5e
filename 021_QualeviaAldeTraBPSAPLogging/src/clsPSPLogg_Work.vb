' Does the file and grid work for the PSP log. A log line is written to a text file in code page
' 1252, and the C1FlexGrid columns are built before FillFlex loads that file. Selected rows can be
' removed and the grid saved back over the file. Frickle_Path_if_damaged finds the import or
' export log path in the INI or asks the user, storing the choice.
Option Explicit On
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Public Class clsPSPLogg_Work
    ''' <summary>
    ''' A file with text gets CRLF before the new text, and a new or empty file gets the text
    ''' alone, so the file never ends in a line break. Nothing is written if the folder is
    ''' missing, and the result is then False.
    ''' </summary>
    Function log_this(ByVal bLogging As Boolean, ByVal LogFileName As String, ByVal LogText As String) As Boolean
        ' Any error, such as an invalid path, is skipped and the result stays False.
        On Error Resume Next
        'Auf Exist überprüfen!!!!
        Dim info As New FileInfo(LogFileName)
        If bLogging = True Then
            ' Dir returns "" for a missing file, and FileLen > 0 then tells a file with text from
            ' an empty one.
            If Len(Dir(LogFileName)) > 0 AndAlso FileLen(LogFileName) > 0 Then
                'Datei vorhanden; Pfad wieder abfriemeln
                If info.Directory.Exists Then
                    LogText = vbCrLf & LogText
                    ' Code page 1252 is used for every write, read and grid save of this file, so
                    ' umlauts round-trip.
                    File.AppendAllText(LogFileName, LogText, System.Text.Encoding.GetEncoding(1252))
                    log_this = True
                End If
            Else
                If info.Directory.Exists Then
                    LogText = LogText
                    File.WriteAllText(LogFileName, LogText, System.Text.Encoding.GetEncoding(1252))
                    log_this = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Setting Cols to 1 drops earlier columns, so each call rebuilds the fixed column 0 plus six
    ''' keyed columns. They follow the field order of Log_these_props: date, time, kind, file name,
    ''' user, status.
    ''' </summary>
    Function MakeNewDesign(ByVal flxLog As C1FlexGridClassic) As Boolean
        With flxLog
            .Cols = 1
            .FixedCols = 1
            .ColWidth(0) = 20

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DATUM"
            .ColWidth(.ColIndex("DATUM")) = 80
            .ColAlignment(.ColIndex("DATUM")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Datum"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "ZEIT"
            .ColWidth(.ColIndex("ZEIT")) = 60
            .ColAlignment(.ColIndex("ZEIT")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Zeit"
            .Cols = .Cols + 1

            .ColKey(.Cols - 1) = "AUSFUEHRUNG"
            .ColWidth(.ColIndex("AUSFUEHRUNG")) = 150
            .ColAlignment(.ColIndex("AUSFUEHRUNG")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Ausführung"
            .Cols = .Cols + 1

            .ColKey(.Cols - 1) = "DATEINAME"
            .ColWidth(.ColIndex("DATEINAME")) = 240
            .ColAlignment(.ColIndex("DATEINAME")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Dateiname"
            .Cols = .Cols + 1

            .ColKey(.Cols - 1) = "BENUTZER"
            .ColWidth(.ColIndex("BENUTZER")) = 100
            .ColAlignment(.ColIndex("BENUTZER")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Benutzer"
            .Cols = .Cols + 1

            .ColKey(.Cols - 1) = "STATUS"
            .ColWidth(.ColIndex("STATUS")) = 100
            .ColAlignment(.ColIndex("STATUS")) = AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Status"

        End With

    End Function

    ''' <summary>
    ''' Loads the tab-separated file into the grid and moves the current row to the last one, the
    ''' newest entry since log_this appends. Returns True only when the existence check passes.
    ''' </summary>
    Function FillFlex(ByVal flxLog As C1FlexGridClassic, ByVal LogTextdatei_PfadName As String) As Boolean
        Dim textFileContents As New List(Of String)
        If FunktionenNET.UexistNet(LogTextdatei_PfadName, False, True) = True Then
            textFileContents = TXT2ListOfString(LogTextdatei_PfadName)

            flxLog.LoadGrid(LogTextdatei_PfadName, FileFormatEnum.TextTab, FileFlags.None, System.Text.Encoding.GetEncoding(1252))
            FillFlex = True
            flxLog.Row = flxLog.Rows - 1
        End If
    End Function
    Function DeleteRowsFromFlex(ByVal flxLog As C1FlexGridClassic, ByVal LogTextdatei_PfadName As String) As Boolean
        Dim ix_ As Integer

        With flxLog
            If .Rows > 1 And .SelectedRows > 0 Then
                If MsgBox("Sollen die markierten Vorgaben gelöscht werden?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, "Vorgaben löschen") = MsgBoxResult.Yes Then
                    ' Runs bottom-up so a removal does not shift the rows not yet visited. With
                    ' rows 2 and 3 selected, row 3 goes first and row 2 keeps its index.
                    For ix_ = .Rows - 1 To 0 Step -1
                        If .IsSelected(ix_) = True Then
                            .RemoveItem(ix_)
                        End If
                    Next
                End If
            Else
                MsgBox("Bitte markieren Sie die zu löschenden Sätze!", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, "Hinweis")
            End If
        End With

    End Function
    ''' <summary>
    ''' Saves only when a row beyond the header exists; otherwise no file is written.
    ''' </summary>
    Function Flex2Logdatei(ByVal flxLog As C1FlexGridClassic, ByVal LogTextdatei_PfadName As String) As Boolean
        If flxLog.Rows > 1 Then
            flxLog.SaveGrid(LogTextdatei_PfadName, FileFormatEnum.TextTab, FileFlags.None, System.Text.Encoding.GetEncoding(1252))
        End If
    End Function
    Private Function TXT2ListOfString(ByVal FullPath As String) As List(Of String)
        Dim oList As New List(Of String)

        ' read from file 
        oList.AddRange(File.ReadAllLines(FullPath, System.Text.Encoding.GetEncoding(1252)))
        TXT2ListOfString = oList 'return the list
    End Function


    ''' <summary>
    ''' Returns the log path: the Import key when sAusfuehrungsart contains "import" in any case,
    ''' else the Export key. The default built from the SAPlogging folder and file name is written
    ''' to the INI on first use. If that file is missing, a dialog in its folder picks a file, which
    ''' is saved under the same key and returned. Cancel returns "".
    ''' </summary>
    Function Frickle_Path_if_damaged(ByVal sAusfuehrungsart As String) As String
        ' Der Pfad der Dateistelle stimmt im Allgemeinen nicht mehr, hole die neue!!
        Dim OpenFileDialog As New OpenFileDialog()
        Dim InitialPath_f_Log As String = ""
        Dim InitialDirect_f_Log As String = ""

        Frickle_Path_if_damaged = ""
        If InStr(LCase(sAusfuehrungsart), "import") > 0 Then
            InitialPath_f_Log = ModBpIniNET.Bechwin_Eintrag("SAP", "PSPProtokollDatei-Import", SAPlogging.PSPProtokollImport & "\" & SAPlogging.ProtokollDateiName)

            Dim strFileInfo As FileInfo = New FileInfo(InitialPath_f_Log)
            ' Retrieve the directory name from the file name
            InitialDirect_f_Log = strFileInfo.DirectoryName

        Else
            InitialPath_f_Log = ModBpIniNET.Bechwin_Eintrag("SAP", "PSPProtokollDatei-Export", SAPlogging.PSPProtokollExport & "\" & SAPlogging.ProtokollDateiName)

            Dim strFileInfo As FileInfo = New FileInfo(InitialPath_f_Log)
            ' Retrieve the directory name from the file name
            InitialDirect_f_Log = strFileInfo.DirectoryName
        End If

        If FunktionenNET.UexistNet(InitialPath_f_Log, False, True) = True Then
            Frickle_Path_if_damaged = InitialPath_f_Log
        Else
            With OpenFileDialog
                ' CheckFileExists False allows a new name, which log_this will then create.
                .CheckFileExists = False
                .CheckPathExists = True
                .InitialDirectory = InitialDirect_f_Log
                .FileName = SAPlogging.ProtokollDateiName
                .Title = "Dateiwahl für Protokolldatei nach SAP"

                If .ShowDialog() = DialogResult.OK AndAlso .FileName.Trim <> "" Then
                    If InStr(LCase(sAusfuehrungsart), "import") > 0 Then
                        ModBpIniNET.Bechwin_Schreiben("SAP", "PSPProtokollDatei-Import", .FileName.Trim)
                    Else
                        ModBpIniNET.Bechwin_Schreiben("SAP", "PSPProtokollDatei-Export", .FileName.Trim)
                    End If
                    Frickle_Path_if_damaged = .FileName.Trim
                End If
            End With
        End If
    End Function
    ''' <summary>
    ''' Returns the last nLen characters, or the whole text when nLen exceeds its length.
    ''' </summary>
    Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        If nLen > sText.Length Then
            nLen = sText.Length
        End If

        Return sText.Substring(sText.Length - nLen)
    End Function

End Class
