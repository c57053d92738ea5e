Imports System.IO
Imports System.Text
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The SAP import log: a line is appended to the file that [SAP] of AldeTra.INI names for the kind
''' of run, the log is shown in a grid, and rows selected there are deleted from the file.
''' </summary>
Public Class LogTests

    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    ''' <summary>A log file of the kind of run that already holds one line, named in the ini.</summary>
    Private Function LogFile(key As String) As String
        ' The existing line has six tab-separated fields: date, time, kind of run, file, user and
        ' status. It is written in code page 1252 and then registered under [SAP] with the given
        ' key, which is where Log_these_props looks for the file.
        Dim file As String = NewFile("AVA_PSP_Protokoll.txt")
        IO.File.WriteAllText(file, "01.12.2026" & vbTab & "09.30" & vbTab & "Import PSP" & vbTab & "alt" & vbTab & "Müller" & vbTab & "k.Fehler", Encoding.GetEncoding(1252))
        Bechwin_Schreiben("SAP", key, file)
        Return file
    End Function

    Private Function Logging(kind As String, status As String) As clsPSPLogging
        ' The fixed time 14.12.2026 10:05 shows up as "14.12.2026", tab, "10.05" in the log line.
        ' The file name is expected to be logged as P100_PSP, without folder or extension.
        Return New clsPSPLogging With {.NOW_Datum_Zeit = New Date(2026, 12, 14, 10, 5, 0).ToString(), .Ausfuehrungsart = kind,
                                       .PSP_DateiName = "/daten/sap/P100_PSP.txt", .Status = status}
    End Function

    <Fact>
    Public Sub ALineGoesToTheLogOfItsKindOfRun()
        Dim importLog As String = LogFile("PSPProtokollDatei-Import")
        Dim exportLog As String = LogFile("PSPProtokollDatei-Export")

        ' "Import PSP" must write to the file under PSPProtokollDatei-Import and "Export PSP" to
        ' the one under PSPProtokollDatei-Export, one line each.
        Assert.True(Logging("Import PSP", "k.Fehler").Log_these_props())
        Assert.True(Logging("Export PSP", "Fehler").Log_these_props())

        ' The log line must carry the name that clsMyUserNo2 reports.
        Dim user As String = New clsMyUserNo2().GetUserName()
        Dim lines() As String = File.ReadAllLines(importLog, Encoding.GetEncoding(1252))
        Assert.Equal(2, lines.Length)
        Assert.Equal("14.12.2026" & vbTab & "10.05" & vbTab & "Import PSP" & vbTab & "P100_PSP" & vbTab & user & vbTab & "k.Fehler", lines(1))
        lines = File.ReadAllLines(exportLog, Encoding.GetEncoding(1252))
        Assert.Equal(2, lines.Length)
        ' Substring(17) skips "14.12.2026", a tab, "10.05" and another tab, which is 10+1+5+1
        ' characters.
        Assert.Equal("Export PSP" & vbTab & "P100_PSP" & vbTab & user & vbTab & "Fehler", lines(1).Substring(17))
    End Sub

    <Fact>
    Public Sub TheLineGoesIntoAnEmptyLogInAnsi()
        Dim log As String = NewFile("AVA_PSP_Protokoll.txt")
        ' A file with no bytes at all. The exact-text assert below expects the line without any
        ' line break before or after it.
        File.WriteAllBytes(log, {})
        Bechwin_Schreiben("SAP", "PSPProtokollDatei-Import", log)
        Dim eintrag As clsPSPLogging = Logging("Import PSP", "k.Fehler")
        ' The umlaut and comma in the name must survive, and only the folder and ".txt" are
        ' dropped.
        eintrag.PSP_DateiName = "/daten/sap/Prüfhalle_2,5.txt"

        Assert.True(eintrag.Log_these_props())

        ' Decoding the raw bytes as 1252 makes any other encoding of "ü" show up as a mismatch.
        Dim text As String = Encoding.GetEncoding(1252).GetString(File.ReadAllBytes(log))
        Assert.Equal("14.12.2026" & vbTab & "10.05" & vbTab & "Import PSP" & vbTab & "Prüfhalle_2,5" & vbTab & New clsMyUserNo2().GetUserName() & vbTab & "k.Fehler", text)
    End Sub

    <Fact>
    Public Sub TheLogIsShownAndSelectedRowsAreDeleted()
        Dim log As String = LogFile("PSPProtokollDatei-Import")
        ' After these two calls the file holds three lines: the old one, then Fehler, then
        ' k.Fehler.
        Logging("Import PSP", "Fehler").Log_these_props()
        Logging("Import PSP", "k.Fehler").Log_these_props()

        Dim shown As frmLookLog = Nothing
        Try
            Call New clsPSPLogging().Show_Logs(log)
            shown = Application.OpenForms.OfType(Of frmLookLog)().Single()
            Dim grid As C1FlexGridClassic = Dialogs.Named(Of C1FlexGridClassic)(shown, "FlexLogg")
            ' A header row plus the three log lines. Grid row 1 is the old line, with the user in
            ' column 5, and row 2 is the Fehler line, with the status in column 6.
            Assert.Equal(4, grid.Rows)
            Assert.Equal("Fehler", grid.TextMatrix(2, 6))
            Assert.Equal("Müller", grid.TextMatrix(1, 5))

            ' Nothing selected: the user is asked to mark rows, and the file keeps them all.
            Dim user As New Dialogs
            user.Answer("No", "markieren").Run(Sub() Dialogs.ClickNamed(shown, "cmdDelete"))
            Assert.Equal(3, File.ReadAllLines(log).Length)

            ' Selecting the old line and the Fehler line should leave only the k.Fehler line
            ' written on 14.12.2026.
            grid.IsSelected(1) = True
            grid.IsSelected(2) = True
            user = New Dialogs
            user.Answer("Yes", "gelöscht").Run(Sub() Dialogs.ClickNamed(shown, "cmdDelete"))
            Dim lines() As String = File.ReadAllLines(log, Encoding.GetEncoding(1252))
            Assert.Single(lines)
            Assert.EndsWith(vbTab & "k.Fehler", lines(0))
            Assert.StartsWith("14.12.2026", lines(0))
            ' The grid shrinks together with the file, to the header plus one line.
            Assert.Equal(2, grid.Rows)
        Finally
            ' Closed in Finally, so a failed assert leaves no log window open for later tests.
            shown?.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AMissingLogIsReported()
        Dim user As New Dialogs
        ' A path that was never written to must give a message containing "nicht vorhanden" and
        ' open no log window.
        user.Answer("OK", "nicht vorhanden").Run(Sub() Call New clsPSPLogging().Show_Logs(NewFile("fehlt.txt")))
        Assert.Empty(Application.OpenForms.OfType(Of frmLookLog)())
    End Sub
End Class
