' Reads MDI text files into a tree of element objects below a given start element, and registers
' each newly created element in a shared Collection keyed by its number. readtag turns one or more
' physical lines into a ClassSiradosTag. CreateElementsFromMDIFile walks those tags: each
' #BEGIN[OBJECT] line opens a tree node, and the tags that follow fill the most recently opened
' node. Tree nodes are wrapper objects whose Element points at the cached item, so a number seen
' again reuses the cached object, except for headings and positions.
' CreateElementsFromMDIDirectory repeats this for the *.MDI files of one folder.
Option Explicit On
Option Strict On
Imports System.IO

Public Class ClassSiradosMDIImport
    ''' <summary>
    ''' Returns one logical record. '#BEGIN' lines and other '#' lines give Typ "BEGIN" or "END",
    ''' with the rest of the line as Text. A line starting with "[EMDIE]" gives a tag whose fields
    ''' are both Nothing. Any other record is joined from the following lines, without line breaks,
    ''' until it ends in "[END]" or the stream ends. For example, "[KURZTEXT]a;Wand" followed by
    ''' "platte[END]" gives Typ "[KURZTEXT]" and Text "a;Wandplatte".
    ''' </summary>
    Private Function readtag(ByVal str As StreamReader) As ClassSiradosTag
        Dim tag As New ClassSiradosTag
        Dim st As String

        st = str.ReadLine
        If Left(st, 7) = "[EMDIE]" Then
            Return tag
        End If

        If Left(st, 1) = "#" Then
            If Left(st, 6) = "#BEGIN" Then
                tag.Typ = "BEGIN"
                tag.Text = Mid(st, 7)
            Else
                tag.Typ = "END"
                tag.Text = Mid(st, 5)
            End If
            Return tag
        End If
        Do While Not str.EndOfStream And Right(st, 5) <> "[END]"
            st = st & str.ReadLine
        Loop
        ' Typ keeps its brackets. With no "]" in the record, InStr gives 0, so Typ becomes empty
        ' and Text is the whole record.
        tag.Typ = Left(st, InStr(st, "]", CompareMethod.Binary))
        tag.Text = Mid(st, InStr(st, "]", CompareMethod.Binary) + 1)
        tag.Text = Replace(tag.Text, "[END]", "", 1, , CompareMethod.Binary)
        Return tag
    End Function


    'Erstellt die Elemente (EleItems und Elements) aus der übergebenen MDI-Datei
    Public Sub CreateElementsFromMDIFile(ByRef ElementCache As Collection, ByVal StartElement As IClassEleItem, ByVal filename As String)
        ' Any exception ends reading of this file and goes on to the caller; items already added
        ' stay in the cache and in the tree.
        Dim str As StreamReader = Nothing
        Try
            ' ParentAtLevel(d) holds the last node opened at depth d, and slot 0 is the start
            ' element. An object with parent index n attaches to slot n and becomes slot n+1. So n
            ' must be 0 to 14, and slot n must already be filled; otherwise the array access or
            ' the Add throws.
            Dim ParentAtLevel(15) As IClassEleItem
            Dim NewParent As IClassEleItem = Nothing
            ' Counter for heading numbers UES_0, UES_1 and so on. It restarts at 0 for each file,
            ' and the cache check below skips numbers that earlier files already used.
            Dim NewGUID As Integer = 0
            ParentAtLevel(0) = StartElement
            Dim openObj As Boolean = False

            str = New StreamReader(filename, System.Text.Encoding.Default)
            ' The whole file is read once only to choose the encoding: with the RTF format line
            ' the ANSI code page of the German Windows (1252; Mono's Encoding.Default is UTF-8) is
            ' used, otherwise code page 850. The file is then reopened from the start.
            Dim ZInhalt As String = str.ReadToEnd
            str.Close()
            ' The marker is plain ASCII, so it is found whatever encoding the first read used.
            If ZInhalt.Contains("[FORMAT]a;RTF;Format[END]") Then
                str = New StreamReader(filename, System.Text.Encoding.GetEncoding(1252))
            Else
                str = New StreamReader(filename, System.Text.Encoding.GetEncoding(850))
            End If
            Do While Not str.EndOfStream
                Dim tag As ClassSiradosTag = readtag(str)
                If tag.Typ = "BEGIN" Then
                    If Left(tag.Text, 8) = "[OBJECT]" Then
                        ' The text after "[OBJECT]" is the parent depth index; CInt throws if it
                        ' is not a number.
                        Dim ParentIndex As Integer = CInt(Mid(tag.Text, 9))
                        Dim tag2 As ClassSiradosTag = readtag(str)
                        Dim s() As String
                        If tag2.Typ = "[EINTRAG]" Then
                            ' s(0) is the element number and s(1) its kind. Because the test below
                            ' uses And, s(1) is always read, so a record with fewer than two
                            ' fields throws.
                            s = Split(tag2.Text, ";")
                            ' A cached number is reused unless the kind is a heading or a
                            ' position. Only a new wrapper is made, so one element can appear at
                            ' several places in the tree.
                            If ElementCache.Contains(s(0)) And s(1) <> "UEBERSCHRIFT" And s(1) <> "POSITION" Then
                                NewParent = CType(ElementCache.Item(s(0)), ClassEleItem)
                                If s(1) = "ELEMENT" Then
                                    NewParent = New ClassEleStruktur With {.Element = CType(NewParent, ClassElement)}
                                Else
                                    NewParent = New ClassEleItemStruktur With {.Element = CType(NewParent, ClassEleItem)}
                                End If
                            Else
                                If s(1) = "ELEMENT" Then
                                    NewParent = New ClassElement
                                Else
                                    If s(1) = "POSITION" Then
                                        NewParent = New ClassPosition
                                    Else
                                        NewParent = New ClassEleItem
                                    End If
                                End If
                                If s(1) = "UEBERSCHRIFT" Then
                                    ' Example: with UES_0 and UES_1 cached and NewGUID at 0, the
                                    ' heading becomes UES_2.
                                    Do While ElementCache.Contains("UES_" & NewGUID)
                                        NewGUID += 1
                                    Loop
                                    NewParent.Nummer = "UES_" & NewGUID
                                    NewParent.Typ = s(1)
                                Else
                                    If s(1) = "POSITION" Then
                                        ' Repeated position numbers get suffixes from _2 upwards:
                                        ' with 4711 and 4711_2 cached, the new position becomes
                                        ' 4711_3.
                                        If ElementCache.Contains(s(0)) Then
                                            Dim I As Integer = 2
                                            Do While ElementCache.Contains(s(0) & "_" & I)
                                                I += 1
                                            Loop
                                            NewParent.Nummer = s(0) & "_" & I
                                        Else
                                            NewParent.Nummer = s(0)
                                        End If
                                        NewParent.Typ = s(1)
                                    Else
                                        NewParent.Nummer = s(0)
                                        NewParent.Typ = s(1)
                                    End If
                                End If

                                ElementCache.Add(NewParent, NewParent.Nummer)
                                If s(1) = "ELEMENT" Then
                                    NewParent = New ClassEleStruktur With {.Element = CType(NewParent, ClassElement)}
                                Else
                                    If s(1) = "POSITION" Then
                                        NewParent = New ClassPosStruktur With {.Element = CType(NewParent, ClassElement)}
                                    Else
                                        NewParent = New ClassEleItemStruktur With {.Element = CType(NewParent, ClassEleItem)}
                                    End If
                                End If
                            End If
                        End If

                        ' If the parent's Add also sets the child's Level, as ClassEleItem.Add
                        ' does, that value replaces this one.
                        NewParent.Level = ParentIndex + 1
                        ParentAtLevel(ParentIndex).Add(NewParent)
                        ParentAtLevel(ParentIndex + 1) = NewParent
                        openObj = True
                    End If
                ElseIf openObj Then
                    ' Only the part after the first ";" is kept, so later semicolons stay in the
                    ' value; for example, "a;12,5" gives "12,5". CDbl parses with the current
                    ' culture. END tags and unknown tags change nothing.
                    Dim s() As String = Split(tag.Text, ";", 2)
                    If tag.Typ = "[KURZTEXT]" Then
                        NewParent.KurzText = s(1)
                    ElseIf tag.Typ = "[LANGTEXT]" Then
                        ' These casts need the current node to implement IClassElement; otherwise
                        ' the InvalidCastException ends the import.
                        CType(NewParent, IClassElement).Langtext = s(1)
                    ElseIf tag.Typ = "[VONPREIS]" Then
                        CType(NewParent, IClassElement).VonPreis = CDbl(s(1))
                    ElseIf tag.Typ = "[MITTELPREIS]" Then
                        ' The middle price also becomes the element's Preis.
                        CType(NewParent, IClassElement).MittelPreis = CDbl(s(1))
                        CType(NewParent, IClassElement).Preis = CDbl(s(1))
                    ElseIf tag.Typ = "[BISPREIS]" Then
                        CType(NewParent, IClassElement).BisPreis = CDbl(s(1))
                    ElseIf tag.Typ = "[EINHEIT]" Then
                        CType(NewParent, IClassElement).Einheit = s(1)
                    ElseIf tag.Typ = "[PREISHINWEIS]" Then
                        CType(NewParent, IClassElement).PreisHinweis = s(1)
                    ElseIf tag.Typ = "[KG276]" Then
                        CType(NewParent, IClassElement).KG276 = s(1)
                    ElseIf tag.Typ = "[HINWEISTEXT]" Then
                        NewParent.Hinweistext = s(1)
                    ElseIf tag.Typ = "[KOMPLEXBESCHREIBUNG]" Then
                        CType(NewParent, IClassElement).KomplexBeschreibung = s(1)
                    ElseIf tag.Typ = "[ELEMENTTYP]" Then
                        CType(NewParent, IClassElement).Typ = s(1)
                    ElseIf tag.Typ = "[FAKTOR]" Then
                        CType(NewParent, IClassElement).Faktor = CDbl(s(1))
                    ElseIf tag.Typ = "[POSSTATUS]" Then
                        ' This works only when the current node is a ClassPosStruktur holding a
                        ' ClassPosition.
                        CType(CType(NewParent, ClassPosStruktur).Element, ClassPosition).PosStatus = s(1)
                    ElseIf tag.Typ = "[MENGE]" Then
                        ' Menge is stored on the ClassEleStruktur wrapper, not on the cached
                        ' element, so each occurrence of a shared element keeps its own quantity.
                        CType(NewParent, ClassEleStruktur).Menge = CDbl(s(1))
                    End If
                End If
            Loop
            str.Close()
        Catch ex As Exception
            ' Throw without an argument passes the exception on with its original stack trace.
            Throw
        Finally
            ' Closes the reader on the error path too; closing it a second time after a normal run
            ' does no harm.
            If str IsNot Nothing Then str.Close()
        End Try
    End Sub

    'Erstellt die Elemente (EleItems und Elements) aus allen MDI-Dateien des angebenen Pfades
    Public Sub CreateElementsFromMDIDirectory(ByRef ElementCache As Collection, ByRef StartElement As ClassEleItem, ByVal path As String)
        ' Only this folder is searched, not its subfolders, and GetFiles gives no guaranteed
        ' order. All files share the cache and the start element, so numbering continues from one
        ' file to the next. An exception in one file stops the files after it.
        Dim dirinfo As New DirectoryInfo(path)
        For Each file As FileInfo In dirinfo.GetFiles("*.MDI")
            CreateElementsFromMDIFile(ElementCache, StartElement, file.FullName)
        Next
    End Sub
End Class

''' <summary>
''' Typ is "BEGIN" or "END" for '#' lines, a bracketed name such as "[EINTRAG]" otherwise, and
''' Nothing after "[EMDIE]".
''' </summary>
Public Class ClassSiradosTag
    Public Property Text As String
    Public Property Typ As String
End Class
