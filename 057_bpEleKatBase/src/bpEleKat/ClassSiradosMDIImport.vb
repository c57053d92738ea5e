' Imports hierarchical element and position data from line-based text files into a shared element
' cache and into a tree below a start element, then attaches master-text records from per-catalog
' databases. readtag turns one logical record into a ClassSiradosTag, and
' CreateElementsFromMDIText walks those tags. On each #BEGIN[OBJECT] line it creates or reuses a
' cached item and hangs a new container for it into the tree, and the tags that follow fill that
' item's fields. The file and directory methods only open readers and feed that loop, all sharing
' one cache, so a non-heading number seen twice becomes one cached item under two containers. The
' master-text methods run later over items already in the cache.
Imports bpEleKatDB

Namespace bpEleKat
Public Class ClassSiradosMDIImport

    ''' <summary>
    ''' Reads one logical record. A "[EMDIE]" line gives a tag with no Typ or Text. A "#BEGIN..."
    ''' line gives Typ "BEGIN" with the rest as Text, and any other "#" line gives Typ "END" with
    ''' the text after its fifth character. Any other line is joined with following lines, without a
    ''' separator, until it ends in "[END]" or the stream ends.
    ''' </summary>
    Private Function readtag(str As System.IO.StreamReader) As ClassSiradosTag
        Dim Tag As New ClassSiradosTag
        Dim linstr As String
        linstr = str.ReadLine
        If Left(linstr, 7) = "[EMDIE]" Then
            Return Tag
        End If
        If Left(linstr, 1) = "#" Then
            If Left(linstr, 6) = "#BEGIN" Then
                Tag.Typ = "BEGIN"
                Tag.Text = Mid(linstr, 7)
            Else
                Tag.Typ = "END"
                Tag.Text = Mid(linstr, 5)
            End If
            Return Tag
        End If
        Do While Not str.EndOfStream And Right(linstr, 5) <> "[END]"
            linstr = linstr & str.ReadLine
        Loop
        ' Typ keeps the brackets of the leading name. For example, "[KURZTEXT]1;Abc[END]" gives
        ' Typ "[KURZTEXT]" and Text "1;Abc", because every "[END]" is then removed from the text.
        Tag.Typ = Left(linstr, InStr(linstr, "]"))
        Tag.Text = Mid(linstr, InStr(linstr, "]") + 1)
        Tag.Text = Replace(Tag.Text, "[END]", "")
        Return Tag
    End Function

    ''' <summary>
    ''' Builds the tree from one reader and always closes it in Finally. Any exception ends the
    ''' import of the remaining stream without being reported, so callers get a partially filled
    ''' cache and tree.
    ''' </summary>
    Public Sub CreateElementsFromMDIText(ByRef ElementCache As Collection, ByVal StartElement As IClassInnerItem, ByVal Tx As System.IO.StreamReader, ByVal PreisSpalte As Integer, ByVal stammQuelle As String)
        Try
            ' Holds the current parent per nesting level. An object at level n is added below
            ' ElemArray(n), and its item becomes ElemArray(n + 1) for deeper objects. Index 0 is
            ' the start element, so levels 0 to 14 fit in the 16 slots.
            Dim ElemArray(15) As IClassInnerItem
            Dim ThisElement As IClassInnerItem = Nothing
            ' Keeps counting across all headings of this call, so generated "UES_" keys stay
            ' unique within the cache.
            Dim ueberschriftCounter As Integer = 0
            Dim tmpVals() As String
            Dim standdatum As String = ""
            ElemArray(0) = StartElement
            Dim newElement As Boolean = False
            Do While Not Tx.EndOfStream
                Dim tag As ClassSiradosTag = readtag(Tx)
                ' The fourth semicolon-separated field of a STAND record is kept as the price
                ' date. It applies only to items created after it, through CDate at creation.
                If tag.Typ = "[STAND]" Then
                    standdatum = Split(tag.Text, ";")(3)
                End If
                If tag.Typ = "BEGIN" Then
                    If Left(tag.Text, 8) = "[OBJECT]" Then
                        ' "#BEGIN[OBJECT]2" yields level 2, so the object is attached below
                        ' ElemArray(2).
                        Dim objs As Integer = CInt(Mid(tag.Text, 9))
                        Dim element As ClassSiradosTag = readtag(Tx)
                        If element.Typ = "[EINTRAG]" Then
                            ' Field 0 of the entry is the element number and field 1 is its type,
                            ' which decides which item class is created.
                            tmpVals = Split(element.Text, ";")
                            ' A number already cached is reused unless the entry is a heading.
                            ' Each occurrence still gets its own container, so one item can appear
                            ' at several places in the tree while its data is shared.
                            If ElementCache.Contains(tmpVals(0)) And tmpVals(1) <> ClassElementTyp.Ueberschrift Then
                                ThisElement = ElementCache.Item(tmpVals(0))
                                ThisElement = New ClassContainer With {.Item = ThisElement}

                            Else
                                If tmpVals(1) = ClassElementTyp.Element Then
                                    ThisElement = New ClassInnerElement
                                Else
                                    If tmpVals(1) = ClassElementTyp.Position Then
                                        ThisElement = New ClassInnerPosition
                                    Else
                                        If tmpVals(1) = ClassElementTyp.Ueberschrift Then
                                            ThisElement = New ClassInnerUeberschrift
                                        Else
                                            ThisElement = New ClassInnerGruppe
                                        End If
                                    End If
                                End If
                                ThisElement.Preisspalte = PreisSpalte
                                If standdatum <> "" Then ThisElement.PreisDatum = CDate(standdatum)
                                If tmpVals(1) = ClassElementTyp.Ueberschrift Then
                                    ' Headings never use their own number as a key. The first free
                                    ' "UES_n" is taken instead: with UES_0 and UES_1 already
                                    ' cached and the counter at 0, the loop stops at 2 and the key
                                    ' becomes "UES_2".
                                    Do While ElementCache.Contains("UES_" & ueberschriftCounter)
                                        ueberschriftCounter += +1
                                    Loop
                                    ThisElement.Nummer = "UES_" & ueberschriftCounter
                                    ThisElement.Typ = tmpVals(1)
                                Else
                                    ThisElement.Nummer = tmpVals(0)
                                    ThisElement.Typ = tmpVals(1)
                                End If

                                ThisElement.Bereich = "SIRADOS"
                                ' The cache is keyed by Nummer. This is the key the lookup at the
                                ' reuse branch and GetStammtexteForAllElements rely on.
                                ElementCache.Add(ThisElement, ThisElement.Nummer, , )
                                ThisElement = New ClassContainer With {.Item = ThisElement}
                            End If
                        End If
                        ' The container, not the bare item, is attached to the parent. The bare
                        ' item becomes the parent for the next level.
                        DirectCast(ElemArray(objs), ClassInnerItem).Add(DirectCast(ThisElement, ClassContainer))
                        ElemArray(objs + 1) = DirectCast(ThisElement, ClassContainer).Item
                        ' Field tags seen before the first object are ignored. After that, every
                        ' field tag goes to the latest object, reached through ThisElement, which
                        ' holds its container.
                        newElement = True
                    End If
                Else
                    If newElement Then
                        ' Splits at the first semicolon only, so the value keeps any later
                        ' semicolons. For example, "1;a;b" gives "a;b".
                        Dim fieldValue() As String = Split(tag.Text, ";", 2)
                        If tag.Typ = "[KURZTEXT]" Then
                            ThisElement.Kurztext = fieldValue(1)
                        Else
                            ' All three price columns are stored. Preis takes only the one
                            ' selected by PreisSpalte, so with PreisSpalte 2 it takes MITTELPREIS.
                            ' Values other than 1, 2 or 3 leave Preis unset.
                            If tag.Typ = "[VONPREIS]" Then
                                ThisElement.VonPreis = CDbl(fieldValue(1))
                                If PreisSpalte = 1 Then
                                    ThisElement.Preis = CDbl(fieldValue(1))
                                End If
                            Else
                                If tag.Typ = "[MITTELPREIS]" Then
                                    ThisElement.MittelPreis = CDbl(fieldValue(1))
                                    If PreisSpalte = 2 Then
                                        ThisElement.Preis = CDbl(fieldValue(1))
                                    End If
                                Else
                                    If tag.Typ = "[BISPREIS]" Then
                                        ThisElement.BisPreis = CDbl(fieldValue(1))
                                        If PreisSpalte = 3 Then
                                            ThisElement.Preis = CDbl(fieldValue(1))
                                        End If
                                    Else
                                        If tag.Typ = "[EINHEIT]" Then
                                            ThisElement.Einheit = fieldValue(1)
                                        Else
                                            If tag.Typ = "[PREISHINWEIS]" Then
                                                ThisElement.PreisHinweis = fieldValue(1)
                                            Else
                                                If tag.Typ = "[KG276]" Then
                                                    ThisElement.KG276 = fieldValue(1)
                                                Else
                                                    If tag.Typ = "[KG276_2018]" Then
                                                        ThisElement.KG276_2018 = fieldValue(1)
                                                    Else
                                                        If tag.Typ = "[HINWEISTEXT]" Then
                                                            ThisElement.Hinweistext = fieldValue(1)
                                                        Else
                                                            If tag.Typ = "[KOMPLEXBESCHREIBUNG]" Then
                                                                ThisElement.KomplexBeschreibung = fieldValue(1)
                                                            Else
                                                                If tag.Typ = "[ELEMENTTYP]" Then
                                                                    ThisElement.Typ = fieldValue(1)
                                                                Else
                                                                    If tag.Typ = "[FAKTOR]" Then
                                                                        ThisElement.Faktor = CDbl(fieldValue(1))
                                                                    Else
                                                                        If tag.Typ = "[POSSTATUS]" Then
                                                                            ThisElement.PosStatus = fieldValue(1)
                                                                        Else
                                                                            If tag.Typ = "[MENGE]" Then
                                                                                ' Quantity belongs to the placement in the tree, so
                                                                                ' it is set on the container rather than the shared
                                                                                ' item.
                                                                                DirectCast(ThisElement, ClassContainer).Menge = CDbl(fieldValue(1))
                                                                            Else
                                                                                ' Number and ID tags and END lines carry nothing to
                                                                                ' store, because the number was already taken from
                                                                                ' the entry record.
                                                                                If tag.Typ = "[NUMMER]" Or tag.Typ = "[ELEMENTNUMMER]" Or tag.Typ = "[ELEMENTID]" Or tag.Typ = "[POSITIONSNUMMER]" Or tag.Typ = "[POSITIONSID]" Or tag.Typ = "END" Then
                                                                                    'nix
                                                                                Else
                                                                                    If tag.Typ = "[DATEI1]" Then
                                                                                        ' A file name given with a wildcard extension is
                                                                                        ' mapped to ".WMF". For example, "bild.*" becomes
                                                                                        ' "bild.WMF".
                                                                                        ThisElement.Datei1 = Replace(fieldValue(1), ".*", ".WMF")
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception

        Finally
            ' The reader is owned here: callers hand it over and must not use it after this
            ' returns.
            If Tx IsNot Nothing Then Tx.Close()
        End Try
    End Sub

    Public Sub CreateElementsFromMDIFile(ByRef ElementCache As Collection, ByVal StartElement As IClassInnerItem, ByVal filename As String, ByVal PreisSpalte As Integer, ByVal stammQuelle As String)
        Try
            ' The file is ANSI (code page 1252). If the file cannot be opened, it is skipped
            ' silently.
            Dim tx As New System.IO.StreamReader(filename, System.Text.Encoding.GetEncoding(1252))
            ' The reader passes to CreateElementsFromMDIText, which closes it, so it is not closed
            ' here.
            CreateElementsFromMDIText(ElementCache, StartElement, tx, PreisSpalte, stammQuelle)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the master text for one item. Its number is parsed into a catalog part and a text
    ''' source, and nothing changes if the source is empty, the database file is missing, or no
    ''' record with a positive ID matches the number as key.
    ''' </summary>
    Public Sub GetStammtextForElement(ByRef Element As IClassInnerItem)
        Dim nr As New ClassSiradosNummer(Element.Nummer)
        If nr.Textquelle <> "" Then
            Dim db As New ClassElementKatalog_DB_Texte
            db.SetDBName(nr.LbNr & "_" & nr.Textquelle)
            If IO.File.Exists(db.FullDatabaseName) Then
                db.Key = Element.Nummer
                db.Laden()
                If db.ID > 0 Then
                    Element.StammId = db.ID
                    Element.StammLB = nr.LbNr
                    Element.StammTextQuelle = nr.Textquelle
                    Element.StammSelektionsNr = db.SelNr
                    Element.StammKey = Element.Nummer
                    Element.ZeitWert = db.Zeit
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Batch version for all new positions in the cache. It queries one database per catalog group
    ''' instead of one per item, and uses the given stammQuelle instead of a source taken from the
    ''' number.
    ''' </summary>
    Public Sub GetStammtexteForAllElements(ByRef ElementCache As Collection, ByVal stammQuelle As String)
        Dim listPositions As New List(Of ClassInnerItem)
        For Each obj As ClassInnerItem In ElementCache
            If obj.IsNew Then
                If TypeOf obj Is ClassInnerPosition Then
                    listPositions.Add(obj)
                End If
            End If
        Next
        ' Groups by characters 2 to 4 of the number, so "0123456" falls into group "123". That key
        ' also names the database and becomes StammLB.
        Dim grNr As IEnumerable(Of Linq.IGrouping(Of String, ClassInnerItem)) = listPositions.GroupBy(Function(x) Mid(x.Nummer, 2, 3))
        Dim tx As String = ""
        For Each gr As Linq.IGrouping(Of String, ClassInnerItem) In grNr
            tx = ""
            Dim db As New ClassElementKatalog_DB_Texte
            db.SetDBName(gr.Key & "_" & stammQuelle)
            If IO.File.Exists(db.FullDatabaseName) Then
                For Each item As ClassInnerItem In gr
                    ' Builds a quoted IN list with single quotes doubled, so "A'1" is written as
                    ' 'A''1'. Each group has at least one item, so the list is never empty.
                    If tx <> "" Then tx &= ", "
                    tx &= "'" & Replace(item.Nummer, "'", "''") & "'"
                Next
                Dim objColl As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(db.FullDatabaseName, GetType(cBaseTEXTE), "Key in (" & tx & ")", "", Nothing, Nothing)
                For Each text As cBaseTEXTE In objColl
                    ' Each returned Key is looked up in the cache directly. This works because new
                    ' positions were cached under their own number.
                    Dim thisElement As ClassInnerItem = DirectCast(ElementCache.Item(text.Key), ClassInnerItem)
                    thisElement.StammId = text.ID
                    thisElement.StammLB = gr.Key
                    thisElement.StammTextQuelle = stammQuelle
                    thisElement.StammSelektionsNr = text.SelNr
                    thisElement.StammKey = thisElement.Nummer
                    thisElement.ZeitWert = text.Zeit
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Imports every *.MDI file of the directory, one after another, into the same cache and start
    ''' element. Numbers defined in an earlier file are therefore reused by later ones, and a file
    ''' that fails is skipped.
    ''' </summary>
    Public Sub CreateElementsFromMDIDirectory(ByRef ElementCache As Collection, ByRef StartElement As IClassInnerItem, ByVal path As String, ByVal preisSpalte As Integer, ByVal stammQuelle As String)
        Dim di As New IO.DirectoryInfo(path)
        Dim rgFiles() As IO.FileInfo = di.GetFiles("*.MDI")
        For Each fi As IO.FileInfo In rgFiles
            CreateElementsFromMDIFile(ElementCache, StartElement, fi.FullName, preisSpalte, stammQuelle)
        Next
    End Sub

End Class


''' <summary>
''' One parsed record. Typ is "BEGIN", "END" or a bracketed name such as "[EINHEIT]", and Text is
''' the rest with the end marker removed.
''' </summary>
Public Class ClassSiradosTag
    Public Property Text As String
    Public Property Typ As String
End Class
End Namespace
