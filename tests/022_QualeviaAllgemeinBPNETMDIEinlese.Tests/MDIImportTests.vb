Imports System.IO
Imports System.Text
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports Xunit

Public Class MDIImportTests

    ''' <summary>
    ''' An RTF-format file with nested objects 0 &gt; 1 &gt; 2: heading 01, element E100 and
    ''' position 012.0010. KURZTEXT contains a second ";" and LANGTEXT spans two lines, so both
    ''' cases are covered.
    ''' </summary>
    Private Const Rohbau As String =
        "[FORMAT]a;RTF;Format[END]" & vbCrLf &
        "#BEGIN[OBJECT]0" & vbCrLf &
        "[EINTRAG]01;UEBERSCHRIFT[END]" & vbCrLf &
        "[KURZTEXT]a;Rohbauarbeiten[END]" & vbCrLf &
        "#BEGIN[OBJECT]1" & vbCrLf &
        "[EINTRAG]E100;ELEMENT[END]" & vbCrLf &
        "[KURZTEXT]a;Außenwand; tragend[END]" & vbCrLf &
        "[LANGTEXT]a;Kalksandstein," & vbCrLf & " 24 cm[END]" & vbCrLf &
        "[EINHEIT]a;m²[END]" & vbCrLf &
        "[MITTELPREIS]a;125[END]" & vbCrLf &
        "[MENGE]a;0,5[END]" & vbCrLf &
        "#BEGIN[OBJECT]2" & vbCrLf &
        "[EINTRAG]012.0010;POSITION[END]" & vbCrLf &
        "[KURZTEXT]a;Mauerwerk[END]" & vbCrLf &
        "[POSSTATUS]a;N[END]" & vbCrLf &
        "#END[OBJECT]2" & vbCrLf &
        "#END[OBJECT]1" & vbCrLf &
        "#END[OBJECT]0" & vbCrLf &
        "[EMDIE]" & vbCrLf

    ''' <summary>
    ''' An ASCII-format file, later written in code page 850, that repeats E100 and 012.0010 with
    ''' another quantity and short text. Imported together with Rohbau, it shows how shared elements
    ''' and repeated positions are handled.
    ''' </summary>
    Private Const Ausbau As String =
        "[FORMAT]a;ASCII;Format[END]" & vbCrLf &
        "#BEGIN[OBJECT]0" & vbCrLf &
        "[EINTRAG]02;UEBERSCHRIFT[END]" & vbCrLf &
        "[KURZTEXT]a;Ausbau für Räume[END]" & vbCrLf &
        "#BEGIN[OBJECT]1" & vbCrLf &
        "[EINTRAG]E100;ELEMENT[END]" & vbCrLf &
        "[MENGE]a;3[END]" & vbCrLf &
        "#END[OBJECT]1" & vbCrLf &
        "#BEGIN[OBJECT]1" & vbCrLf &
        "[EINTRAG]012.0010;POSITION[END]" & vbCrLf &
        "[KURZTEXT]a;Mauerwerk innen[END]" & vbCrLf &
        "#END[OBJECT]1" & vbCrLf &
        "#END[OBJECT]0" & vbCrLf &
        "[EMDIE]" & vbCrLf

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Writes the text as bytes of the given code page, so the reader's choice of encoding is
    ''' tested on real bytes.
    ''' </summary>
    Private Shared Function Write(folder As String, name As String, text As String, codePage As Integer) As String
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllBytes(file, Encoding.GetEncoding(codePage).GetBytes(text))
        Return file
    End Function

    <Fact>
    Public Sub AnANSIFileBecomesATreeOfHeadingElementAndPosition()
        ' Collects the element objects by key across the import, so repeated numbers can be
        ' checked later.
        Dim cache As New Collection
        Dim root As New ClassEleItem

        Call New ClassSiradosMDIImport().CreateElementsFromMDIFile(cache, root, Write(NewFolder(), "Rohbau.MDI", Rohbau, 1252))

        Dim heading = Assert.IsType(Of ClassEleItemStruktur)(Assert.Single(root.EleItems))
        ' The heading's number is expected as "UES_0", not "01", at level 1 below the root.
        Assert.Equal({"UES_0", "Rohbauarbeiten", "1"}, {heading.Nummer, heading.KurzText, CStr(heading.Level)})
        Dim element = Assert.IsType(Of ClassEleStruktur)(Assert.Single(heading.EleItems))
        ' The text after the first ";" is kept whole; a tag over several lines is joined without breaks.
        Assert.Equal({"E100", "Außenwand; tragend", "Kalksandstein, 24 cm", "m²"}, {element.Nummer, element.KurzText, element.Langtext, element.Einheit})
        ' Preis is expected to equal MITTELPREIS (125). "0,5" is read with a decimal comma as 0.5,
        ' and the element sits at level 2.
        Assert.Equal({125.0, 125.0, 0.5, 2.0}, {element.MittelPreis, element.Preis, element.Menge, CDbl(element.Level)})
        ' The tree node holds the same element object that the cache keeps under its number.
        Assert.Same(cache("E100"), element.Element)
        Dim position = Assert.IsType(Of ClassPosStruktur)(Assert.Single(element.EleItems))
        ' The position's element is a ClassPosition carrying the POSSTATUS value "N".
        Assert.Equal("N", Assert.IsType(Of ClassPosition)(position.Element).PosStatus)
        Assert.Equal({"012.0010", "Mauerwerk", "3"}, {position.Nummer, position.KurzText, CStr(position.Level)})
    End Sub

    <Fact>
    Public Sub AFileWithoutTheRTFFormatLineIsReadInCodePage850()
        Dim root As New ClassEleItem

        ' Without a [FORMAT] line naming RTF, the bytes are decoded as code page 850, so the
        ' 850-encoded "ü" and "ä" read back correctly.
        Call New ClassSiradosMDIImport().CreateElementsFromMDIFile(New Collection, root, Write(NewFolder(), "Ausbau.MDI", Ausbau, 850))

        Assert.Equal("Ausbau für Räume", root.EleItems(0).KurzText)
    End Sub

    <Fact>
    Public Sub AFolderSharesElementsAndNumbersRepeatedPositions()
        Dim folder As String = NewFolder()
        Write(folder, "Rohbau.MDI", Rohbau, 1252)
        Write(folder, "Ausbau.MDI", Ausbau, 850)
        Dim cache As New Collection
        Dim root As New ClassEleItem

        ' Both files in the folder go under the one root, giving two headings.
        Call New ClassSiradosMDIImport().CreateElementsFromMDIDirectory(cache, root, folder)

        Assert.Equal(2, root.EleItems.Count)
        Dim placements As List(Of ClassEleStruktur) = root.EleItems.SelectMany(Function(heading) heading.EleItems).OfType(Of ClassEleStruktur).Where(Function(node) node.Nummer = "E100").ToList()
        Assert.Equal(2, placements.Count)
        ' Both placements of E100 share one element object, while each keeps its own quantity from
        ' its file (0.5 and 3).
        Assert.Same(placements(0).Element, placements(1).Element)
        Assert.Equal({0.5, 3.0}, placements.Select(Function(node) node.Menge).OrderBy(Function(menge) menge))
        ' The second 012.0010 is stored as "012.0010_2" and the second heading as UES_1, after
        ' UES_0.
        Assert.True(cache.Contains("012.0010_2"))
        Assert.True(cache.Contains("UES_1"))
    End Sub

    <Fact>
    Public Sub ATagThatDoesNotFitItsNodeEndsTheFileWithItsErrorKeepingWhatWasRead()
        ' Puts POSSTATUS, a position tag, into the element's block in place of MENGE.
        Dim broken As String = Rohbau.Replace("[MENGE]a;0,5[END]", "[POSSTATUS]a;N[END]")
        Dim root As New ClassEleItem

        ' The import lets the InvalidCastException escape to the caller.
        Assert.Throws(Of InvalidCastException)(Sub() Call New ClassSiradosMDIImport().CreateElementsFromMDIFile(New Collection, root, Write(NewFolder(), "Rohbau.MDI", broken, 1252)))

        ' The heading and element E100 read before the bad tag stay in the tree, but the position
        ' after it is never added.
        Dim element As IClassEleItem = Assert.Single(root.EleItems(0).EleItems)
        Assert.Equal("E100", element.Nummer)
        Assert.Empty(element.EleItems)
    End Sub
End Class
