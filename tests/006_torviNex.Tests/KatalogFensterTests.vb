Imports bpEleKatBase.bpEleKat
Imports torviNex
Imports Xunit

''' <summary>
''' The catalogue window from its start: browsing, filtering and searching, the detail view.
''' </summary>
Public Class KatalogFensterTests

    Public Sub New()
        TestSetup.SiradosCatalogue()
    End Sub

    <Fact>
    Public Sub TheWindowShowsTheStoredCatalogueAndWhatTheCallerAsksFor()
        ' The window reads InitialSelectedNummer when it loads, so Open sets it through its
        ' prepare callback before Show. The expected list holds every grid row, visible or not,
        ' starting with the hidden root's empty "number text".
        Using form As FormElementKatalog = TestSetup.Open(Sub(f) f.InitialSelectedNummer = "1012.100")
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            ' The root row is hidden; an element's children are loaded when it is opened.
            Assert.Equal({"", "Sirados Hochbau", "Mauerarbeiten", "1012.100 Innenwand Kalksandstein", "_DummyNode_", "Eigene"}, TestSetup.Rows(tree))
            ' RowOf finds the row by its Nummer cell, so the check does not depend on the row's
            ' position.
            Assert.True(tree.Rows(TestSetup.RowOf(tree, "1012.100")).Selected)
        End Using
        ' With a filter given at start, the headings are gone: the tree is a flat list of the
        ' matching elements below the hidden root, each followed by its own placeholder row.
        Using form As FormElementKatalog = TestSetup.Open(Sub(f) f.InitialFilter = 4)
            Assert.Equal({"", "1012.110 KS-Mauerwerk 17,5 cm", "_DummyNode_", "1012.120 Porenbeton 24 cm", "_DummyNode_"}, TestSetup.Rows(TestSetup.Tree(form)))
        End Using
    End Sub

    ''' <summary>The tree's rows that the user sees, as "number text".</summary>
    Private Function Shown(tree As EleTreeGrid) As String()
        ' Rows(tree) starts at grid row 1, so grid row i is list entry i - 1; row 0 is the header.
        ' IsVisible drops the hidden root, the placeholders and the children of closed elements.
        Return Enumerable.Range(1, tree.Rows.Count - 1).Where(Function(i) tree.Rows(i).IsVisible).Select(Function(i) TestSetup.Rows(tree)(i - 1)).ToArray()
    End Function

    ''' <summary>
    ''' An element's children are behind its placeholder row until it is opened; the placeholders
    ''' stay hidden, also in the part of the tree that a deletion fills anew.
    ''' </summary>
    <Fact>
    Public Sub ElementsShowTheirChildrenWhenOpenedAndAfterADeletion()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        ' Eigene is looked up among the start element's direct children by its short text.
        Dim eigene As ClassInnerItem = kat.StartElement.Item.Children.First(Function(c) c.Kurztext = "Eigene").Item
        ' The same number twice puts two copies of one element under Eigene, so the deletion below
        ' must take out exactly one of them.
        For Each nummer As String In {"1012.100", "1012.100"}
            ' The copy is made from the cached element with that number; Nothing is passed as the
            ' second argument.
            kat.AddNewObjectToKatalog(eigene, Nothing, kat.ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = nummer))
        Next
        ' The window loads the catalogue from the database, so the copies must be saved before it
        ' opens.
        kat.SaveElementeToDB()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            ' Right after opening only the headings show; Eigene has children now, but they stay
            ' closed.
            Assert.Equal({"Sirados Hochbau", "Mauerarbeiten", "Eigene"}, Shown(tree))
            For Each parent As String In {"Mauerarbeiten", "1012.100 Innenwand Kalksandstein", "Eigene"}
                ' IndexOf gives the list index, which is the grid row minus 1, so + 1 is the
                ' parent's grid row. For the repeated wand text IndexOf finds the first copy, the
                ' one under Mauerarbeiten, so both copies under Eigene stay closed.
                tree.Rows(TestSetup.Rows(tree).IndexOf(parent) + 1).Node.Expanded = True
            Next
            Dim wand As String = "1012.100 Innenwand Kalksandstein"
            ' Only the opened 1012.100 shows its two children, and no placeholder row shows
            ' anywhere.
            Assert.Equal({"Sirados Hochbau", "Mauerarbeiten", wand, "1012.110 KS-Mauerwerk 17,5 cm", "1012.120 Porenbeton 24 cm", "Eigene", wand, wand}, Shown(tree))

            ' The tree's mouse-click handler runs first, for a left click at 0,0, as it would for
            ' a user's click before the row is chosen.
            TestSetup.Invoke(form, "BechFlexTree_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            ' LastIndexOf + 1 is the grid row of the second copy under Eigene.
            TestSetup.SelectRow(tree, TestSetup.Rows(tree).LastIndexOf(wand) + 1)
            ' Answering(OK) confirms the deletion's message box with OK and also closes any other
            ' dialog with OK.
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonDelete"), TestSetup.Answering(DialogResult.OK))
            ' One copy is gone, and the part of the tree filled anew after the deletion still
            ' shows no placeholder row.
            Assert.Equal({"Sirados Hochbau", "Mauerarbeiten", wand, "1012.110 KS-Mauerwerk 17,5 cm", "1012.120 Porenbeton 24 cm", "Eigene", wand}, Shown(tree))
        End Using
    End Sub

    <Fact>
    Public Sub TheRibbonFiltersByTypeAndSearchesByText()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            ' The search text is in lower case while the element's text has a capital P, so the
            ' match here ignores case.
            TestSetup.Field(form, "RibbonTextBoxSearchText").Text = "porenbeton"
            ' Calling the KeyDown handler with Enter starts the search; the result is a flat list
            ' like the one for a start filter.
            TestSetup.Invoke(form, "RibbonTextBoxSearchText_KeyDown", form, New KeyEventArgs(Keys.Enter))
            Assert.Equal({"", "1012.120 Porenbeton 24 cm", "_DummyNode_"}, TestSetup.Rows(tree))
            ' Both given: the type and the text must fit.
            TestSetup.Field(form, "RibbonTextBoxSearchText").Text = "1012"
            ' Setting the combo's index applies the filter at once, with no Enter. The text 1012
            ' fits all three elements, and together with the type only 1012.100 remains.
            TestSetup.Field(form, "RibbonComboBoxFilter").SelectedIndex = 3
            Assert.Equal({"", "1012.100 Innenwand Kalksandstein", "_DummyNode_"}, TestSetup.Rows(tree))
            ' Neither: the whole tree again.
            TestSetup.Field(form, "RibbonTextBoxSearchText").Text = ""
            TestSetup.Field(form, "RibbonComboBoxFilter").SelectedIndex = 0
            Assert.False(TestSetup.Field(form, "RibbonToggleButtonFilter").Pressed)
            ' No filter result so far has held the heading Eigene, so finding it shows that the
            ' whole tree is back.
            Assert.Contains("Eigene", TestSetup.Rows(tree))
        End Using
    End Sub

    <Fact>
    Public Sub TheDetailViewShowsTheElementWithItsChildrenNotesSketchAndLongText()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
            ' The double click opens the selected element in the detail grid; DoEvents lets the
            ' window finish what the double click queued before the grid is read.
            TestSetup.Invoke(form, "BechFlexTree_DoubleClick", tree, EventArgs.Empty)
            Application.DoEvents()
            Dim detail As EleDetailGrid = TestSetup.Detail(form)
            ' The element comes first, then each sub-element followed by its own positions.
            Assert.Equal({"1012.100 Innenwand Kalksandstein", "1012.110 KS-Mauerwerk 17,5 cm", "1012.110.10 Kalksandsteinmauerwerk d=17,5 cm", "1012.110.20 Zulage Sturz KS", "1012.120 Porenbeton 24 cm", "1012.120.10 Porenbetonmauerwerk d=24 cm"}, TestSetup.Rows(detail))
            Assert.Equal(128.0, CDbl(detail(1, detail.GetCol("Preis"))))
            Assert.Equal("Wand beidseitig geputzt", CType(TestSetup.Field(form, "RichTextBoxHinweistext"), RichTextBox).Text)
            Assert.Equal("KS175.png", CType(TestSetup.Field(form, "TextBoxSkizzenPfad"), TextBox).Text)
            ' The width is checked to show that the sketch file named in the path box was actually
            ' loaded, not just its name.
            Assert.Equal(64, CType(TestSetup.Field(form, "PictureBox1"), PictureBox).Image.Width)
            ' The dialog answer runs from WithDialogs' timer while the sketch dialog is open, and
            ' it stores the image here for the check after the dialog closes.
            Dim sketch As Drawing.Image = Nothing
            ' Detail row 1 is the element itself, so the Skizze button shows the element's sketch.
            TestSetup.SelectRow(detail, 1)
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonSkizze"),
                                  Sub(dialog)
                                      sketch = TestSetup.Control(Of PictureBox)(dialog, "PictureBoxSkizze1").Image
                                      dialog.Close()
                                  End Sub)
            Assert.Equal(48, sketch.Height)

            ' The long text belongs to a position, so a position row is chosen first.
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.110.10"))
            Dim langtext As String = Nothing
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonLangtext"),
                                  Sub(dialog)
                                      langtext = TestSetup.Control(Of RichTextBox)(dialog, "RichTextBox1").Text
                                      dialog.Close()
                                  End Sub)
            Assert.Equal("Kalksandsteinmauerwerk aus KS-L 12-1,4, d=17,5 cm, in Dünnbettmörtel.", langtext)
            ' The same long text on the position's long-text page.
            CType(TestSetup.Field(form, "TabControlDetail"), TabControl).SelectedIndex = 1
            Assert.Equal(langtext, CType(TestSetup.Field(form, "Axbp_HE1"), RichTextBox).Text)
        End Using
    End Sub

    ''' <summary>
    ''' A sub-element's notes in RTF below an element whose notes are plain text show as text.
    ''' </summary>
    <Fact>
    Public Sub ASubElementsNotesShowInTheirOwnFormat()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        ' Only the sub-element 1012.110 gets notes in RTF; its parent 1012.100 keeps its
        ' plain-text notes.
        kat.ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.110").Hinweistext = "{\rtf1\ansi Innen geputzt}"
        kat.SaveElementeToDB()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
            TestSetup.Invoke(form, "BechFlexTree_DoubleClick", tree, EventArgs.Empty)
            Application.DoEvents()
            Dim detail As EleDetailGrid = TestSetup.Detail(form)
            ' Choosing the sub-element's row fills the sub-notes box, while the element's box
            ' keeps the parent's text.
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.110"))
            Assert.Equal("Wand beidseitig geputzt", CType(TestSetup.Field(form, "RichTextBoxHinweistext"), RichTextBox).Text)
            ' The RTF is read as RTF, so only its text shows, without the markup.
            Assert.Equal("Innen geputzt", CType(TestSetup.Field(form, "RichTextBoxHinweistextSub"), RichTextBox).Text)
        End Using
    End Sub
End Class
