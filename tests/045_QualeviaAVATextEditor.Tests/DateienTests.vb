Imports System.IO
Imports Qualevia.AVA.TextEditor
Imports TXTextControl
Imports Xunit

''' <summary>Open, new documents from the template, save and close, as the host drives them.</summary>
Public Class DateienTests

    ''' <summary>
    ''' Each row pairs a LoadFileFormat number with the extension and the TX stream type that Datei
    ''' writes the file in. For example, 12 goes with brief.docx written as WordprocessingML. The
    ''' same words must come back whichever pairing is used.
    ''' </summary>
    <Theory>
    <InlineData(1, "brief.txt", StreamType.PlainText)>
    <InlineData(4, "brief.htm", StreamType.HTMLFormat)>
    <InlineData(5, "brief.rtf", StreamType.RichTextFormat)>
    <InlineData(12, "brief.docx", StreamType.WordprocessingML)>
    Public Sub Open_reads_the_file_in_the_format_of_LoadFileFormat(loadFileFormat As Integer, name As String, format As StreamType)
        ' NeueUmgebung disposes the forms left by earlier tests and points ALDETRA_INI_DIR at a
        ' fresh ini, so Formular() below can only find this test's window.
        NeueUmgebung()
        Dim file As String = Datei(name, "Sehr geehrte Damen und Herren", format)
        Dim editor As New ClassTextEditor With {.LoadFileFormat = loadFileFormat}
        ' MitAntworten closes any box that opens without a queued answer and returns its text. An
        ' empty list therefore means that opening showed no message at all.
        Assert.Empty(MitAntworten(Sub() editor.Open(file)))
        ' TrimEnd drops whatever trailing break the loaded format leaves, so only the words are
        ' compared.
        Assert.Equal("Sehr geehrte Damen und Herren", Formular().TextControl.Text.TrimEnd())
        ' A file that has just been loaded counts as unchanged.
        Assert.False(editor.Dirty)
    End Sub

    ''' <summary>
    ''' Letters (TEXTE, data fields on) use Vorlage_Brief.docx, while AVA texts use Vorlage_AVA plus
    ''' their PosTextArt number: kind 3 gives Vorlage_AVA3.docx. All of them sit in the TEXTE
    ''' folder.
    ''' </summary>
    <Theory>
    <InlineData("TEXTE", True, 0, "Vorlage_Brief.docx")>
    <InlineData("AVA", False, 1, "Vorlage_AVA1.docx")>
    <InlineData("AVA", False, 3, "Vorlage_AVA3.docx")>
    Public Sub A_new_document_starts_from_the_template_of_its_kind(appName As String, dataFields As Boolean, posTextArt As Integer, template As String)
        NeueUmgebung()
        Dim first As New ClassTextEditor With {.AppName = appName, .NotDisableDataFieldSettings = dataFields, .PosTextArt = posTextArt}
        Assert.Empty(MitAntworten(Sub() first.InitNewDoc()))
        ' The first new document writes the missing template; the next one starts from its text.
        Assert.True(IO.File.Exists(WinPfad("TEXTE") & template))
        ' Overwriting the template that was just written with known text lets the second start
        ' show that the file itself is read, not a built-in default.
        Datei(template, "Briefkopf", StreamType.WordprocessingML, WinPfad("TEXTE"))
        Dim second As New ClassTextEditor With {.AppName = appName, .NotDisableDataFieldSettings = dataFields, .PosTextArt = posTextArt}
        Assert.Empty(MitAntworten(Sub() second.InitNewDoc()))
        Assert.Equal("Briefkopf", Formular().TextControl.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub Save_writes_under_SpeicherUnter_and_tells_the_host()
        NeueUmgebung()
        Dim host As New Gastgeber
        Dim file As String = Datei("alt.rtf", "Text", StreamType.RichTextFormat)
        Dim target As String = Path.Combine(Path.GetDirectoryName(file), "neu.rtf")
        ' FileName and SpeicherUnter differ, so the save must go to target while the opened file
        ' keeps its old text.
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name, .LoadFileFormat = 5, .SaveFileFormat = 5, .FileName = file, .SpeicherUnter = target}
        Assert.Empty(MitAntworten(Sub() editor.Open()))
        ' Setting Text on the control is the edit that the save must pick up.
        Formular().TextControl.Text = "Neuer Text"
        ' Klick hands the event straight to HandleRibbonEvents, as a real ribbon click would.
        Klick(Formular(), Formular().RibbonMenuSave)
        Assert.Contains("Neuer Text", IO.File.ReadAllText(target))
        Assert.DoesNotContain("Neuer Text", IO.File.ReadAllText(file))
        ' The tag reaches the host only because ReceiverName carries its name, and exactly one tag
        ' is sent.
        Assert.Equal({"SAVED"}, host.Tags)
        ' The save clears Dirty, but Changed stays set, so the two flags differ after a save.
        Assert.False(editor.Dirty)
        Assert.True(editor.Changed)
    End Sub

    <Fact>
    Public Sub Save_as_writes_the_format_chosen_and_tells_the_host()
        ' The folder returned by NeueUmgebung is where the save dialog is told to write.
        Dim folder As String = NeueUmgebung()
        Dim host As New Gastgeber
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name}
        Dim target As String = Path.Combine(folder, "brief.txt")
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("brief.rtf", "Ein Brief", StreamType.RichTextFormat))))
        ' The only answer goes to the save dialog. SpeichernUnter picks file type 5, which is
        ' combo index 4 because types are counted from 1, then types target and presses Save.
        Assert.Empty(MitAntworten(Sub() Klick(Formular(), Formular().RibbonMenuSaveAsFormat),
            Sub(dialog) SpeichernUnter(dialog, target, 5)))
        ' The exact comparison shows that the file holds plain words and no RTF markup, so the
        ' format picked in the dialog is used, not the one the file was opened in.
        Assert.Equal("Ein Brief", IO.File.ReadAllText(target).TrimEnd())
        ' After Save As the editor goes on working under the new path.
        Assert.Equal(target, editor.FileName)
        ' Save As reports SAVEDUNDER, a tag distinct from the SAVED of a plain save.
        Assert.Equal({"SAVEDUNDER"}, host.Tags)
    End Sub

    <Theory>
    <InlineData(False, "SAVEDIALOG")>
    <InlineData(True, "SAVEDIALOG")>
    Public Sub Save_into_Texte_leaves_the_name_of_a_letter_to_the_host(isNew As Boolean, tag As String)
        Dim folder As String = NeueUmgebung()
        Dim host As New Gastgeber
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name, .AppName = "TEXTE", .FileName = Path.Combine(folder, "brief.rtf")}
        If isNew Then
            Assert.Empty(MitAntworten(Sub() editor.InitNewDoc()))
        Else
            Assert.Empty(MitAntworten(Sub() editor.Open(Datei("brief.rtf", "Ein Brief", StreamType.RichTextFormat))))
        End If
        ' The click is not wrapped in MitAntworten, so it is expected to open no dialog of its
        ' own.
        Klick(Formular(), Formular().RibbonMenuSaveTexte)
        Assert.Equal({tag}, host.Tags)
    End Sub

    <Fact>
    Public Sub Take_and_exit_saves_and_closes()
        NeueUmgebung()
        Dim host As New Gastgeber
        Dim file As String = Datei("pos.rtf", "Position", StreamType.RichTextFormat)
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name, .FileName = file, .LoadFileFormat = 5, .SaveFileFormat = 5}
        Assert.Empty(MitAntworten(Sub() editor.Open()))
        Formular().TextControl.Text = "Geänderte Position"
        ' Take-and-exit opens no question, even though the text was changed.
        Assert.Empty(MitAntworten(Sub() Klick(Formular(), Formular().RibbonButtonTakeExit)))
        ' The tags arrive in this order: the save is reported before the close.
        Assert.Equal({"SAVED", "CLOSED"}, host.Tags)
        ' The editor ends hidden once it has closed.
        Assert.True(editor.Hidden)
        Assert.Contains("Position", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub Alignment_and_an_image_are_kept_through_save_and_reopen()
        NeueUmgebung()
        ' The three lines sit at these character positions: Links at 0–4, a break at 5, Mitte at
        ' 6–10, a break at 11, Rechts at 12–17.
        Dim file As String = Datei("brief.rtf", "Links" & vbLf & "Mitte" & vbLf & "Rechts", StreamType.RichTextFormat)
        Dim png As String = Path.Combine(Path.GetDirectoryName(file), "bild.png")
        ' A 40×30 magenta picture, so a point 20,15 from the image's character lands in its
        ' middle.
        Using bmp As New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Magenta)
            End Using
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        Dim editor As New ClassTextEditor With {.FileName = file, .LoadFileFormat = 5, .SaveFileFormat = 5}
        Assert.Empty(MitAntworten(Sub() editor.Open()))
        Dim f As FormTextEditor = Formular()
        ' Position 8 lies inside Mitte, so centring acts on that paragraph only.
        f.TextControl.Select(8, 0)
        Klick(f, f.RibbonAlignCenter)
        ' Position 14 lies inside Rechts.
        f.TextControl.Select(14, 0)
        Klick(f, f.RibbonAlignRight)
        f.TextControl.Select(0, 0)
        Assert.Empty(MitAntworten(Sub() f.InsertImage(png)))
        Klick(f, f.RibbonMenuSave)
        ' \pict is the RTF control word for an embedded picture, so finding it shows that the
        ' image was written into the file.
        Assert.Contains("\pict", IO.File.ReadAllText(file))

        ' A second editor reopens the saved file, and Formular() then returns the newest editor
        ' window, because it takes Last().
        Assert.Empty(MitAntworten(Sub() Call New ClassTextEditor With {.LoadFileFormat = 5}.Open(file)))
        f = Formular()
        Assert.Equal("Links" & vbLf & "Mitte" & vbLf & "Rechts", f.TextControl.Text.TrimEnd())
        Assert.Equal(1, f.TextControl.Images.Count)
        ' The picture must still be drawn on screen after reloading, sampled at its middle.
        Assert.Equal(Color.Magenta.ToArgb(), AmBildschirm(f.TextControl, 0, New Point(20, 15)).ToArgb())
        f.TextControl.Select(0, 0)
        ' Links stays left-aligned, which shows that the alignment was kept per paragraph and not
        ' for the whole document.
        Assert.False(f.TextControl.InputFormat.Centered)
        f.TextControl.Select(8, 0)
        Assert.True(f.TextControl.InputFormat.Centered)
        f.TextControl.Select(14, 0)
        Assert.True(f.TextControl.InputFormat.RightAligned)
    End Sub

    ''' <summary>Closing by the user asks about unsaved changes: Yes saves, No drops them, Cancel stays.</summary>
    <Theory>
    <InlineData(DialogResult.Yes, "SAVED,CLOSED", True)>
    <InlineData(DialogResult.No, "CLOSED", True)>
    <InlineData(DialogResult.Cancel, "", False)>
    Public Sub Closing_with_unsaved_changes_asks_first(answer As DialogResult, tags As String, closed As Boolean)
        NeueUmgebung()
        Dim host As New Gastgeber
        Dim file As String = Datei("pos.rtf", "Position", StreamType.RichTextFormat)
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name, .FileName = file, .LoadFileFormat = 5, .SaveFileFormat = 5}
        Assert.Empty(MitAntworten(Sub() editor.Open()))
        Formular().TextControl.Text = "Neu"
        Dim question As String = Nothing
        ' The answer reads the box's text through Meldung before setting DialogResult, which
        ' closes the box with that choice.
        Assert.Empty(MitAntworten(Sub() Klick(Formular(), Formular().RibbonExit),
            Sub(box)
                question = Meldung(box)
                box.DialogResult = answer
            End Sub))
        ' The question names the full path of the file.
        Assert.Equal("Save changes to " & file & "?", question)
        ' The tags are joined with commas, so Cancel expects an empty string: no tag at all.
        Assert.Equal(tags, String.Join(",", host.Tags))
        ' The window is hidden only when the user did not cancel.
        Assert.Equal(closed, editor.Hidden)
        ' The old text Position does not contain Neu, so Neu is in the file only if Yes saved it.
        Assert.Equal(answer = DialogResult.Yes, IO.File.ReadAllText(file).Contains("Neu"))
    End Sub

    <Fact>
    Public Sub A_new_letter_saved_on_closing_is_left_to_the_host_to_name_and_only_hidden()
        Dim folder As String = NeueUmgebung()
        Dim host As New Gastgeber
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name, .AppName = "TEXTE", .FileName = Path.Combine(folder, "brief.rtf")}
        Assert.Empty(MitAntworten(Sub() editor.InitNewDoc()))
        Formular().TextControl.Text = "Neuer Brief"
        ' Antwort(Yes) answers the question about unsaved changes.
        Assert.Empty(MitAntworten(Sub() Klick(Formular(), Formular().RibbonExit), Antwort(DialogResult.Yes)))
        ' A new letter sends only SAVEDIALOG_EXIT, not SAVED and CLOSED, so the host can name it.
        Assert.Equal({"SAVEDIALOG_EXIT"}, host.Tags)
        Assert.True(editor.Hidden)
        ' The text is still written to editor.FileName before the host names it.
        Assert.Contains("Neuer Brief", IO.File.ReadAllText(editor.FileName))
        ' A later Close by the host then completes the exit with CLOSED.
        Assert.Empty(MitAntworten(Sub() editor.Close()))
        Assert.Equal({"SAVEDIALOG_EXIT", "CLOSED"}, host.Tags)
    End Sub

    <Fact>
    Public Sub Closing_without_changes_and_closing_by_the_host_ask_nothing()
        NeueUmgebung()
        Dim host As New Gastgeber
        Dim editor As New ClassTextEditor With {.ReceiverName = host.Name}
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("a.rtf", "A", StreamType.RichTextFormat))))
        ' With nothing changed, no box opens and the host gets only CLOSED.
        Assert.Empty(MitAntworten(Sub() Klick(Formular(), Formular().RibbonExit)))
        Assert.Equal({"CLOSED"}, host.Tags)
        ' The same editor object is opened again after it was closed.
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("b.rtf", "B", StreamType.RichTextFormat))))
        Formular().TextControl.Text = "Geändert"
        ' A close by the host asks nothing and sends CLOSED, even though there are unsaved edits.
        Assert.Empty(MitAntworten(Sub() editor.Close()))
        Assert.Equal({"CLOSED", "CLOSED"}, host.Tags)
        Assert.True(editor.Hidden)
    End Sub

    <Fact>
    Public Sub The_dictionary_loader_may_end_after_the_editor_closed()
        NeueUmgebung()
        Dim editor As New ClassTextEditor With {.LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("a.txt", "A", StreamType.PlainText))))
        Dim f As FormTextEditor = Formular()
        Assert.Empty(MitAntworten(Sub() editor.Close()))
        ' The spell checker's loader thread, still at work when the editor was closed.
        Dim loader = GetType(FormTextEditor).GetMethod("HandleDictionaryNewThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim failure As Exception = Nothing
        ' An exception on another thread would not reach the test, so it is kept in failure, and
        ' Join waits for the thread before the check.
        Dim thread As New Threading.Thread(
            Sub()
                Try
                    loader.Invoke(f, Nothing)
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        thread.Start()
        thread.Join()
        Assert.Null(failure)
    End Sub

    <Fact>
    Public Sub INIT_from_the_host_takes_the_new_document_info()
        NeueUmgebung()
        Dim editor As New ClassTextEditor
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("a.rtf", "A", StreamType.RichTextFormat))))
        Dim info As New ClassDocumentInfo With {.FormCaption = "Position 01.0010", .AdressIds = "1"}
        Dim post As New bp_Runtime.bp_Post
        ' The request carries the editor's GUID as DB_Source, the info XML as the ID list and INIT
        ' as the tag, sent to the receiver AllgTextNetStarter.
        Assert.Empty(MitAntworten(Sub() post.PostSend(bp_Runtime.enumPOST_SenderType.Modul, "HOST", 0, bp_Runtime.enumPOST_ReceiverType.Modul, "AllgTextNetStarter", 0, bp_Runtime.enumPOST_MessageType.Request, 0, False, editor.GUID, info.GetXML(), "INIT", bp_Runtime.enumCLIP_StorageArea.Status, False, False)))
        ' Any trailing asterisks in the caption are ignored, so only the caption taken from
        ' FormCaption is compared.
        Assert.Equal("Position 01.0010", Formular().Text.TrimEnd("*"c))
        Assert.Equal("1", editor.AdressIds)
    End Sub
End Class

''' <summary>The window and the [HighEdit] settings, kept in the ini for the next start.</summary>
Public Class EinstellungenTests

    <Fact>
    Public Sub Window_position_zoom_and_control_characters_are_kept_for_the_next_start()
        NeueUmgebung()
        Dim first As New ClassTextEditor With {.LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() first.Open(Datei("a.txt", "A", StreamType.PlainText))))
        Dim f As FormTextEditor = Formular()
        ' The window is set to Normal first, so the Bounds that follow take effect.
        f.WindowState = FormWindowState.Normal
        f.Bounds = New Rectangle(40, 50, 900, 640)
        Klick(f, f.RibbonZoom150)
        ' Klick only delivers the click event and does not toggle the button, so Pressed is set by
        ' hand first.
        f.RibbonControlCharacters.Pressed = True
        Klick(f, f.RibbonControlCharacters)
        ' Exiting with no changes writes the settings to the ini.
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonExit)))
        ' The window entry only has to exist; its form is not checked.
        Assert.NotEqual("", Bechwin_Eintrag("NetTextEditor", "FRMMain", ""))
        Assert.Equal("150", Calletra_Eintrag("HighEdit", "Zoom", ""))
        ' On is stored as -1, which is CInt(True) in VB.
        Assert.Equal("-1", Calletra_Eintrag("HighEdit", "ControlChars", ""))

        Dim second As New ClassTextEditor With {.LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() second.Open(Datei("b.txt", "B", StreamType.PlainText))))
        f = Formular()
        ' Only the size is compared, not the position.
        Assert.Equal(New Size(900, 640), f.Size)
        Assert.Equal(150, f.TextControl.ZoomFactor)
        Assert.True(f.TextControl.ControlChars)
        Assert.True(f.RibbonZoom150.Pressed)
    End Sub
End Class
