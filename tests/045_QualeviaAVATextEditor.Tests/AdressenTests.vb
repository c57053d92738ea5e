Imports Qualevia.AVA.TextEditor
Imports Qualevia.Allgemein.DB
Imports TXTextControl
Imports Xunit

''' <summary>Addresses from the address manager, serial letters and their print.</summary>
Public Class AdressenTests

    Private Shared Function Adressen() As String
        ' The two rows are added to the address database below the ADRESSEN folder. The replies
        ' "1" and "2" used by the tests pick them in this order, Müller first.
        Dim database As String = WinPfad("ADRESSEN") & "ADRESSEN.BP3DB"
        BPDBEngine.SetUpNonSELECT(database, "INSERT INTO ADR (Bezeichnung,Name1,Strasse,PLZ,Ort) VALUES ('Firma','Müller Bau GmbH','Hauptstraße 1','80331','München')")
        BPDBEngine.SetUpNonSELECT(database, "INSERT INTO ADR (Bezeichnung,Name1,Strasse,PLZ,Ort) VALUES ('Büro','Architekturbüro Weber','Am Markt 3','86150','Augsburg')")
        Return database
    End Function

    Private Shared Function Editor(host As Gastgeber, text As String) As FormTextEditor
        Dim e As New ClassTextEditor With {.ReceiverName = host.Name, .LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() e.Open(Datei("brief.txt", text, StreamType.PlainText))))
        Formular().TextControl.Select(0, 0)
        Return Formular()
    End Function

    <Fact>
    Public Sub The_running_address_manager_is_asked_and_its_address_inserted()
        NeueUmgebung()
        ' The host answers in place of a running address manager, replying with address id 1.
        Dim host As New Gastgeber With {.AdressAntwort = "1"}
        Dim f As FormTextEditor = Editor(host, "")
        Adressen()
        Klick(f, f.RibbonAddress)
        Assert.Equal(String.Join(Chr(158), {f.Document.GUID, "0", New cBaseADR().FullDatabaseName, "", "", "BPTEXTEDITOR"}), host.StartArgumente)
        ' The inserted address runs Bezeichnung, Name1, an empty line, Strasse, then PLZ and Ort
        ' together on one line.
        Assert.Equal("Firma|Müller Bau GmbH||Hauptstraße 1|80331 München|", f.TextControl.Text.Replace(vbLf, "|").TrimEnd())
    End Sub

    ''' <summary>
    ''' The user's choice in the address manager's list (see DoppelklickInDerListe), made again while the
    ''' list may still be loading; the editor takes messages until its text holds the text given.
    ''' </summary>
    Private Shared Function Gewaehlt(f As FormTextEditor, text As String, row As Integer, Optional firstRow As Integer = -1) As String
        ' The double-click is repeated for up to 60 seconds. After each one the editor gets 5
        ' seconds to take the reply, and DoEvents lets it handle messages while the test waits on
        ' its thread.
        Dim until As Date = Now.AddSeconds(60)
        Do
            DoppelklickInDerListe("BPTEXTEDITOR", row, firstRow)
            Dim wait As Date = Now.AddSeconds(5)
            While Not f.TextControl.Text.Contains(text) AndAlso Now < wait
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            End While
        Loop Until f.TextControl.Text.Contains(text) OrElse Now > until
        Return f.TextControl.Text.Replace(vbLf, "|").TrimEnd()
    End Function

    ''' <summary>
    ''' The installation's address manager (the program beside the tests, in the folder below PROGRAMM
    ''' where the editor looks for it) is started for the document; the address chosen there is
    ''' inserted, and a serial letter gets the two addresses chosen there.
    ''' </summary>
    <Fact>
    Public Sub Without_a_running_address_manager_its_program_is_started()
        NeueUmgebung()
        Dim programm As String = IO.Path.GetDirectoryName(FunktionenNET.GetEXEmitPfad("AdressManager.exe"))
        ' A symbolic link makes the folder where the editor looks for AdressManager.exe point at
        ' the test output directory, so the program there is the one that starts.
        Process.Start("ln", "-s """ & AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & """ """ & programm & """").WaitForExit()
        Dim host As New Gastgeber
        Dim f As FormTextEditor = Editor(host, "")
        ' This test's address database (the default one keeps the folder of the first test's ini).
        f.Document.AdressDB = Adressen()
        Dim beenden As Action =
            Sub()
                For Each manager As Process In Process.GetProcesses()
                    ' The manager is recognised by the document GUID in its command line, which is
                    ' the first start argument.
                    If IO.File.Exists("/proc/" & manager.Id & "/cmdline") AndAlso IO.File.ReadAllText("/proc/" & manager.Id & "/cmdline").Contains(f.Document.GUID) Then
                        manager.Kill()
                        manager.WaitForExit()
                    End If
                Next
            End Sub
        Try
            Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonAddress)))
            ' Row 1 is the second address, Weber.
            Assert.Equal("Büro|Architekturbüro Weber||Am Markt 3|86150 Augsburg|", Gewaehlt(f, "Weber", 1))
            ' The manager is ended so that the serial letter below starts a new one.
            beenden()

            f.TextControl.Text = ""
            f.Document.TextFelder.CreateDataField("Name1")
            Klick(f, f.RibbonStartAdress)
            ' Clicking row 0 and then shift-double-clicking row 1 selects both addresses, and the
            ' letter shows the first one.
            Assert.Equal("Müller Bau GmbH", Gewaehlt(f, "Müller", 1, firstRow:=0))
            Klick(f, f.RibbonNextDS)
            Assert.Equal("Architekturbüro Weber", f.TextControl.Text.TrimEnd())
        Finally
            ' Running this again in Finally leaves no manager behind when an assertion fails.
            beenden()
        End Try
    End Sub

    <Theory>
    <InlineData("12,15", "12")>
    <InlineData("", "0")>
    Public Sub The_address_manager_gets_the_first_address_only(ids As String, first As String)
        ' Only the first id is passed on. "12,15" gives "12", and an empty list gives "0". The
        ' Replace keeps the comma in the case with two ids.
        Assert.Equal("G" & Chr(158) & first & Chr(158) & "db" & Chr(158) & Chr(158) & Chr(158) & "T", ClassAdressStarter.CreateParams("G", ids.Replace(",", If(ids.Length > 2, ",", Chr(158))), "db", "T"))
    End Sub

    <Fact>
    Public Sub A_serial_letter_shows_each_address_of_the_reply()
        NeueUmgebung()
        ' The reply carries two ids separated by Chr(158), so the serial letter has two records.
        Dim host As New Gastgeber With {.AdressAntwort = "1" & Chr(158) & "2"}
        Dim f As FormTextEditor = Editor(host, "")
        Adressen()
        f.Document.TextFelder.CreateDataField("Name1")
        f.Document.TextFelder.CreateDataField("Ort")
        Klick(f, f.RibbonStartAdress)
        Assert.True(f.RibbonSerienbriefVorschau.Pressed)
        Assert.Equal("Müller Bau GmbH München", f.TextControl.Text.TrimEnd())
        Klick(f, f.RibbonNextDS)
        Assert.Equal("Architekturbüro Weber Augsburg", f.TextControl.Text.TrimEnd())
        ' At the last record, moving on is disabled.
        Assert.False(f.RibbonNextDS.Enabled)
        ' Releasing the preview brings back the field placeholders.
        f.RibbonSerienbriefVorschau.Pressed = False
        Klick(f, f.RibbonSerienbriefVorschau)
        Assert.Equal("[Name1] [Ort]", f.TextControl.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub A_serial_letter_is_printed_once_for_each_address()
        NeueUmgebung()
        Dim host As New Gastgeber With {.AdressAntwort = "1" & Chr(158) & "2"}
        Dim f As FormTextEditor = Editor(host, "")
        Adressen()
        f.Document.TextFelder.CreateDataField("Name1")
        Dim printed As New List(Of String)
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonPrintSerienbrief),
            Sub(dialog)
                ' Mono's print dialog; its document prints into a preview here, page by page.
                Dim owner = CType(dialog.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog), PrintDialog)
                ' The preview controller keeps the pages away from a printer. Each PrintPage
                ' records the text merged for that page.
                owner.Document.PrintController = New Printing.PreviewPrintController()
                AddHandler owner.Document.PrintPage, Sub() printed.Add(f.TextControl.Text.TrimEnd())
                dialog.DialogResult = DialogResult.OK
            End Sub))
        Assert.Equal({"Müller Bau GmbH", "Architekturbüro Weber"}, printed)
        ' After printing, the document returns to its fields and the preview is switched off.
        Assert.Equal("[Name1]", f.TextControl.Text.TrimEnd())
        Assert.False(f.RibbonSerienbriefVorschau.Pressed)
    End Sub
End Class
