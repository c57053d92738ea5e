Imports Qualevia.AVA.TextEditor
Imports TXTextControl
Imports Xunit

''' <summary>Editing and formatting through the ribbon.</summary>
Public Class BearbeitenTests

    ''' <summary>An editor open on a file with the text given, the caret at its start.</summary>
    Private Shared Function EditorMit(text As String) As FormTextEditor
        ' Each test starts from a fresh environment, so the clipboard contents and the styles of
        ' one test do not carry into the next.
        NeueUmgebung()
        Dim editor As New ClassTextEditor With {.LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("text.txt", text, StreamType.PlainText))))
        Return Formular()
    End Function

    Private Shared Sub Druecken(f As FormTextEditor, button As C1.Win.C1Ribbon.RibbonToggleButton)
        ' The toggle state the user's click would give is set first, then the click is made.
        button.Pressed = True
        Klick(f, button)
    End Sub

    <Fact>
    Public Sub Cut_copy_and_paste_also_as_plain_text()
        Dim f As FormTextEditor = EditorMit("Alpha Beta")
        f.TextControl.Select(0, 6)
        ' The selection "Alpha " includes its space, so "Beta" is left.
        Klick(f, f.RibbonCut)
        Assert.Equal("Beta", f.TextControl.Text.TrimEnd())
        f.TextControl.Select(4, 0)
        Klick(f, f.RibbonPaste)
        ' Only line ends are trimmed, so the pasted trailing space stays visible.
        Assert.Equal("BetaAlpha ", f.TextControl.Text.TrimEnd(ControlChars.Lf, ControlChars.Cr))
        f.TextControl.Select(0, 4)
        Druecken(f, f.RibbonBold)
        Klick(f, f.RibbonCopy)
        ' This places the caret after the last character, ahead of the closing line feed.
        f.TextControl.Select(f.TextControl.Text.TrimEnd(ControlChars.Lf).Length, 0)
        Klick(f, f.RibbonPasteAsText)
        Assert.Equal("BetaAlpha Beta", f.TextControl.Text.TrimEnd())
        ' The copy of "Beta" pasted as plain text, at positions 10 to 13, lost the bold, while the
        ' original keeps it.
        f.TextControl.Select(10, 4)
        Assert.False(f.TextControl.SelectionFont.Bold)
        f.TextControl.Select(0, 4)
        Assert.True(f.TextControl.SelectionFont.Bold)
    End Sub

    <Fact>
    Public Sub Replace_changes_every_occurrence()
        Dim f As FormTextEditor = EditorMit("Wand und Wand")
        ' The first input box takes the text searched for and the second takes its replacement.
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonReplace),
            Sub(box) Eingabe(box, "Wand"),
            Sub(box) Eingabe(box, "Decke")))
        Assert.Equal("Decke und Decke", f.TextControl.Text.TrimEnd())
    End Sub

    Private Shared Sub Eingabe(box As Form, text As String)
        ' The first text box and the button labelled OK are used.
        Alle(Of TextBox)(box)(0).Text = text
        Alle(Of Button)(box).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    <Fact>
    Public Sub Fonts_colours_and_alignment_apply_to_the_selection()
        Dim f As FormTextEditor = EditorMit("Erste Zeile")
        f.TextControl.Select(0, 5)
        Druecken(f, f.RibbonItalic)
        Druecken(f, f.RibbonUnderline)
        f.RibbonFontColor.Color = Color.Red
        Klick(f, f.RibbonFontColor)
        f.RibbonFontFace.Text = FontFamily.GenericMonospace.Name
        f.HandleRibbonEvents(f.C1Ribbon1, New C1.Win.C1Ribbon.RibbonEventArgs(f.RibbonFontFace, C1.Win.C1Ribbon.RibbonEventType.TextChanged))
        Klick(f, f.RibbonIncreaseFontSize)
        Klick(f, f.RibbonAlignCenter)
        Druecken(f, f.RibbonBullets)
        Klick(f, f.RibbonIncreaseIndent)
        Klick(f, f.RibbonLinespacing150)
        f.TextControl.Select(0, 5)
        Assert.True(f.TextControl.SelectionFont.Italic)
        Assert.True(f.TextControl.SelectionFont.Underline)
        Assert.Equal(Color.Red.ToArgb(), f.TextControl.SelectionColor.ToArgb())
        Assert.Equal(FontFamily.GenericMonospace.Name, f.TextControl.SelectionFont.Name)
        Assert.True(f.TextControl.InputFormat.Centered)
        ' The rest of the line, "Zeile", kept its former format.
        f.TextControl.Select(6, 5)
        Assert.False(f.TextControl.SelectionFont.Italic)
    End Sub

    <Fact>
    Public Sub A_cleared_or_non_numeric_font_size_changes_nothing()
        Dim f As FormTextEditor = EditorMit("Text")
        Dim size As Integer? = f.TextControl.InputFormat.FontSize
        For Each entry As String In {"", "x"}
            f.RibbonFontSize.Text = entry
            f.HandleRibbonEvents(f.C1Ribbon1, New C1.Win.C1Ribbon.RibbonEventArgs(f.RibbonFontSize, C1.Win.C1Ribbon.RibbonEventType.TextChanged))
        Next
        ' Neither an empty entry nor a non-numeric one changes the input size.
        Assert.Equal(size, f.TextControl.InputFormat.FontSize)
    End Sub

    <Theory>
    <InlineData(1, "hALLO wELT", "Hallo welt")>
    <InlineData(2, "Hallo Welt", "hallo welt")>
    <InlineData(3, "Hallo Welt", "HALLO WELT")>
    <InlineData(4, "hALLO wELT", "Hallo Welt")>
    <InlineData(5, "Hallo Welt", "hALLO wELT")>
    Public Sub Case_changes_rewrite_the_selected_letters(mode As Integer, text As String, expected As String)
        Dim f As FormTextEditor = EditorMit(text)
        f.TextControl.Select(0, text.Length)
        ' Modes 1 to 5 select the five case buttons in order. Mode 4, for example, capitalizes
        ' each word, turning "hALLO wELT" into "Hallo Welt".
        Klick(f, {f.RibbonSenctenceCase, f.RibbonLowerCase, f.RibbonUpperCase, f.RibbonCapitalizeCase, f.RibbonToggleCase}(mode - 1))
        Assert.Equal(expected, f.TextControl.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub Remove_line_ends_joins_the_lines_after_asking()
        Dim f As FormTextEditor = EditorMit("eins" & vbLf & "zwei" & vbLf & "drei")
        ' The question is answered with OK, and each line end becomes a space.
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonZeilenendeDelete), Antwort(DialogResult.OK)))
        Assert.Equal("eins zwei drei", f.TextControl.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub Undo_and_redo()
        Dim f As FormTextEditor = EditorMit("Text")
        f.TextControl.Select(4, 0)
        ' The inserted text is the single step that undo removes and redo restores.
        f.TextControl.SelectedText = " mehr"
        Klick(f, f.RibbonUndo)
        Assert.Equal("Text", f.TextControl.Text.TrimEnd())
        Klick(f, f.RibbonRedo)
        Assert.Equal("Text mehr", f.TextControl.Text.TrimEnd())
    End Sub
End Class

''' <summary>Formatting styles: export to the template, the gallery of the template's styles, import.</summary>
Public Class FormatvorlagenTests

    <Fact>
    Public Sub A_style_exported_to_the_template_is_offered_by_the_gallery_and_taken_back()
        NeueUmgebung()
        Dim editor As New ClassTextEditor With {.AppName = "TEXTE", .LoadFileFormat = 1}
        Assert.Empty(MitAntworten(Sub() editor.Open(Datei("brief.txt", "Überschrift", StreamType.PlainText))))
        Dim f As FormTextEditor = Formular()
        f.TextControl.ParagraphStyles.Add(New ParagraphStyle("Titel") With {.Bold = True, .FontSize = 360})
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonButtonExportStyles),
            Sub(dialog)
                Dim selection As FormStylesSelection = CType(dialog, FormStylesSelection)
                ' Only the new style Titel is checked for export.
                selection.ListView1.Items("Titel").Checked = True
                selection.DialogResult = DialogResult.OK
            End Sub))
        ' The export writes a template file into the TEXTE folder.
        Assert.True(IO.File.Exists(WinPfad("TEXTE") & "Vorlage_Brief.docx"))
        ' With Titel removed from the document, the gallery can only take the style back from the
        ' template.
        f.TextControl.ParagraphStyles.Remove("Titel")
        Dim item = f.RibbonGalleryStyles.Items.Cast(Of C1.Win.C1Ribbon.RibbonGalleryItem).Single(Function(i) i.Text = "Titel" AndAlso CStr(i.Tag) = "RibbonGalleryStyle_3")
        f.TextControl.Select(0, 11)
        Klick(f, item)
        Assert.Contains("Titel", f.TextControl.InputFormat.StyleNames)
        f.TextControl.Select(0, 11)
        Assert.True(f.TextControl.SelectionFont.Bold)
    End Sub
End Class
