Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' Each job runs in a process of its own, started as the host starts Druck.Net.exe: with the
''' parameter line "job file;mode;flag[;anchor[;C]]", an AldeTra.INI of its own (ALDETRA_INI_DIR)
''' and a job file and layouts written by the host's part (Lauf.vb). The preview needs a printer of
''' this machine (CUPS with the file printer of cups-pdf).
''' </summary>
Public Class DruckNETTests
    Implements IDisposable

    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "DruckNET.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly auftrag As String
    Private ReadOnly ini As String
    Private ReadOnly geoeffnet As String

    Public Sub New()
        Directory.CreateDirectory(ordner)
        auftrag = Path.Combine(ordner, "auftrag.bp3db")
        ini = Path.Combine(ordner, "AldeTra.INI")
        ' The default ini with its folders moved into this test's folder; the program folder holds
        ' the program in DotNet, where a restart looks for it.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        File.WriteAllText(ini, File.ReadAllText(Path.Combine(bin, "AldeTra.INI")).Replace(bin, ordner & "/programm") & vbLf)
        For Each unterordner In {"System", "Projekt", "Strukturen"}
            Directory.CreateDirectory(Path.Combine(ordner, "programm", "AldeTra", unterordner))
        Next
        Process.Start("ln", "-s """ & bin & """ """ & Path.Combine(ordner, "programm", "DotNet") & """").WaitForExit()
        ' The desktop's opener of this run notes the files that the exports open.
        geoeffnet = Path.Combine(ordner, "geoeffnet.txt")
        File.WriteAllText(Path.Combine(ordner, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & geoeffnet & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(ordner, "xdg-open") & """").WaitForExit()
        Setzen("Vorschau_Ohne_Dialog", "-1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(ordner, True)
    End Sub

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Private Sub Setzen(schluessel As String, wert As String)
        WritePrivateProfileString("DRUCKOPT", schluessel, wert, ini)
    End Sub

    ''' <summary>A value of [DRUCKOPT], Nothing when it is not there.</summary>
    Private Function Lesen(schluessel As String) As String
        Dim wert As New String(" "c, 1024)
        Dim laenge As Integer = GetPrivateProfileString("DRUCKOPT", schluessel, ChrW(1), wert, wert.Length, ini)
        Return If(wert.Substring(0, laenge) = ChrW(1), Nothing, wert.Substring(0, laenge))
    End Function

    ''' <summary>
    ''' Runs one job: writes the job file (with a table of contents when inhalt is set), starts the
    ''' program with the parameter line and carries out the step; returns what the program showed.
    ''' </summary>
    Private Function Lauf(schritt As String, parameter As String, Optional inhalt As Boolean = False, Optional auftragSchreiben As Boolean = True) As List(Of String)
        Dim ergebnis As String = Path.Combine(ordner, "ergebnis.txt")
        If File.Exists(ergebnis) Then File.Delete(ergebnis)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DruckNET.Tests.exe") & """ """ & parameter & """") With {
            .UseShellExecute = False, .WorkingDirectory = ordner}
        start.EnvironmentVariables("ALDETRA_INI_DIR") = ordner
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("PATH") = ordner & ":" & Environment.GetEnvironmentVariable("PATH")
        start.EnvironmentVariables("DRUCK_TEST_SCHRITT") = schritt
        start.EnvironmentVariables("DRUCK_TEST_ERGEBNIS") = ergebnis
        start.EnvironmentVariables("DRUCK_TEST_AUFTRAG") = If(auftragSchreiben, auftrag, "")
        start.EnvironmentVariables("DRUCK_TEST_INHALT") = If(inhalt, "1", "0")
        Using programm = Process.Start(start)
            If Not programm.WaitForExit(120000) Then
                programm.Kill()
                Throw New TimeoutException("Druck.Net did not end: " & parameter)
            End If
        End Using
        Return If(File.Exists(ergebnis), File.ReadAllLines(ergebnis).ToList(), New List(Of String))
    End Function

    Private Function Seiten(ergebnis As List(Of String)) As Integer
        Return CInt(ergebnis.First(Function(z) z.StartsWith("Seiten: ")).Substring(8))
    End Function

    Private Function Klartext(datei As String) As String
        Dim inhalt As String = System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(datei), "<[^>]+>", " ")
        Return System.Text.RegularExpressions.Regex.Replace(Net.WebUtility.HtmlDecode(inhalt), "\s+", " ")
    End Function

    <Fact>
    Public Sub PreviewPrintsTheJobWithHeaderBodyFooterAndTableOfContents()
        Dim ergebnis = Lauf("Vorschau", auftrag & ";V;N", inhalt:=True)
        Dim html As String = Klartext(Path.Combine(ordner, "ergebnis.htm"))
        Assert.True(Seiten(ergebnis) >= 2)
        Assert.Contains("Inhaltsverzeichnis", html)
        Assert.Matches("01 .*Erdarbeiten .*02 .*Mauerarbeiten", html)
        Assert.Contains("Leistungsverzeichnis " & Date.Today.ToString("dd.MM.yyyy"), html)
        Assert.Contains("Oberboden abtragen", html)
        Assert.Contains("420,500", html)
        Assert.Contains("Seite 1", html)
        Assert.DoesNotContain(ergebnis, Function(z) z.StartsWith("Dialog"))
        ' The window's place is kept for the next start.
        Assert.NotNull(Lesen("FRMPreview"))
    End Sub

    ''' <summary>The texts of each page of the preview's HTML, with their places (left, top) in mm.</summary>
    Private Function Seitenfelder(datei As String) As List(Of List(Of Tuple(Of String, Double, Double)))
        Dim mm = Function(pt As String) Double.Parse(pt, Globalization.CultureInfo.InvariantCulture) * 25.4 / 72
        Dim feld As New System.Text.RegularExpressions.Regex("left:([-\d.E]+)pt;top:([-\d.E]+)pt;[^>]*>([^<]*)</div>")
        Return File.ReadAllText(datei).Split({"position:relative;"}, StringSplitOptions.None).Skip(1).Select(
            Function(seite) feld.Matches(seite).Cast(Of System.Text.RegularExpressions.Match)().Select(
                Function(f) Tuple.Create(Net.WebUtility.HtmlDecode(f.Groups(3).Value), mm(f.Groups(1).Value), mm(f.Groups(2).Value))).ToList()).ToList()
    End Function

    <Fact>
    Public Sub FieldsStandAtTheirPlacesAndTheRecordsFollowEachOtherDownThePage()
        Lauf("Vorschau", auftrag & ";V;N")
        Dim seite = Seitenfelder(Path.Combine(ordner, "ergebnis.htm")).Single()
        Dim feld = Function(text As String) seite.Single(Function(f) f.Item1 = text)
        ' The layout's places are millimetres: the header's title at 20/2, the short texts at 35, the
        ' footer's "Seite" at 160 at the foot of the page.
        Assert.InRange(feld("Leistungsverzeichnis").Item2, 19.5, 20.5)
        Assert.InRange(feld("Leistungsverzeichnis").Item3, 1.5, 2.5)
        Assert.InRange(feld("Oberboden abtragen").Item2, 34.5, 35.5)
        Assert.InRange(feld("Seite").Item2, 159.5, 160.5)
        Assert.True(feld("Seite").Item3 > 250)
        ' Each record stands below the one before, under its long text (6 mm below its short text).
        Assert.True(feld("Oberboden abtragen").Item3 > 9)
        Assert.True(feld("Baugrube ausheben").Item3 > feld("Oberboden abtragen").Item3 + 9)
        Assert.True(feld("Mauerwerk KS 24 cm").Item3 > feld("Baugrube ausheben").Item3 + 9)
        ' The long texts, pictures of their text's pages, show their text from its first letter on,
        ' a capital in each of the three: the empty line set in 1 pt above the text (the space below
        ' the header) made it 1 pt as well.
        Dim hoehen As New List(Of Integer)
        For Each bild As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(Path.Combine(ordner, "ergebnis.htm")), "base64,([^""]+)")
            Using b As New System.Drawing.Bitmap(New MemoryStream(Convert.FromBase64String(bild.Groups(1).Value)))
                Dim dunkel = Function(x As Integer, y As Integer) b.GetPixel(x, y).A > 0 AndAlso b.GetPixel(x, y).GetBrightness() < 0.5
                Dim spalte = Function(x As Integer) Enumerable.Range(0, b.Height).Where(Function(y) dunkel(x, y)).ToList()
                ' The first letter: the columns from the first one with ink to the next one without.
                Dim x0 As Integer = Enumerable.Range(0, b.Width).First(Function(x) spalte(x).Count > 0)
                Dim zeilen = Enumerable.Range(x0, b.Width - x0).TakeWhile(Function(x) spalte(x).Count > 0).SelectMany(spalte).ToList()
                hoehen.Add(zeilen.Max() - zeilen.Min() + 1)
            End Using
        Next
        ' A capital of 10 pt covers 10 rows, a small letter 7 (a blank picture has no ink at all).
        Assert.Equal(3, hoehen.Count)
        Assert.All(hoehen, Sub(hoehe) Assert.InRange(hoehe, 9, 12))
    End Sub

    <Fact>
    Public Sub AListOfSeveralPagesGoesOnOnTheNextPageUnderHeaderAndAboveFooter()
        Lauf("", auftrag & ";V;N")
        ' The job's three positions copied four times over: 48 positions.
        Dim felder As String = "HIER1NR, HIER1TITEL, HIER1BEZ, LFDNRSTR, KURZTEXT, LANGTEXT, MENGE, EINHEIT"
        Using db As New OleDbStandIn.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & auftrag)
            db.Open()
            For i = 1 To 4
                Using befehl As New OleDbStandIn.OleDbCommand("INSERT INTO LV (" & felder & ") SELECT " & felder & " FROM LV ORDER BY ID", db)
                    befehl.ExecuteNonQuery()
                End Using
            Next
        End Using
        Lauf("Vorschau", auftrag & ";V;N", auftragSchreiben:=False)
        Dim seiten = Seitenfelder(Path.Combine(ordner, "ergebnis.htm"))
        Dim kurztexte = {"Oberboden abtragen", "Baugrube ausheben", "Mauerwerk KS 24 cm"}
        Assert.True(seiten.Count >= 2)
        For Each seite In seiten
            Assert.Contains(seite, Function(f) f.Item1 = "Leistungsverzeichnis")
            Assert.Contains(seite, Function(f) f.Item1 = "Seite")
            Assert.Contains(seite, Function(f) kurztexte.Contains(f.Item1))
        Next
        Assert.Equal(48, seiten.Sum(Function(s) s.Where(Function(f) kurztexte.Contains(f.Item1)).Count()))
    End Sub

    <Fact>
    Public Sub PageRangeDialogComesUnlessTheIniOrAnAnchorPageSkipsIt()
        Setzen("Vorschau_Ohne_Dialog", "0")
        Dim mitDialog = Lauf("", auftrag & ";V;N")
        Assert.Contains(mitDialog, Function(z) z.StartsWith("Dialog") AndAlso z.Contains("&from:"))
        ' An anchor page opens the preview at the anchor (the running number 3) without the dialog.
        Dim anker = Lauf("", auftrag & ";V;N;3")
        Assert.DoesNotContain(anker, Function(z) z.StartsWith("Dialog"))
        Assert.Equal("9999", Lesen("BISSEITE"))
    End Sub

    <Fact>
    Public Sub PrintGoesToThePrinterOfThisMachine()
        Dim ausgabe As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim vorher As Integer = If(Directory.Exists(ausgabe), Directory.GetFiles(ausgabe).Length, 0)
        Dim ergebnis = Lauf("Drucken", auftrag & ";V;N")
        Assert.Contains(ergebnis, Function(z) z.StartsWith("Dialog") AndAlso z.Contains("Number of &copies"))
        ' cups-pdf writes the printed file a moment after the job.
        Dim bis As Date = Date.Now.AddSeconds(30)
        While (Not Directory.Exists(ausgabe) OrElse Directory.GetFiles(ausgabe).Length = vorher) AndAlso Date.Now < bis
            Threading.Thread.Sleep(500)
        End While
        Assert.True(Directory.GetFiles(ausgabe).Length > vorher)
    End Sub

    <Fact>
    Public Sub ExportsWritePdfRtfAndHtmlAndOpenThemAsTheOptionsSay()
        Setzen("STARTACROBAT", "-1")
        Setzen("STARTRTF", "0")
        Setzen("STARTXLS", "-1")
        Lauf("PDF", auftrag & ";V;N")
        ' The job's PDF name is auftrag.PDF, from which the RTF and HTML names follow.
        Dim pdf As String = Path.Combine(ordner, "auftrag.PDF")
        Assert.StartsWith("%PDF", File.ReadAllText(pdf))
        Lauf("RTF", auftrag & ";V;N", auftragSchreiben:=False)
        Assert.StartsWith("{\rtf", File.ReadAllText(Path.Combine(ordner, "auftrag.RTF")))
        Lauf("HTML", auftrag & ";V;N", auftragSchreiben:=False)
        Assert.Contains("Leistungsverzeichnis", Klartext(Path.Combine(ordner, "auftrag.HTM")))
        Assert.Equal({pdf, Path.Combine(ordner, "auftrag.HTM")}, File.ReadAllLines(geoeffnet))
    End Sub

    <Fact>
    Public Sub MarginsAreCutTo35MmAndKeptForTheNextPrint()
        Dim ergebnis = Lauf("Rand", auftrag & ";V;N")
        Assert.Contains(ergebnis, Function(z) z.Contains("Max. Eingabe = 35mm"))
        Assert.Contains(ergebnis, Function(z) z.Contains("Einstellung Ränder ab nächstem Druck aktiv!"))
        Assert.Equal("35", Lesen("BOTTOMMARGIN_NEW"))
        Assert.Equal("12", Lesen("TOPMARGIN_NEW"))
        ' The next start offers the kept margins.
        Dim naechster = Lauf("Rand", auftrag & ";V;N", auftragSchreiben:=False)
        Assert.Contains(naechster, Function(z) z.StartsWith("Dialog frmURand: 12 | ") AndAlso z.Contains("| 35 |"))
    End Sub

    <Fact>
    Public Sub ZoomAndViewButtonsFollowThePaneOnceItIsNoLongerBusy()
        Dim ergebnis = Lauf("Ansicht", auftrag & ";V;N")
        Assert.Contains("Gesperrt: ", ergebnis)
    End Sub

    <Fact>
    Public Sub AnUpdateOfThePreviewThatFailsLeavesThePagesShownAndTheRibbonFollowingThePane()
        ' Long texts at full height: the shortened ones of the ini's default make every update a
        ' restart of the program.
        Setzen("Langtext_verkleinern", "0")
        Dim ergebnis = Lauf("Aktualisieren", auftrag & ";V;N")
        Assert.Contains("Nach der Aktualisierung: Vorschau True, Fortschritt False, Zoom 150%", ergebnis)
    End Sub

    <Fact>
    Public Sub OptionTogglesAreKeptInTheIni()
        Lauf("Optionen", auftrag & ";V;N")
        Assert.Equal("0", Lesen("Vorschau_Ohne_Dialog"))
        Assert.Equal("-1", Lesen("STARTACROBAT"))
        Assert.Equal("-1", Lesen("STARTRTF"))
        Assert.Equal("-1", Lesen("STARTXLS"))
        Assert.Equal("0", Lesen("Langtext_verkleinern"))
        ' The next start shows the kept options, so toggling them again turns them off.
        Setzen("Vorschau_Ohne_Dialog", "-1")
        Lauf("Optionen", auftrag & ";V;N", auftragSchreiben:=False)
        Assert.Equal("0", Lesen("STARTACROBAT"))
        Assert.Equal("0", Lesen("STARTRTF"))
        Assert.Equal("0", Lesen("STARTXLS"))
        Assert.Equal("-1", Lesen("Langtext_verkleinern"))
    End Sub

    <Fact>
    Public Sub AMissingJobFileEndsTheProgramAfterItsMessage()
        Dim ergebnis = Lauf("", "PRG:" & Path.Combine(ordner, "fehlt.bp3db") & ";V;N", auftragSchreiben:=False)
        Assert.Contains(ergebnis, Function(z) z.Contains("Datei nicht gefunden: " & Path.Combine(ordner, "fehlt.bp3db")))
        Assert.DoesNotContain(ergebnis, Function(z) z.StartsWith("Seiten"))
    End Sub

    <Fact>
    Public Sub ACrashRestartsTheProgramWithC()
        Lauf("Absturz", auftrag & ";V;N")
        ' The restarted program is the one in the program folder, with the job's line and ";C".
        Dim neu As Process = Nothing
        Dim bis As Date = Date.Now.AddSeconds(30)
        While neu Is Nothing AndAlso Date.Now < bis
            neu = Gestartet(auftrag & ";V;N;0;C")
            Threading.Thread.Sleep(200)
        End While
        Assert.NotNull(neu)
        neu.Kill()
        neu.WaitForExit()
    End Sub

    <Fact>
    Public Sub ACrashWhileARestartLoadsEndsTheProgram()
        Dim ergebnis = Lauf("AbsturzBeimLaden", auftrag & ";V;N;0;C")
        Assert.Contains(ergebnis, Function(z) z.Contains("Absturz beim Laden"))
        Assert.Null(Gestartet(auftrag & ";V;N;0;C"))
    End Sub

    ''' <summary>The process of Druck.Net.exe that was started with this parameter line, if any.</summary>
    Private Function Gestartet(parameter As String) As Process
        For Each eintrag In Directory.GetDirectories("/proc").Where(Function(d) Char.IsDigit(Path.GetFileName(d)(0)))
            Try
                Dim zeile As String = File.ReadAllText(Path.Combine(eintrag, "cmdline")).Replace(ChrW(0), " ")
                If zeile.Contains("Druck.Net.exe") AndAlso zeile.Contains(parameter) Then Return Process.GetProcessById(CInt(Path.GetFileName(eintrag)))
            Catch ex As IOException
            End Try
        Next
        Return Nothing
    End Function

    <Theory>
    <InlineData("a.bp3db", "A.BP3DB", "V", "N")>
    <InlineData("a.bp3db;Vorschau", "A.BP3DB", "V", "N")>
    <InlineData("a.bp3db;D;F;12;C", "a.bp3db", "D", "F")>
    Public Sub ParameterLineGivesFileModeAndFlag(zeile As String, datei As String, modus As String, flag As String)
        Dim druck As New Global.Druck.NET.cRosaTool_bas
        druck.GetPrintParameter(zeile)
        Assert.Equal(datei, zeile)
        Assert.Equal(datei, Global.Druck.NET.global_druck.sPrevPrintParm1)
        Assert.Equal(modus, druck.sPrevPrintParm2)
        Assert.Equal(flag, druck.sPrevPrintParm3)
    End Sub

    <Fact>
    Public Sub TheProgressMeterShowsTheTextsItIsGivenWithItsStep()
        Dim meter As New Global.Druck.NET.clsAllgMeter
        meter.AllgMeterStart("Drucken QUALEVIA AVA", "Daten werden aufbereitet!", 0, 100, True, 1)
        Try
            Assert.True(meter.AllgMeterUpdateMitLabel(5, "Listen drucken...", "Seite: 2"))
            Assert.Equal("Listen drucken...", meter.AllgMeter.lblAMText.Text)
            Assert.Equal("Seite: 2", meter.AllgMeter.Text)
            Assert.Equal(5, meter.Percentage())
        Finally
            meter.AllgMeterEnd()
        End Try
    End Sub

    <Fact>
    Public Sub FormatAGroupsTheFirstFourDigitsSinglyAndTheRestInPairs()
        Assert.Equal("1.2.3.4.56.7", Global.Druck.NET.global_druck.UnserFormat("1234567", "@A"))
    End Sub
End Class
