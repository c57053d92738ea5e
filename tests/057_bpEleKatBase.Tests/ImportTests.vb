Imports System.IO
Imports System.Text
Imports bpEleKatBase
Imports bpEleKatBase.bpEleKat
Imports Xunit

''' <summary>
''' The Sirados MDI import, its tag format, and the conversion of a catalogue of version 3/4.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from a new catalogue.
    ''' </summary>
    Public Sub New()
        TestSetup.NewCatalogue()
    End Sub

    <Fact>
    Public Sub TheMdiImportReplacesTheCatalogueWithTheFileAndItsMasterTexts()
        Assert.Equal(DialogResult.OK, TestSetup.ImportMdi(TestSetup.Loaded(), True))

        ' Loading anew shows what the import stored, not only the object it worked on.
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Assert.Equal({"Sirados Hochbau", "Eigene"}, kat.StartElement.Item.Children.Select(Function(c) c.Kurztext))
        Dim sirados As ClassInnerItem = kat.StartElement.Item.Children(0).Item
        ' Child looks a child up by its number: heading UES_0, then Grob element 1012.100, Fein
        ' element 1012.110 and its positions.
        Dim grob As ClassContainer = TestSetup.Child(TestSetup.Child(sirados, "UES_0").Item, "1012.100")
        Assert.Equal(ClassElementSubTyp.GrobElement, grob.Typ)
        Assert.Equal("KS175.png", grob.Datei1)
        Dim fein As ClassContainer = TestSetup.Child(grob.Item, "1012.110")
        Dim position As ClassContainer = TestSetup.Child(fein.Item, "1012.110.10")
        ' Price column 2 of the dialog takes the middle price; the position links to its master text.
        Assert.Equal(58.0, position.Preis)
        Assert.Equal("012", position.StammLB)
        Assert.Equal("HOC", position.StammTextQuelle)
        Assert.Contains("Dünnbettmörtel", position.Langtext)
        ' The quantity and status of a placement stay with it: the eventual Zulage adds nothing.
        Dim zulage As ClassContainer = TestSetup.Child(fein.Item, "1012.110.20")
        Assert.Equal(2.0, zulage.Faktor)
        Assert.Equal(ClassPosstatus.Eventualposition, zulage.PosStatus)
        ' The Fein price equals the position's 58 alone, since the eventual Zulage adds nothing;
        ' the Grob element's 128 includes these 58 and further children from the file.
        Assert.Equal(58.0, fein.Preis)
        Assert.Equal(128.0, grob.Preis)
    End Sub

    <Fact>
    Public Sub TheMdiTagsSetTheValuesOfTheChosenPriceColumn()
        ' The cache is shared across the whole text; a number seen again returns the cached item
        ' instead of a new one.
        Dim import As New ClassSiradosMDIImport
        Dim cache As New Collection
        Dim root As New ClassInnerUeberschrift
        Dim mdi As String = String.Join(vbCrLf, {
            "[STAND]a;b;c;01.01.2024[END]",
            "[KURZTEXT]1;vor dem ersten Objekt[END]",
            "#BEGIN[OBJECT]0", "[EINTRAG]X;UEBERSCHRIFT[END]", "[KURZTEXT]1;Titel[END]",
            "#BEGIN[OBJECT]1", "[EINTRAG]4711;POSITION[END]",
            "[KURZTEXT]1;Ein Text; mit Semikolon,", "über zwei Zeilen[END]",
            "[VONPREIS]1;10[END]", "[MITTELPREIS]1;20[END]", "[BISPREIS]1;30[END]", "[MENGE]1;3[END]",
            "[DATEI1]1;SKIZZE.*[END]",
            "#BEGIN[OBJECT]0", "[EINTRAG]Y;UEBERSCHRIFT[END]",
            "#BEGIN[OBJECT]1", "[EINTRAG]4711;POSITION[END]", "[MENGE]1;5[END]",
            "[EMDIE]"})
        ' Price column 3 takes BISPREIS as Preis (30) and still keeps VONPREIS as VonPreis (10);
        ' "HOC" is the master text source, as StammTextQuelle shows in the first test.
        import.CreateElementsFromMDIText(cache, root, New StreamReader(New MemoryStream(Encoding.Default.GetBytes(mdi))), 3, "HOC")

        ' Headings get generated numbers; a number seen before is the same item in a new place.
        Assert.Equal({"UES_0", "UES_1"}, root.Children.Select(Function(c) c.Nummer))
        Assert.Equal("Titel", root.Children(0).Kurztext)
        Dim first As ClassContainer = root.Children(0).Item.Children.Single()
        Dim second As ClassContainer = root.Children(1).Item.Children.Single()
        Assert.Same(first.Item, second.Item)
        ' A tag's text may run over several lines; they are joined without a separator, and only
        ' the leading "1;" is stripped, so the later semicolon stays in the text.
        Assert.Equal("Ein Text; mit Semikolon,über zwei Zeilen", first.Kurztext)
        Assert.Equal(30.0, first.Preis)
        Assert.Equal(10.0, first.VonPreis)
        Assert.Equal(#1/1/2024#, first.PreisDatum)
        ' The wildcard extension in SKIZZE.* comes out as WMF.
        Assert.Equal("SKIZZE.WMF", first.Datei1)
        ' Quantities belong to each placement: the shared item 4711 keeps 3 in one heading and 5
        ' in the other.
        Assert.Equal(3.0, first.Menge)
        Assert.Equal(5.0, second.Menge)
        ' Three entries for the keys X, Y and 4711; the repeated 4711 adds none.
        Assert.Equal(3, cache.Count)
    End Sub

    <Fact>
    Public Sub AnAnsiFileKeepsItsUmlautsAndDecimalCommas()
        Dim file As String = Path.Combine(TestSetup.IniFolder, "Tuer.MDI")
        ' Code page 1252 writes ü as a single byte; reading it as UTF-8 would garble "Türzarge",
        ' and the comma decimals must parse as 12.5 and 0.5.
        IO.File.WriteAllLines(file, {"#BEGIN[OBJECT]0", "[EINTRAG]X;UEBERSCHRIFT[END]", "#BEGIN[OBJECT]1", "[EINTRAG]4712;POSITION[END]",
                                     "[KURZTEXT]1;Türzarge[END]", "[MITTELPREIS]1;12,5[END]", "[MENGE]1;0,5[END]", "[EMDIE]"}, Encoding.GetEncoding(1252))
        Dim root As New ClassInnerUeberschrift
        ' Price column 2 selects MITTELPREIS, so Preis becomes 12.5.
        Call New ClassSiradosMDIImport().CreateElementsFromMDIFile(New Collection, root, file, 2, "HOC")

        Dim tuer As ClassContainer = root.Children.Single().Item.Children.Single()
        Assert.Equal("Türzarge", tuer.Kurztext)
        Assert.Equal({12.5, 0.5}, {tuer.Preis, tuer.Menge})
    End Sub

    ''' <summary>
    ''' Stands in for the text editor that the program converts old notes with; the notes here are
    ''' plain text.
    ''' </summary>
    Private Class PlainKonverter
        Implements InterfaceKonverterHE
        ''' <summary>
        ''' Returns the note unchanged, so the converted notes stay plain text.
        ''' </summary>
        Public Function HEtoRtf(heText As String) As String Implements InterfaceKonverterHE.HEtoRtf
            Return heText
        End Function
    End Class

    <Fact>
    Public Sub AnOldCatalogueIsConvertedAndReplacesTheStoredOne()
        ' Filling the store with an MDI import first means the single child below shows that the
        ' conversion replaced the catalogue rather than adding to it.
        TestSetup.ImportMdi(TestSetup.Loaded(), True)
        Dim kat As New ClassElementKatalog(True)
        kat.ImportFromOldVersion(New PlainKonverter)

        Dim loaded As ClassElementKatalog = TestSetup.Loaded()
        Dim katalog As ClassContainer = loaded.StartElement.Item.Children.Single()
        Assert.Equal("Katalog Version 3", katalog.Kurztext)
        Assert.Equal(ClassElementTyp.Katalog, katalog.Typ)
        Dim grob As ClassContainer = TestSetup.Child(katalog.Item, "2012.100")
        Dim fein As ClassContainer = TestSetup.Child(grob.Item, "2012.110")
        Assert.Equal("Hochlochziegelmauerwerk", fein.Kurztext)
        Assert.Equal("Mauerwerk zweischalig", fein.Hinweistext)
        Dim normal As ClassContainer = TestSetup.Child(fein.Item, "2012.110.10")
        Dim eventual As ClassContainer = TestSetup.Child(fein.Item, "2012.110.20")
        Assert.Equal(1.5, normal.Faktor)
        Assert.Equal(ClassPosstatus.Normalposition, normal.PosStatus)
        Assert.Equal(ClassPosstatus.Eventualposition, eventual.PosStatus)
        Assert.Equal(80.0, normal.Preis)
        ' Worked through: the normal position's 80 times its factor 1.5 gives the Fein element's
        ' 120, and the eventual position adds nothing.
        Assert.Equal(120.0, fein.Preis)
    End Sub
End Class
