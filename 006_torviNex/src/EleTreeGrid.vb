' Shows an element catalog as a collapsible tree in a FlexGrid and writes cell edits back into the
' catalog's containers. SetUpGrid loads the column schema and makes the Nummer column the tree
' column. FillNormal then builds the full tree from the catalog's start element, while FillFilter
' lists only cached elements matching a type and/or text. Children are loaded lazily: a row whose
' Kurztext is "_DummyNode_" stands in for them until the node is expanded, when replaceDummyRow
' swaps it for the real child rows. AfterEdit copies an edited cell into the container property
' named like the column, refreshes the affected rows and saves to the database.
Imports C1.Win.C1FlexGrid
Imports bpEleKatBase

Public Class EleTreeGrid
    Inherits ElementKatalogGrid

    Public Sub New()
        ' Keeps heading rows in the grid's own font but with no bold or other style flags.
        _rowstyleUeberschrift.Font = New Font(Me.Font, FontStyle.Regular)
    End Sub

    Public Sub SetUpGrid()

        Try
            Me.Redraw = False

            Me.SolteVikLoadSCHEMA("ElementKatalogTreeGridNeu", "")


            ' Set after the schema load, so that a column named Nummer exists when it is looked
            ' up.
            Me.Tree.[Column] = GetCol("Nummer")

            Me.Redraw = True

            Me.DragMode = DragModeEnum.Automatic
            ' With manual drop mode the grid does not move rows itself on a drop; it only raises
            ' the drop events.
            Me.DropMode = DropModeEnum.Manual

            ' Captions are translated only while Kurztext still carries its raw name, so a second
            ' call does not translate captions that are already translated.
            If Me.Cols("Kurztext").Caption = "Kurztext" Then
                For Each C As Column In Me.Cols
                    C.Caption = Trt(C.Caption)
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ""))
        End Try

    End Sub

    Private Sub EleTreeGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.AfterEdit
        ' Each row carries the GUID of its container, which is how the catalog finds the
        ' container.
        Dim guid = Me(e.Row, Me.GUIDCol)

        Dim Container As bpEleKat.ClassContainer = Me._ElementKatalog.GetContainer(guid)
        ' The column name must equal a public property of the container; if it does not,
        ' GetProperty returns Nothing and the resulting exception cancels the edit in the Catch.
        Dim propName As String = Me.Cols.Item(e.Col).Name


        Try
            Dim propType As Type = Container.GetType().GetProperty(propName).PropertyType

            ' Only a real change triggers a write-back: the cell is converted to the property's
            ' type before it is compared with the current value.
            If Container.GetType().GetProperty(propName).GetValue(Container, Nothing) <> Convert.ChangeType(Me(e.Row, e.Col), propType) Then

                ' A cleared cell is not written; the container's value is put back and the edit is
                ' cancelled.
                If Me(e.Row, e.Col) Is Nothing Then
                    Me(e.Row, e.Col) = Container.GetType().GetProperty(propName).GetValue(Container, Nothing)
                    e.Cancel = True
                    Exit Sub
                End If


                ' Renaming is handled separately because the old Nummer is needed to find and
                ' refresh the rows that show it.
                If propName = "Nummer" Then
                    'Container umbenannt
                    'Warnung ausgeben, dass sich der Name auf alle Vorkommen auswirkt, 
                    'die der User entweder lokal nur ändern will, oder zentral für Alle.

                    If TypeOf Container.Item Is bpEleKat.ClassInnerElement And CType(Container.Item, bpEleKat.ClassInnerBasis).Containers.Count > 1 Then
                        Dim res As MsgBoxResult = MsgBox( _
                            "Sie haben das Element " & Container.Nummer & " umbenannt. " & "Möchten Sie alle Vorkommen des Elements umbenennen?", _
                            MsgBoxStyle.YesNoCancel)
                        If res = MsgBoxResult.No Then
                            'nur diese Instanz umbenennen
                            Dim NewID As String = Container.Nummer
                            ' No means only this occurrence changes: the catalog swaps in a copy
                            ' carrying the new number, and only the rows with this container's
                            ' GUID are refreshed.
                            Me._ElementKatalog.ReplaceElementByCopy(Container, Me(e.Row, e.Col))

                            Me.NotifyElementInhaltOnlyNeedsRefreshGUID(Container.GUID)

                            Me._ElementKatalog.SaveElementToDB(Container)


                        ElseIf res = MsgBoxResult.Yes Then
                            'alle Instanzen umbenennen
                            Dim OldID As String = Container.Nummer
                            ' Yes renames the item shared by all containers; the refresh uses the
                            ' old number so that every row still showing it is found.
                            Container.Nummer = Me(e.Row, e.Col)
                            Me.NotifyElementInhaltOnlyNeedsRefresh(OldID)

                            Me._ElementKatalog.SaveElementToDB(Container)

                        Else
                            'Abbrechen

                            Me(e.Row, e.Col) = Container.Nummer
                            ' Cancel puts the old number back into the cell, and nothing is saved.
                            Exit Sub
                        End If

                    Else
                        '1 instanz
                        Dim OldID As String = Container.Nummer
                        Container.Nummer = Me(e.Row, e.Col)
                        Me.NotifyElementInhaltOnlyNeedsRefresh(OldID)

                        Me._ElementKatalog.SaveElementToDB(Container)
                    End If

                Else
                    'irgendein anderes Attribut benannt.
                    Container.GetType().GetProperty(propName).SetValue(Container, Convert.ChangeType(Me(e.Row, e.Col), propType), Nothing)
                    ' Any other column is written by reflection; a price edit also triggers
                    ' UpdatePreis before the rows are refreshed and saved.
                    If propName = "Preis" Then Me.UpdatePreis()

                    Me.NotifyElementInhaltOnlyNeedsRefresh(Container.Nummer)

                    Me._ElementKatalog.SaveElementToDB(Container)
                End If
            End If
        Catch
            ' Any failure, such as a missing property, a failed conversion or a failed save,
            ' cancels the edit without a message.
            e.Cancel = True
            Exit Sub
        End Try

    End Sub

    Private Sub SolteVikTree_BeforeCollapse(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.BeforeCollapse
        Try

            ' Fills change Collapsed while Redraw is off, so this check keeps programmatic
            ' collapsing from loading children.
            If Me.Redraw Then
                ' A node that is still collapsed here is about to be expanded, so only expanding
                ' loads its children.
                If Me.Rows(e.Row).Node.Collapsed Then
                    ' A dummy first child means the real children have not been built yet.
                    If Me.Rows(e.Row + 1).Item(GetCol("Kurztext")) = "_DummyNode_" Then
                        If Not Me.GetElement(e.Row).isLoadedComplete Then
                            Me.ElementKatalog.LoadSubElementeFromDB(Me.GetElement(e.Row).Item)
                        End If
                        Me.replaceDummyRow(e.Row + 1)
                    End If
                End If
            End If
        Catch
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' RowNr is the dummy row, and its parent is the row above it. Example: with the parent on row
    ''' 5 at level 1, the dummy on row 6 is removed and the children are inserted at rows 6, 7 and
    ''' so on at level 2. A child that has children of its own gets a level-3 dummy right below it
    ''' and is collapsed, so it shows an expander.
    ''' </summary>
    Private Sub replaceDummyRow(ByVal RowNr As Integer)
        'zu ersetzende Row ist die mit Dummynode
        Try
            Me.Redraw = False
            Dim baseLevel As Integer = Me.Rows(RowNr - 1).Node.Level

            'row von dummy in container ausm cache
            Dim pnode As bpEleKat.ClassInnerItem = Me._ElementKatalog.GetContainer(Me.Rows(RowNr - 1).Item(Me.GUIDCol)).Item

            'rows entfernen
            Me.Rows.Remove(RowNr)
            'neue rows einfügen:
            ' dummy container definieren

            Dim DummyNode As New bpEleKat.ClassContainer
            ' One dummy container is reused for every placeholder row; later code only checks its
            ' Kurztext.
            DummyNode.Item = New bpEleKat.ClassInnerPosition
            DummyNode.Kurztext = "_DummyNode_"

            For Each Container As bpEleKat.ClassContainer In CType(pnode, bpEleKat.ClassInnerBasis).Children
                Me.Rows.Insert(RowNr)
                Me.FillRowData(Container, RowNr, baseLevel + 1)
                RowNr += 1
                If CType(Container.Item, bpEleKat.ClassInnerBasis).Children.Count > 0 Then
                    Me.Rows.Insert(RowNr)
                    Me.FillRowData(DummyNode, RowNr, baseLevel + 2)
                    Me.Rows(RowNr - 1).Node.Collapsed = True
                    RowNr += 1
                End If
            Next

        Catch
        End Try

        ' Redraw is restored outside the Try, so the grid repaints even after a failure.
        Me.Redraw = True
    End Sub

    Public Sub FillNormal()
        Me.Redraw = False
        ' Keeps only the header row before the tree is rebuilt.
        Me.Rows.Count = 1

        Me.FillGridRow(Me._ElementKatalog.StartElement, Me._ElementKatalog.StartElement.Item, 0, True)

        Me.CollapseNodes()

        Me.Redraw = True


    End Sub

    Public Sub FillFilter(ByVal eleTyp As String, ByVal eleText As String)
        Try
            Me.Redraw = False

            Dim HITEXT As Boolean
            ' Row 0 is the header and row 1 holds the start element; matches start at row 2.
            Me.Rows.Count = 2

            Me.FillRowData(Me._ElementKatalog.StartElement, 1, 0)
            ' Line breaks are removed from the search text before matching.
            eleText = Replace(eleText, vbLf, "")
            eleText = Replace(eleText, vbCr, "")

            Dim row As Integer = 2
            Dim Bau As Integer = 0

            For Each Element As bpEleKat.ClassInnerItem In Me._ElementKatalog.ElementCache
                Bau = InStr(UCase(Element.Kurztext), "BAU")

                HITEXT = False
                ' With both filters set, an element must have the given type, must not be a
                ' Position or Ueberschrift, and must either contain the text in its Kurztext or
                ' have a Nummer that starts with it, ignoring case. Example: text "ab" matches
                ' Nummer "AB12".
                If eleTyp <> "" And eleText <> "" Then
                    If Element.Typ = eleTyp And Element.Typ <> bpEleKat.ClassElementTyp.Position And Element.Typ <> bpEleKat.ClassElementTyp.Ueberschrift _
                        And (InStr(UCase(Element.Kurztext), UCase(eleText)) > 0 Or ModBpIniNET.Left(UCase(Element.Nummer), Len(eleText)) = UCase(eleText)) Then
                        HITEXT = True
                    End If

                Else
                    ' With one filter set, a type alone matches every element of that type,
                    ' Position and Ueberschrift included, while text alone applies the text rule.
                    ' With neither set, nothing matches.
                    If eleTyp <> "" AndAlso (Element.Typ = eleTyp) Then
                        HITEXT = True
                    ElseIf eleText <> "" And Element.Typ <> bpEleKat.ClassElementTyp.Position And Element.Typ <> bpEleKat.ClassElementTyp.Ueberschrift _
                        And (InStr(UCase(Element.Kurztext), UCase(eleText)) > 0 Or ModBpIniNET.Left(UCase(Element.Nummer), Len(eleText)) = UCase(eleText)) Then
                        HITEXT = True
                    End If
                End If

                If HITEXT Then
                    Me.Rows.Count += 1
                    ' A match is shown at level 1 through its first container, and its children
                    ' are added at level 2.
                    Me.FillRowData(CType(Element, bpEleKat.ClassInnerBasis).Containers.First, Me.Rows.Count - 1, 1)

                    For Each Container As bpEleKat.ClassContainer In CType(Element, bpEleKat.ClassInnerBasis).Children
                        Me.FillGridRow(Container, Element, 2, True)
                    Next
                End If
            Next

            ' Any exception ends the fill silently; Redraw is still restored afterwards.
            Me.CollapseNodes(2)
        Catch ex As Exception
        End Try

        Me.Redraw = True
    End Sub

    Public Sub CollapseNodes(Optional ByVal startRow As Integer = 3)

        ' Hides the start element's row, so its children appear as top-level nodes.
        Me.Rows(1).Visible = False

        For i As Integer = startRow To Me.Rows.Count - 1
            Me.Rows(i).Node.Collapsed = True
        Next

    End Sub

End Class
