' Shows a catalog as a tree grid and keeps that grid in step with the ClassElementKatalog model
' behind it. Each row carries a GUID cell, and GetElement and the Get*Element helpers use it to
' map a row back to its container. Every edit path (add, paste, drag/drop, delete) follows the
' same order: change the model, save it, turn Redraw off, rebuild the affected parent's subtree
' with RefreshGridElement, recompute prices with UpdatePreis, turn Redraw back on and raise
' ElementNeedsRefresh. The ElementKatalog, Settings, Images and clsClip properties must be
' assigned before rows are filled or edited, because nearly every method reads them.
Imports bpEleKatBase.bpEleKat
Imports C1.Win.C1FlexGrid

' Klasse, welche die Oberfläche für einen Katalog darstellt
Public Class ElementKatalogGrid
    Inherits Qualevia.AldeTra.Allgemein.SolteVik.SolteVik

    ' Variablen, welche die Default-Werte wie z.B. die Mehrwertssteuer aufnehmen
    Protected _Settings As ClassSettings
    ''' <summary>
    ''' The model behind the grid; every GUID cell is resolved through GetContainer on this object,
    ''' so it must be set before any fill, refresh or edit.
    ''' </summary>
    Protected _ElementKatalog As ClassElementKatalog
    ''' <summary>
    ''' Icons keyed by element type; setNodeImage looks up the type and also the type with
    ''' "selected" appended.
    ''' </summary>
    Protected _Images As ImageList

    ''' <summary>
    ''' Created and styled in the constructor and assigned per row by FillRowData depending on the
    ''' element's type and status.
    ''' </summary>
    Protected _rowstyleUeberschrift, _rowstyleKatalogname, _rowstyleEventualPosition As CellStyle

    ''' <summary>
    ''' Hidden from designer serialization; the clip object set here is read by the DragEnter and
    ''' StartDrag handlers, so it must be assigned before any drag starts.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property clsClip() As bp_Runtime.bp_Clip
        Set(value As bp_Runtime.bp_Clip)
            _clsClip = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the container cached by the BeforeRowColChange handler, not a fresh lookup of the
    ''' current row, so it can lag behind row moves made while Redraw was off.
    ''' </summary>
    Public Function SelectedElement() As ClassContainer
        Return _SelectedElement
    End Function
    ' Spaltenverkettung bei Suche nach Element in Flex
    ' Alternativ Umbenennung von Cols.Index

    Public Function GUIDCol() As Integer
        ' Yields -2 when no column named GUID exists, because the failing lookup is caught; later
        ' Rows(r)(GUIDCol) calls with -2 then throw and end up in their callers' catch blocks.
        GUIDCol = -2
        Try
            GUIDCol = Cols("GUID").Index
        Catch
            GUIDCol = -2
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GUIDCol for any column name: -2 when the lookup fails.
    ''' </summary>
    Public Function GetCol(ByVal name As String) As Integer
        GetCol = -2
        Try
            GetCol = Cols(name).Index
        Catch
            GetCol = -2
        End Try
    End Function

    ''' <summary>
    ''' Image list used for the tree-node icons; it shadows the base class member of the same name.
    ''' </summary>
    Public Overloads Property Images() As ImageList
        Get
            Return _Images
        End Get

        Set(ByVal Value As ImageList)
            _Images = Value
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Settings() As ClassSettings
        Get
            Return _Settings
        End Get
        Set(ByVal Value As ClassSettings)
            _Settings = Value
        End Set
    End Property
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ElementKatalog() As ClassElementKatalog
        Get
            Return _ElementKatalog
        End Get
        Set(ByVal Value As ClassElementKatalog)
            _ElementKatalog = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes one container into an existing row. Catalog and heading rows get the bold styles and
    ''' only Kurztext and GUID; group rows get Kurztext, GUID and Nummer; all other rows get every
    ''' visible column through reflection. Any exception is swallowed, so a row can be left partly
    ''' filled.
    ''' </summary>
    Public Overridable Sub FillRowData(ByRef ei As ClassContainer, ByVal RowNr As Integer, Optional level As Integer = -1)
        Try
            If ei.Typ = ClassElementTyp.Katalog Then
                Rows(RowNr).Style = _rowstyleKatalogname
                For ncol As Integer = 0 To Cols.Count - 1
                    If Cols(ncol).Name = "Kurztext" Then
                        Me(RowNr, ncol) = ei.Kurztext
                    ElseIf Cols(ncol).Name = "GUID" Then
                        Me(RowNr, ncol) = CType(ei, ClassContainerBasis).GUID
                    End If
                Next
            ElseIf ei.Typ = ClassElementTyp.Ueberschrift Then
                Rows(RowNr).Style = _rowstyleUeberschrift
                For ncol As Integer = 0 To Cols.Count - 1
                    If Cols(ncol).Name = "Kurztext" Then
                        Me(RowNr, ncol) = ei.Kurztext
                    ElseIf Cols(ncol).Name = "GUID" Then
                        Me(RowNr, ncol) = CType(ei, ClassContainerBasis).GUID
                    End If
                Next
            ElseIf TypeOf CType(ei, ClassContainerBasis).Item Is ClassInnerGruppe Then
                For ncol As Integer = 0 To Cols.Count - 1
                    If Cols(ncol).Name = "Kurztext" Then
                        Me(RowNr, ncol) = ei.Kurztext
                    ElseIf Cols(ncol).Name = "GUID" Then
                        Me(RowNr, ncol) = CType(ei, ClassContainerBasis).GUID
                    ElseIf Cols(ncol).Name = "Nummer" Then
                        Me(RowNr, ncol) = ei.Nummer
                    End If
                Next
            Else
                ' Eventual and alternative positions are drawn grey through the style created in
                ' the constructor.
                If (ei.PosStatus = ClassPosstatus.Eventualposition) Or (ei.PosStatus = ClassPosstatus.Alternativposition) Then
                    Rows(RowNr).Style = _rowstyleEventualPosition
                Else
                    ' Clears any style left from an earlier fill, for example when a refreshed row
                    ' used to hold a heading.
                    Rows(RowNr).Style = Nothing
                End If
                For ncol As Integer = 0 To Cols.Count - 1
                    Dim name As String = Cols(ncol).Name
                    ' Each visible column name must match a public property of the container type,
                    ' because the value is read by reflection. GUID is filled even when hidden,
                    ' since all row-to-container lookups depend on it. If a property is missing,
                    ' GetProperty yields Nothing and the exception stops filling the rest of that
                    ' row.
                    If (name <> "FIXED") And (Cols(ncol).Visible Or name = "GUID") Then
                        Me.SetData(RowNr, ncol, ei.GetType().GetProperty(name).GetValue(ei, Nothing))
                    End If
                Next
            End If
            ' The default of -1 leaves the tree structure and icon alone; the content-only refresh
            ' methods rely on this.
            If level > -1 Then
                Dim rowNode As Node
                With Rows(RowNr)
                    .IsNode = True
                    rowNode = .Node
                    rowNode.Level = level
                    ' The icon is always set in its unselected form here.
                    Me.setNodeImage(CType(ei, ClassContainerBasis).Item, rowNode, False)
                End With
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends a container and, recursively, all its children at the end of the grid, each child
    ''' one level deeper. With cutAtElementLevel set, children of a ClassInnerElement are not shown;
    ''' a single "_DummyNode_" row is appended in their place.
    ''' </summary>
    Public Sub FillGridRow(ByRef ei As ClassContainer, ByRef parentei As ClassInnerItem, level As Integer, cutAtElementLevel As Boolean)
        Try

            ' True when cutting is off, or when the parent is not a ClassInnerElement; otherwise
            ' this container is replaced by the placeholder.
            If (cutAtElementLevel = False) Or (cutAtElementLevel AndAlso TypeOf parentei IsNot ClassInnerElement) Then
                Rows.Count += 1
                FillRowData(ei, Rows.Count - 1, level)
                ' The container's item must be a ClassInnerBasis; otherwise the cast throws and
                ' the subtree stops here.
                For Each eiChild In CType(CType(ei, ClassContainerBasis).Item, ClassInnerBasis).Children
                    Call FillGridRow(eiChild, CType(ei, ClassContainerBasis).Item, level + 1, cutAtElementLevel)
                Next
            Else
                ' Compares with the last row so that several children of one element produce only
                ' one placeholder. Example: an element with three children adds the placeholder
                ' for the first child, and the other two find it already there.
                If cutAtElementLevel AndAlso Me(Rows.Count - 1, GetCol("Kurztext")) <> "_DummyNode_" Then
                    Rows.Count += 1
                    Me(Rows.Count - 1, GetCol("Kurztext")) = "_DummyNode_"
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inserting variant used by the refresh methods. rowNr is ByRef and is advanced after each
    ''' inserted row, so descendants follow their parent in order and the caller ends up just past
    ''' the subtree. Example: inserting at row 5 an item with two leaf children fills rows 5, 6 and
    ''' 7 and leaves rowNr at 8.
    ''' </summary>
    Public Sub FillGridRow(ByRef rowNr As Integer, ByRef ei As ClassContainer, ByRef parentei As ClassInnerItem, level As Integer, cutAtElementLevel As Boolean)
        Try
            If (cutAtElementLevel = False) Or (cutAtElementLevel AndAlso TypeOf parentei IsNot ClassInnerElement) Then
                Rows.Insert(rowNr)
                FillRowData(ei, rowNr, level)
                rowNr = rowNr + 1
                For Each eiChild In CType(CType(ei, ClassContainerBasis).Item, ClassInnerBasis).Children
                    Call FillGridRow(rowNr, eiChild, CType(ei, ClassContainerBasis).Item, level + 1, cutAtElementLevel)
                Next
            Else
                ' rowNr is not advanced after the placeholder is inserted, so the next sibling
                ' finds it at rowNr and adds no second one.
                If cutAtElementLevel AndAlso Me(rowNr, GetCol("Kurztext")) <> "_DummyNode_" Then
                    Rows.Insert(rowNr)
                    Me(rowNr, GetCol("Kurztext")) = "_DummyNode_"
                End If
            End If
        Catch
        End Try
    End Sub

    ' Setzt das Image für einen Knoten entsprechend seiner Zugehörigkeit

#Region "Global"
    ''' <summary>
    ''' Puts an icon on a tree node, but only while the tree column is Nummer. A type with its own
    ''' image gets that image (or its "selected" variant). Groups and catalogs without their own
    ''' image fall back to the TITEL images, and other items without a type get no icon.
    ''' </summary>
    Friend Sub setNodeImage(ei As ClassInnerItem, NodeFlex As Node, Optional selected As Boolean = False)
        Try
            If Me.Tree.Column <> Me.GetCol("Nummer") Then
                Exit Sub
            End If
            If ei.Typ <> "" Then
                If selected Then
                    ' Only the plain type key is checked, while the "selected" key is read.
                    If _Images.Images.ContainsKey(ei.Typ) Then
                        NodeFlex.Image = _Images.Images(ei.Typ + "selected")
                    ElseIf TypeOf ei Is ClassInnerGruppe Or ei.Typ = ClassElementTyp.Katalog Then
                        NodeFlex.Image = _Images.Images.Item("TITELselected")
                    End If
                Else
                    If _Images.Images.ContainsKey(ei.Typ) Then
                        NodeFlex.Image = _Images.Images(ei.Typ)
                    ElseIf TypeOf ei Is ClassInnerGruppe Or ei.Typ = ClassElementTyp.Katalog Then
                        NodeFlex.Image = _Images.Images.Item("TITEL")
                    End If
                End If
            Else
                If TypeOf ei Is ClassInnerGruppe Or ei.Typ = ClassElementTyp.Katalog Then
                    If selected Then
                        NodeFlex.Image = _Images.Images.Item("TITELselected")
                    Else
                        NodeFlex.Image = _Images.Images.Item("TITEL")
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the Preis cell of every data row from its container, starting at 1 to skip the
    ''' header row. Heading and group rows are left alone, and placeholder rows are skipped because
    ''' GetElement returns Nothing for an empty GUID cell. A grid without a Preis column throws on
    ''' the first priced row and updates nothing further.
    ''' </summary>
    Overridable Sub UpdatePreis()
        Try
            For i As Integer = 1 To Rows.Count - 1
                Dim cPos As ClassContainer
                cPos = GetElement(i)
                If cPos IsNot Nothing AndAlso Not (TypeOf cPos.Item Is ClassInnerUeberschrift Or TypeOf cPos.Item Is ClassInnerGruppe) Then
                    Me(i, Cols("Preis").Index) = cPos.Preis
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the tree on the Nummer column after the user reorders columns, because setNodeImage
    ''' draws icons only there.
    ''' </summary>
    Private Sub ElementKatalogGrid_AfterDragColumn(sender As Object, e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles Me.AfterDragColumn
        Try
            If Me.Tree.Column <> GetCol("Nummer") Then
                Me.Tree.Column = GetCol("Nummer")
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Caches the element under the new cursor row only while drawing is on, so row moves during a
    ''' rebuild (Redraw False) do not overwrite the cached selection.
    ''' </summary>
    Private Sub ElementKatalogGrid_BeforeRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles Me.BeforeRowColChange
        Try
            If Me.Redraw Then
                _SelectedElement = GetElement(e.NewRange.r1)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Accepts drags that carry a ClassCopyList from this control. Otherwise it reads the shared
    ''' clip area and accepts when the stored module name starts with "LBS". In every other case the
    ''' effect is left as it was.
    ''' </summary>
    Private Sub _flex_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        Try
            If e.Data.GetDataPresent(GetType(ClassCopyList)) Then
                e.Effect = DragDropEffects.All
            Else
                _clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.Area_EDV)
                If Strings.Left(_clsClip.sModul, 3) = "LBS" Then
                    e.Effect = DragDropEffects.All
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one element's subtree in place while keeping the selection and the collapsed state
    ''' of its direct children. The row is found by GUID from row 0, and ri &gt; 0 skips the header
    ''' as well as a failed search.
    ''' </summary>
    Public Sub RefreshGridElementByGUID(ElementGUID As String, Optional SelectElement As ClassContainer = Nothing)
        Try
            Dim ri As Integer
            ri = FindRow(ElementGUID, 0, GetCol("GUID"), True, True)
            If ri > 0 Then
                Dim selElement As ClassContainer = Nothing
                ' The selection is read before the rebuild because deleting and inserting rows
                ' shifts the indices.
                If Me.Selection.IsValid Then selElement = ElementKatalog.GetContainer(Rows(Me.Selection.r1)(GUIDCol))
                If SelectElement IsNot Nothing Then
                    selElement = SelectElement
                End If
                Dim emitem As ClassContainer = ElementKatalog.GetContainer(Rows(ri)(GUIDCol))
                Dim lvl As Integer = Rows(ri).Node.Level
                ' VB Collection keyed by child GUID, holding each direct child's Collapsed flag; a
                ' duplicate key throws before anything is deleted, so the grid stays unchanged.
                Dim coltst As New Collection
                ' The scan ends at the first row whose level is at or above the element's own,
                ' which marks the end of its subtree.
                For i As Integer = ri + 1 To Rows.Count - 1
                    If Rows(i).Node.Level <= lvl Then
                        Exit For
                    End If
                    If Rows(i).Node.Level = lvl + 1 Then
                        coltst.Add(Rows(i).Node.Collapsed, Rows(i)(GUIDCol))
                    End If
                Next
                Dim lastri As Integer = ri
                DeleteElementFromGridAt(ri)
                ' Reinserts the whole subtree at the same position and level. Cutting is off, so
                ' the parent argument has no effect here.
                FillGridRow(ri, emitem, CType(emitem, ClassContainerBasis).Item, lvl, False)
                ' Reselects the remembered element when the selection was lost, shrank to a single
                ' cell, or now points at a different container.
                If selElement IsNot Nothing AndAlso (Not Me.Selection.IsValid Or Me.Selection.IsSingleCell OrElse ElementKatalog.GetContainer(Rows(Me.Selection.r1)(GUIDCol)) IsNot selElement) Then
                    SelectElementByGUID(CType(selElement, ClassContainerBasis).GUID)
                End If
                ' Restores the collapsed flags by GUID; children that are new after the rebuild
                ' are not in the collection and keep their default.
                For i As Integer = lastri + 1 To Rows.Count - 1
                    If Rows(i).Node.Level <= lvl Then
                        Exit For
                    End If
                    If Rows(i).Node.Level = lvl + 1 AndAlso Rows(i)(GUIDCol) IsNot Nothing AndAlso coltst.Contains(Rows(i)(GUIDCol)) Then
                        Rows(i).Node.Collapsed = coltst(Rows(i)(GUIDCol))
                    End If
                Next
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Moves the cursor to the row with this GUID; a header match or a failed search (ri &lt;= 0)
    ''' changes nothing.
    ''' </summary>
    Public Sub SelectElementByGUID(GUID As String)
        Try
            Dim ri As Integer
            ri = FindRow(GUID, 0, GUIDCol, True, True)
            If ri > 0 Then
                Me.Select(ri, -1)
                Me.Row = ri
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' An element with exactly one container is refreshed through its GUID. Otherwise all rows
    ''' showing its number are refreshed; an element with no containers, or with more than one, and
    ''' an empty number is not refreshed at all.
    ''' </summary>
    Public Sub RefreshGridElement(element As ClassInnerItem, Optional selectElement As ClassContainer = Nothing)
        Try
            If element.Containers.Count = 1 Then
                RefreshGridElementByGUID(CType(element.Containers.Item(0), ClassContainerBasis).GUID, selectElement)
            ElseIf element.Nummer > "" Then
                ' Nummer > "" is a string comparison that holds for any non-empty number.
                RefreshGridElement(0, element.Nummer)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same rebuild as RefreshGridElementByGUID, but it finds rows by number from startrow and then
    ''' calls itself from the next row. In this way every row showing that number is rebuilt, and
    ''' the recursion depth equals the number of matches.
    ''' </summary>
    Public Sub RefreshGridElement(startrow As Integer, ElementNummer As String)
        Try
            Dim ri As Integer
            ri = FindRow(ElementNummer, startrow, GetCol("Nummer"), True, True)
            If ri > 0 Then
                Dim selElement As ClassContainer = Nothing
                If Me.Selection.IsValid Or Me.Selection.IsSingleCell Then selElement = ElementKatalog.GetContainer(Rows(Me.Selection.r1)(GUIDCol))
                Dim emitem As ClassContainer = ElementKatalog.GetContainer(Rows(ri)(GUIDCol))
                Dim lvl As Integer = Rows(ri).Node.Level
                Dim coltst As New Collection
                For i As Integer = ri + 1 To Rows.Count - 1
                    If Rows(i).Node.Level <= lvl Then
                        Exit For
                    End If
                    If Rows(i).Node.Level = lvl + 1 Then
                        coltst.Add(Rows(i).Node.Collapsed, Rows(i)(GUIDCol))
                    End If
                Next
                Dim lastri As Integer = ri
                DeleteElementFromGridAt(ri)
                FillGridRow(ri, emitem, CType(emitem, ClassContainerBasis).Item, lvl, False)
                If selElement IsNot Nothing AndAlso (Not Me.Selection.IsValid Or Me.Selection.IsSingleCell OrElse ElementKatalog.GetContainer(Rows(Me.Selection.r1)(GUIDCol)) IsNot selElement) Then
                    SelectElementByGUID(CType(selElement, ClassContainerBasis).GUID)
                End If
                For i As Integer = lastri + 1 To Rows.Count - 1
                    If Rows(i).Node.Level <= lvl Then
                        Exit For
                    End If
                    If Rows(i).Node.Level = lvl + 1 Then
                        If coltst.Contains(Rows(i)(GUIDCol)) Then
                            Rows(i).Node.Collapsed = coltst(Rows(i)(GUIDCol))
                        End If
                    End If
                Next
                ' Searches again from the row after the rebuilt element's first row, so later
                ' occurrences are found even though row counts changed.
                RefreshGridElement(ri + 1, ElementNummer)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites only the cell contents of every row with this number, without touching the tree, by
    ''' calling FillRowData without a level. UpdatePreis runs after each recursive step, so with two
    ''' matching rows the whole price column is rewritten twice.
    ''' </summary>
    Public Sub RefreshGridElementInhaltOnly(startrow As Integer, ElementNummer As String)
        Try
            Dim ri As Integer
            ri = FindRow(ElementNummer, startrow, GetCol("Nummer"), True, True)
            If ri > 0 Then
                Dim emitem As ClassContainer = ElementKatalog.GetContainer(Rows(ri)(GUIDCol))
                FillRowData(emitem, ri)
                RefreshGridElementInhaltOnly(ri + 1, ElementNummer)
                UpdatePreis()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Content-only refresh of the single row carrying this GUID, followed by a price update.
    ''' </summary>
    Public Sub RefreshGridElementInhaltOnlyByGUID(ElementGUID As String)
        Try
            Dim ri As Integer
            ri = FindRow(ElementGUID, 0, GetCol("GUID"), True, True)
            If ri > 0 Then
                Dim EinzelPos As ClassContainer = ElementKatalog.GetContainer(Rows(ri)(GUIDCol))
                FillRowData(EinzelPos, ri)
                UpdatePreis()
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Deletes the selected elements that are on the same level as the first selected row and are
    ''' not placeholders. It removes each one from the catalog and saves it, then rebuilds each
    ''' affected parent once and moves the cursor to the element above the selection.
    ''' </summary>
    Public Sub DeleteSelectedElements()
        Try
            Dim ParentNodeGUID As String
            Dim ei As ClassInnerItem
            Dim lvl As Integer
            ParentNodeGUID = ""

            lvl = Rows(Me.Selection.r1).Node.Level
            ei = Nothing
            ' The row above the selection's top (previous sibling or parent) is remembered by
            ' GUID, since row indices change during the rebuild.
            If Me.Selection.TopRow > 0 Then
                If GetPreviousElement(Me.Selection.TopRow, Rows(Me.Selection.TopRow).Node.Level) IsNot Nothing Then
                    ParentNodeGUID = CType(GetPreviousElement(Me.Selection.TopRow, Rows(Me.Selection.TopRow).Node.Level), ClassContainerBasis).GUID
                End If
            Else
                If GetPreviousElement(Me.Row, Rows(Me.Row).Node.Level) IsNot Nothing Then
                    ParentNodeGUID = CType(GetPreviousElement(Me.Row, Rows(Me.Row).Node.Level), ClassContainerBasis).GUID
                End If
            End If
            Dim lstElements As New List(Of ClassInnerItem)
            For Each r As C1.Win.C1FlexGrid.Row In Rows.Selected
                If r.Node.Level = lvl And r.Selected And Not r(GetCol("Kurztext")) = "_DummyNode_" Then

                    ' The parent is taken from the grid before any row is removed.
                    ei = GetTargetParentElement(r.Index, lvl)

                    ' Grid rows are not touched until after this loop, so r.Index still refers to
                    ' the same row for both the removal and the save.
                    ElementKatalog.RemoveElement(GetElement(r.Index))
                    ElementKatalog.SaveElementToDB(GetElement(r.Index))
                    ' Parents are gathered without duplicates, so deleting several siblings
                    ' rebuilds their parent only once.
                    If Not lstElements.Contains(ei) Then
                        lstElements.Add(ei)
                    End If

                End If
            Next
            For Each ei In lstElements
                Try
                    ' Redraw is switched off inside the inner Try and back on after it, so drawing
                    ' resumes even when the refresh throws.
                    Me.Redraw = False
                    RefreshGridElement(ei)
                    UpdatePreis()
                Catch
                End Try
                Me.Redraw = True
                SelectElementByGUID(ParentNodeGUID)
                RaiseEvent ElementNeedsRefresh(ei.Nummer)
            Next
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Removes a row together with all following deeper rows. Example: row 4 at level 1, rows 5 and
    ''' 6 at level 2 and row 7 at level 1 removes rows 4 to 6, which is three rows.
    ''' </summary>
    Private Sub DeleteElementFromGridAt(row As Integer)
        Try
            Dim start As Integer = row
            Dim [end] As Integer = row
            Dim level As Integer = Rows(row).Node.Level

            While ((([end] + 1) < Rows.Count) AndAlso (Rows(([end] + 1)).Node.Level > level))
                [end] += 1
            End While
            Rows.RemoveRange(start, [end] - start + 1)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Walks upward from row, that row included. The first row on the given level is the sibling to
    ''' insert after. Meeting a shallower row first means the insert goes at the start of that
    ''' parent, which gives Nothing. Row 0 is never examined.
    ''' </summary>
    Friend Function GetTargetAfterElement(row As Integer, level As Integer) As ClassContainer
        Try
            For i As Integer = row To 1 Step -1
                If Rows(i).Node.Level = level Then
                    Return ElementKatalog.GetContainer(Rows(i)(GUIDCol))
                ElseIf Rows(i).Node.Level < level Then
                    Return Nothing
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Type-based variant. Placeholder rows without GUID are skipped. A row whose type ranks
    ''' neither above nor below the new element's is the sibling to insert after. A row whose type
    ''' ranks above it is the parent, so there is no earlier sibling and the result is Nothing.
    ''' </summary>
    Friend Function GetTargetAfterElement(row As Integer, element As ClassInnerItem) As ClassContainer
        Try
            For i As Integer = row To 1 Step -1

                If (Not Rows(i)(GUIDCol) Is Nothing AndAlso Not ClassElementSubTyp.GreaterThan(CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item.Typ, element.Typ)) _
                And (Not ClassElementSubTyp.GreaterThan(element.Typ, CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item.Typ)) Then
                    Return ElementKatalog.GetContainer(Rows(i)(GUIDCol))
                ElseIf Not Rows(i)(GUIDCol) Is Nothing AndAlso ClassElementSubTyp.GreaterThan(CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item.Typ, element.Typ) Then
                    Return Nothing
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts one row above row and returns the first container at or above the given level,
    ''' meaning the previous sibling or else the parent.
    ''' </summary>
    Friend Function GetPreviousElement(row As Integer, level As Integer) As ClassContainer
        Try
            For i As Integer = row - 1 To 1 Step -1
                If Rows(i).Node.Level <= level Then
                    Return ElementKatalog.GetContainer(Rows(i)(GUIDCol))
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the inner item, not the container, of the first row at or above row that is
    ''' shallower than level; Nothing for top-level rows.
    ''' </summary>
    Friend Function GetTargetParentElement(row As Integer, level As Integer) As ClassInnerItem
        Try
            For i As Integer = row To 1 Step -1
                If Rows(i).Node.Level < level Then
                    Return CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Type-based variant: the first row upward whose type ranks above the element's type. The Try
    ''' sits inside the loop, so a row that fails is skipped and the search goes on instead of
    ''' ending.
    ''' </summary>
    Friend Function GetTargetParentElement(row As Integer, element As ClassInnerItem) As ClassInnerItem
        For i As Integer = row To 1 Step -1
            Try
                If (Not Rows(i)(GUIDCol) Is Nothing AndAlso ClassElementSubTyp.GreaterThan(CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item.Typ, element.Typ)) Then
                    Return CType(ElementKatalog.GetContainer(Rows(i)(GUIDCol)), ClassContainerBasis).Item
                End If
            Catch
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The default -2 stands for the current row. The result is the container of the nearest
    ''' shallower row above startRow.
    ''' </summary>
    Friend Function GetParentElement(Optional startRow As Integer = -2) As ClassContainer
        Try
            If startRow = -2 Then
                startRow = (Me.Row)
            End If
            For i As Integer = startRow To 1 Step -1
                If Rows(i).Node.Level < Rows(startRow).Node.Level Then
                    Return ElementKatalog.GetContainer(Rows(i)(GUIDCol))
                End If
            Next
        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the cursor and row selection to the nearest shallower row above; on a top-level row
    ''' nothing changes.
    ''' </summary>
    Friend Sub SelectParentElement()
        Try
            For i As Integer = Me.Row To 1 Step -1
                If Rows(i).Node.Level < Rows(Me.Row).Node.Level Then
                    Me.Row = i
                    Me.Select(i, -1)
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

    ' Standard-DragDrop
    Private Sub _flex_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        ' Drop handler. For an internal ClassCopyList it moves the elements when the drop target's
        ' parent is the list's own parent, after the user confirms; it refuses when that parent is
        ' the catalog's start item, and it copies otherwise. Foreign data is passed on through
        ' DragDropExternal.
        Dim CopyElementsList As ClassCopyList
        Try
            _cellDrop = GetCellRange(MouseRow, MouseCol)
            If _cellDrop.r1 > -1 AndAlso _cellDrop.c1 > -1 Then
                If e.Data.GetDataPresent(GetType(ClassCopyList)) Then
                    CopyElementsList = CType(e.Data.GetData(GetType(ClassCopyList)), ClassCopyList)
                    ' The parent under the drop row is resolved by the level recorded at copy
                    ' time. ParentElement is Nothing when the selection spanned several parents,
                    ' so such drags always copy.
                    If CopyElementsList.ParentElement IsNot Nothing AndAlso GetTargetParentElement(_cellDrop.r1, CopyElementsList.Level) Is CopyElementsList.ParentElement Then
                        If CopyElementsList.ParentElement IsNot CType(ElementKatalog.StartElement, ClassContainerBasis).Item Then
                            If MsgBox(ModAllgTranNet.Trt("Möchten Sie die gewählten Elemente wirklich verschieben?"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                e.Effect = DragDropEffects.Move
                            Else
                                e.Effect = DragDropEffects.None
                            End If
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                    Else
                        e.Effect = DragDropEffects.Copy
                    End If

                    If e.Effect = DragDropEffects.Move Then
                        ' The sibling to follow is read from the grid, which still shows the old
                        ' order. If that sibling is itself among the moved elements, IndexOf finds
                        ' it no longer in Children after the removal, giving -1 + 1 = 0, so the
                        ' block lands at the start.
                        Dim targetAfterElement As ClassContainer = GetTargetAfterElement(_cellDrop.r1, CopyElementsList.Level)
                        For Each ce As ClassContainer In CopyElementsList.ElementList
                            CType(CopyElementsList.ParentElement, ClassInnerBasis).Children.Remove(ce)
                        Next
                        ' Index 0 puts the block first when the drop row has no earlier sibling.
                        Dim index As Integer = 0
                        If targetAfterElement IsNot Nothing Then
                            index = CType(CopyElementsList.ParentElement, ClassInnerBasis).Children.IndexOf(targetAfterElement) + 1
                        End If
                        For Each ce As ClassContainer In CopyElementsList.ElementList
                            CType(CopyElementsList.ParentElement, ClassInnerBasis).Children.Insert(index, ce)
                            ' The next index is taken from the element just inserted, so the block
                            ' keeps its order. Example: moving A and B behind X at index 2 puts A
                            ' at 3 and B at 4.
                            index = CType(CopyElementsList.ParentElement, ClassInnerBasis).Children.IndexOf(ce) + 1
                        Next

                        ' The parent's children are marked dirty before the bulk save so that the
                        ' new order gets written.
                        _ElementKatalog.MarkElementChildrenContainerDirty(CopyElementsList.ParentElement)
                        _ElementKatalog.SaveElementeToDB()
                        Me.Redraw = False
                        Try
                            RefreshGridElement(CopyElementsList.ParentElement)
                            UpdatePreis()
                        Catch
                        End Try
                        Me.Redraw = True
                        RaiseEvent ElementNeedsRefresh(CopyElementsList.ParentElement.Nummer)
                    ElseIf e.Effect = DragDropEffects.Copy Then

                        ' For copies, target sibling and parent are resolved from the type of the
                        ' first dragged element, not from the level.
                        Dim targetAfterElement As ClassContainer = GetTargetAfterElement(_cellDrop.r1, CType(CopyElementsList.ElementList.First, ClassContainerBasis).Item)
                        Dim targetParentElement As ClassInnerItem = GetTargetParentElement(_cellDrop.r1, CType(CopyElementsList.ElementList.First, ClassContainerBasis).Item)

                        ' Add New Items
                        For Each ce As ClassContainer In CopyElementsList.ElementList
                            ' Nur wenn es sich nicht um das Nullelement handelt:
                            If ElementKatalog.IsInsertAllowed(CType(ce, ClassContainerBasis).Item, targetParentElement) Then
                                Dim NewElement As ClassContainer
                                ' Shallow copies clone the item and give new numbers only to
                                ' ClassInnerElement clones. Deep copies clone the whole subtree
                                ' and renumber it. Any other mode inserts the original item object
                                ' itself.
                                If _Settings.DragDropMode = ClassSettings.CopyModes.Shallow Then
                                    Dim ieClone As ClassInnerItem = CType(CType(ce, ClassContainerBasis).Item.Clone, ClassInnerItem)
                                    If TypeOf (ieClone) Is ClassInnerElement Then
                                        ieClone.Nummer = _ElementKatalog.GetNewNumberForCopy(ieClone.Nummer)
                                    End If

                                    NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, ieClone)
                                    ElementKatalog.AddElementToCacheDeep(NewElement)
                                ElseIf _Settings.DragDropMode = ClassSettings.CopyModes.Deep Then
                                    'Nur Elemente können deep kopiert werden
                                    Dim ieDeepClone As ClassInnerItem = CType(CType(ce, ClassContainerBasis).Item.DeepClone, ClassInnerItem)
                                    _ElementKatalog.GetNewNumberDeep(ieDeepClone) 'Neue Nummern bei deep vergeben
                                    NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, ieDeepClone)
                                    ElementKatalog.AddElementToCacheDeep(NewElement)
                                Else
                                    NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, CType(ce, ClassContainerBasis).Item)
                                End If
                                ' Each copy becomes the anchor for the next, so the copies appear
                                ' in drag order.
                                targetAfterElement = NewElement
                            End If
                        Next
                        _ElementKatalog.SaveElementeToDB()
                        Me.Redraw = False
                        Try
                            RefreshGridElement(targetParentElement)
                            UpdatePreis()
                        Catch
                        End Try
                        Me.Redraw = True
                        RaiseEvent ElementNeedsRefresh(targetParentElement.Nummer)
                    End If
                Else
                    ' Hier andere Möglichkeiten Text, neues Element von extern etc.
                    RaiseEvent DragDropExternal(_cellDrop.r1)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub _flex_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Records where the mouse was pressed and the cell under it.
        _ptDown = New Point(e.X, e.Y)
        _cellDrag = GetCellRange(MouseRow, MouseCol)
    End Sub

    ''' <summary>
    ''' Nothing for negative rows, rows with an empty GUID cell (header and placeholders) and any
    ''' failed lookup.
    ''' </summary>
    Public Function GetElement(rowNr As Integer) As ClassContainer
        Try
            Dim ei As ClassContainer = Nothing
            If (rowNr >= 0) AndAlso Rows(rowNr)(GUIDCol) IsNot Nothing Then
                ei = _ElementKatalog.GetContainer(CStr(Rows(rowNr)(GUIDCol)))
            End If
            Return ei
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts a heading next to the current row's container under that row's parent. On a
    ''' top-level row the current item itself becomes the parent. After the rebuild it finds the new
    ''' heading by GUID and opens the Kurztext editor on it.
    ''' </summary>
    Friend Sub AddUeberschrift()
        Try
            Dim cei As ClassContainer = GetElement(Me.Row)
            Dim targetParentElement As ClassInnerItem = GetTargetParentElement(Me.Row, Me.Rows(Me.Row).Node.Level)
            If targetParentElement Is Nothing Then
                targetParentElement = cei.Item
            End If
            Dim c As ClassContainer = _ElementKatalog.AddNewUeberschriftToKatalog(targetParentElement, cei)
            _ElementKatalog.SaveElementToDB(c)
            Me.Redraw = False
            Try
                RefreshGridElement(targetParentElement)
            Catch
            End Try
            Me.Redraw = True
            RaiseEvent ElementNeedsRefresh(targetParentElement.Nummer)
            Dim ri As Integer
            ri = FindRow(CType(c, ClassContainerBasis).GUID, 0, GetCol("GUID"), True, True)
            StartEditing(ri, Cols("Kurztext").Index)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inserts next to the current row by type rank. When the current row is itself a
    ''' ClassInnerElement, the new item instead becomes its next sibling under its parent row. The
    ''' new container is passed to the refresh so that it ends up selected.
    ''' </summary>
    Friend Sub AddElementSameLevel(newElement As ClassInnerItem)
        Dim TargetRow As Integer = Me.Row
        Try

            Dim targetAfterElement As ClassContainer = GetTargetAfterElement(TargetRow, newElement)
            Dim targetParentElement As ClassInnerItem = GetTargetParentElement(TargetRow, newElement)

            If TypeOf (CType(GetElement(TargetRow), ClassContainerBasis).Item) Is ClassInnerElement Then
                targetParentElement = CType(GetParentElement(TargetRow), ClassContainerBasis).Item
                targetAfterElement = GetElement(TargetRow)
            End If

            If ElementKatalog.IsInsertAllowed(newElement, targetParentElement) Then
                Dim c As ClassContainer = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, newElement)
                _ElementKatalog.SaveElementToDB(c)
                Me.Redraw = False
                Try
                    RefreshGridElement(targetParentElement, c)
                    UpdatePreis()
                Catch
                End Try

                Me.Redraw = True
                RaiseEvent ElementNeedsRefresh(targetParentElement.Nummer)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Like AddElementSameLevel but always places the item by type rank. It has no outer Try, so
    ''' failures in the lookup or insert reach the caller.
    ''' </summary>
    Friend Sub AddElement(newElement As ClassInnerItem)
        Dim TargetRow As Integer = Me.Row

        Dim targetAfterElement As ClassContainer = GetTargetAfterElement(TargetRow, newElement)
        Dim targetParentElement As ClassInnerItem = GetTargetParentElement(TargetRow, newElement)
        If ElementKatalog.IsInsertAllowed(newElement, targetParentElement) Then
            Dim c As ClassContainer = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, newElement)
            _ElementKatalog.SaveElementToDB(c)
            Me.Redraw = False
            Try
                RefreshGridElement(targetParentElement, c)
                UpdatePreis()
            Catch
            End Try
            Me.Redraw = True
            RaiseEvent ElementNeedsRefresh(targetParentElement.Nummer)
        End If
    End Sub

    ''' <summary>
    ''' The default -2 uses the top of the selection as target row. The target is resolved from the
    ''' list's highest type. With CreateNewElement the items are cloned by Settings.CopyMode
    ''' (Shallow, anything else deep); without it, the listed items are inserted as they are. The
    ''' last new GUID is selected after the rebuild.
    ''' </summary>
    Friend Sub PasteElements(CopyElementsList As ClassCopyList, Optional CreateNewElement As Boolean = False, Optional TargetRow As Integer = -2)
        Try

            If Selection.IsValid Or (Selection.IsSingleCell And CopyElementsList IsNot Nothing AndAlso CopyElementsList.ElementList IsNot Nothing) Then
                If TargetRow = -2 Then
                    TargetRow = Selection.r1
                End If
                Dim targetAfterElement As ClassContainer = GetTargetAfterElement(TargetRow, CopyElementsList.MaxTyp)
                Dim targetParentElement As ClassInnerItem = GetTargetParentElement(TargetRow, CopyElementsList.MaxTyp)
                'Kann später SelecteElementById ausgewertet werden, um den Focus korrekt zu setzen
                Dim lastGUID As String = ""

                For Each ci As ClassContainer In CopyElementsList.ElementList
                    ' Nur wenn es sich nicht um das Nullelement handelt:
                    If ElementKatalog.IsInsertAllowed(CType(ci, ClassContainerBasis).Item, targetParentElement) Then
                        Dim NewElement As ClassContainer
                        If CreateNewElement Then
                            If _Settings.CopyMode = ClassSettings.CopyModes.Shallow Then
                                Dim ixe As ClassInnerItem = CType(CType(ci, ClassContainerBasis).Item.Clone, ClassInnerItem)
                                If TypeOf (ixe) Is ClassInnerElement Then
                                    ixe.Nummer = _ElementKatalog.GetNewNumberForCopy(ixe.Nummer)
                                End If
                                NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, ixe)
                                ElementKatalog.AddElementToCacheDeep(NewElement)
                                lastGUID = CType(NewElement, ClassContainerBasis).GUID
                            Else
                                'Deep
                                'Nur Elemente können deep kopiert werden
                                Dim ixe As ClassInnerItem = CType(CType(ci, ClassContainerBasis).Item.DeepClone, ClassInnerItem)
                                _ElementKatalog.GetNewNumberDeep(ixe) 'Neue Nummern bei deep vergeben
                                NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, ixe)
                                ElementKatalog.AddElementToCacheDeep(NewElement)
                            End If
                        Else 'Clone von ReadElementsFromClipboard()
                            NewElement = ElementKatalog.AddNewObjectToKatalog(targetParentElement, targetAfterElement, CType(ci, ClassContainerBasis).Item)
                        End If
                        lastGUID = CType(NewElement, ClassContainerBasis).GUID
                        targetAfterElement = NewElement
                    End If
                Next
                _ElementKatalog.SaveElementeToDB()
                Redraw = False
                Try
                    RefreshGridElement(targetParentElement)
                    UpdatePreis()
                Catch
                End Try
                Redraw = True
                If lastGUID <> "" Then
                    SelectElementByGUID(lastGUID)
                End If
                If targetParentElement IsNot Nothing Then
                    RaiseEvent ElementNeedsRefresh(targetParentElement.Nummer)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nothing when the selection is invalid. In row selection mode only the first selected row is
    ''' returned; otherwise all selected rows on the first row's level are returned, placeholders
    ''' excluded.
    ''' </summary>
    Friend Function GetAllSelectedInnerElements() As List(Of ClassInnerItem)
        ' z.B. für F4 (damit kann unterschieden werden, ob alle Positionen ausgeschrieben werden sollen oder nicht)
        Dim ePosList As List(Of ClassInnerItem)

        If Me.Selection.IsValid = False Then
            Return Nothing
        End If

        ePosList = New List(Of ClassInnerItem)
        Dim anylevel As Integer = Rows(Me.Selection.r1).Node.Level
        If SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
            ePosList.Add(CType(GetElement(Me.Selection.r1), ClassContainerBasis).Item)
        Else
            For Each r As C1.Win.C1FlexGrid.Row In Rows.Selected
                If r.Node.Level = anylevel And r.Selected And Not r(GetCol("Kurztext")) = "_DummyNode_" Then
                    ePosList.Add(CType(GetElement(r.Index), ClassContainerBasis).Item)
                End If
            Next
        End If
        Return ePosList

    End Function

    ''' <summary>
    ''' Same collection as GetAllSelectedInnerElements, but Nothing unless the first selected row
    ''' holds a ClassInnerElement.
    ''' </summary>
    Friend Function GetSelectedInnerElements() As List(Of ClassInnerItem)
        ' z.B. für F4 (damit kann unterschieden werden, ob alle Positionen ausgeschrieben werden sollen oder nicht)
        Dim ePosList As List(Of ClassInnerItem)

        If Me.Selection.IsValid = False OrElse Not TypeOf (CType(GetElement(Me.Selection.r1), ClassContainerBasis).Item) Is ClassInnerElement Then
            Return Nothing
        End If

        ePosList = New List(Of ClassInnerItem)
        Dim anylevel As Integer = Rows(Me.Selection.r1).Node.Level
        If SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
            ePosList.Add(CType(GetElement(Me.Selection.r1), ClassContainerBasis).Item)
        Else
            For Each r As C1.Win.C1FlexGrid.Row In Rows.Selected
                If r.Node.Level = anylevel And r.Selected And Not r(GetCol("Kurztext")) = "_DummyNode_" Then
                    ePosList.Add(CType(GetElement(r.Index), ClassContainerBasis).Item)
                End If
            Next
        End If
        Return ePosList

    End Function

    ''' <summary>
    ''' The first selected row must hold an element or a heading. The same-level selected rows are
    ''' collected, and the shared parent is kept only when every row has the same one. The drop
    ''' handler uses that parent to choose between move and copy.
    ''' </summary>
    Friend Function GetElementsForCopy() As ClassCopyList
        Try
            If Not (Me.Selection.IsValid AndAlso (TypeOf (CType(GetElement(Me.Selection.r1), ClassContainerBasis).Item) Is ClassInnerElement Or CType(GetElement(Me.Selection.r1), ClassContainerBasis).Item.Typ = ClassElementTyp.Ueberschrift)) Then
                Return Nothing
            End If
            Dim CopyElementsList As New List(Of ClassContainer)
            Dim anylevel As Integer = Rows(Me.Selection.r1).Node.Level
            Dim anyTargetElement As ClassInnerItem = Nothing
            Dim targetElementStatus As Boolean = True
            For Each r As C1.Win.C1FlexGrid.Row In Rows.Selected
                If r.Node.Level = anylevel And r.Selected And Not r(GetCol("Kurztext")) = "_DummyNode_" Then
                    ' Unterschiede des Targets beachten
                    CopyElementsList.Add(GetElement(r.Index))
                    If anyTargetElement Is Nothing Then
                        anyTargetElement = GetTargetParentElement(r.Index, anylevel)
                    Else
                        ' Any second parent clears the status flag, and the list then carries
                        ' Nothing as its parent.
                        If anyTargetElement IsNot GetTargetParentElement(r.Index, anylevel) Then
                            targetElementStatus = False
                        End If
                    End If
                End If
            Next
            If targetElementStatus = False Then
                anyTargetElement = Nothing
            End If
            Dim clp As New ClassCopyList(CopyElementsList, anylevel, anyTargetElement)
            Return clp
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates the three named row styles; the bold fonts derive from the control's font as it is
    ''' at construction time.
    ''' </summary>
    Public Sub New()
        _rowstyleUeberschrift = Styles.Add("RowUeberschrift")
        _rowstyleUeberschrift.Font = New Drawing.Font(Font, FontStyle.Bold)
        _rowstyleKatalogname = Styles.Add("RowKatalog")
        _rowstyleKatalogname.Font = New Drawing.Font(Font, FontStyle.Bold)
        _rowstyleEventualPosition = Styles.Add("RowEventual")
        _rowstyleEventualPosition.ForeColor = Drawing.Color.Gray
    End Sub

#End Region

#Region "Events"

#End Region

#Region "Mehrfachselektion"

    ''' <summary>
    ''' Puts the selected visible cells on the clipboard as tab-separated text.
    ''' </summary>
    Public Sub SetSelectionToClipboard()
        Clipboard.SetDataObject(GetClipDataModified)
    End Sub

    ''' <summary>
    ''' Rows are ended by CR only and cells are joined by tabs; column 0 and hidden rows or columns
    ''' are left out, and empty cells add nothing. Example: a row with visible cells "A" and "B"
    ''' gives "A", tab, "B", CR.
    ''' </summary>
    Private Function GetClipDataModified() As String
        Dim cliptext As String = ""
        Dim firstcol As Boolean = True
        For Each row As C1.Win.C1FlexGrid.Row In Rows.Selected
            If row.IsVisible Then
                firstcol = True
                For Each col As C1.Win.C1FlexGrid.Column In Cols
                    If col.IsVisible And col.Index > 0 Then
                        Try
                            If firstcol = False Then
                                cliptext += ControlChars.Tab
                            Else
                                firstcol = False
                            End If
                            If Me.GetData(row.Index, col.Index) IsNot Nothing Then
                                cliptext += Me.GetData(row.Index, col.Index).ToString
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                cliptext += ControlChars.Cr
            End If
        Next
        Return cliptext
    End Function
#End Region

#Region "Copypaste"
    ''' <summary>
    ''' Starts a drag only when GetElementsForCopy yields a list. It writes the GUIDs under this
    ''' module's tag into the shared clip area, then drags a DataObject that carries both the typed
    ''' copy list, which DragEnter and DragDrop recognise, and the tab-separated text.
    ''' </summary>
    Private Sub ElementKatalogGrid_StartDrag(sender As Object, e As DragEventArgs) Handles Me.StartDrag
        Try
            Dim elements As ClassCopyList = GetElementsForCopy()
            If elements IsNot Nothing Then
                _clsClip.Clear(bp_Runtime.enumCLIP_DeleteArea.Area_All)
                _clsClip.eAction = bp_Runtime.enumCLIP_Action.CLIP_ACT_Copy
                _clsClip.sModul = STR_ELEMENTENET
                Dim GUIDs As String = elements.GetGUIDs
                _clsClip.sTag = GUIDs
                _clsClip.SetData(bp_Runtime.enumCLIP_StorageArea.Area_EDV)
                Dim d As New DataObject(elements)
                d.SetData(GetClipDataModified())
                DoDragDrop(d, DragDropEffects.All)
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch
        End Try
    End Sub

#End Region
#Region "Events"
    ''' <summary>
    ''' Subscribers are told which numbered element needs its content redrawn elsewhere.
    ''' </summary>
    Public Event ElementInhaltOnlyNeedsRefresh(ByVal Nummer As String)
    Public Event ElementInhaltOnlyNeedsRefreshGUID(ByVal GUID As String)
    Public Event ElementNeedsRefresh(ByVal Nummer As String)
    Public Event DragDropExternal(ByVal targetRow As Integer)

    ''' <summary>
    ''' These Friend methods let other classes in the assembly raise the content-refresh events.
    ''' </summary>
    Friend Sub NotifyElementInhaltOnlyNeedsRefresh(nummer As String)
        RaiseEvent ElementInhaltOnlyNeedsRefresh(nummer)
    End Sub
    Friend Sub NotifyElementInhaltOnlyNeedsRefreshGUID(GUID As String)
        RaiseEvent ElementInhaltOnlyNeedsRefreshGUID(GUID)
    End Sub

    ''' <summary>
    ''' Blocks edits while the cursor is on the header. A changed Nummer, headings aside, must be
    ''' free in the catalog. A changed Preis on a position stamps PreisDatum and, when edited
    ''' through a combo box, stores the chosen price column. Any exception cancels the edit.
    ''' </summary>
    Private Sub ElementKatalogGrid_ValidateEdit(sender As Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles Me.ValidateEdit
        Dim attachName As String = Cols(e.Col).Name
        Dim attachGUID As Object = Me(e.Row, GUIDCol)

        If Me.Row = 0 Then
            e.Cancel = True
            Exit Sub
        End If
        Dim x As ClassContainer = _ElementKatalog.GetContainer(CStr(attachGUID))
        Try
            If (attachName = "Nummer" And Not TypeOf CType(x, ClassContainerBasis).Item Is ClassInnerUeberschrift) Then
                If Editor.Text <> Me(e.Row, e.Col) Then
                    If Not _ElementKatalog.IsNumberFree(Editor.Text) Then
                        MsgBox("Die eingegebene Nummer ist bereits vergeben, bitte eine andere Nummer wählen!", MsgBoxStyle.Critical)
                        e.Cancel = True
                    End If
                End If
            ElseIf attachName = "Preis" And TypeOf CType(x, ClassContainerBasis).Item Is ClassInnerPosition Then
                If Editor.Text <> Me(e.Row, e.Col) Then
                    If TypeOf (Editor) Is C1.Win.C1List.C1Combo AndAlso CType(Editor, C1.Win.C1List.C1Combo).SelectedIndex > -1 Then
                        ' The combo index is zero-based and the price column one-based: choosing
                        ' the second entry (index 1) stores column 2.
                        If x.Preisspalte <> CType(Editor, C1.Win.C1List.C1Combo).SelectedIndex + 1 Then
                            x.Preisspalte = CType(Editor, C1.Win.C1List.C1Combo).SelectedIndex + 1
                        End If
                    End If
                    x.PreisDatum = Now
                End If
            End If
        Catch
            e.Cancel = True
        End Try
    End Sub
#End Region

    Private Sub ElementKatalogGrid_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
        ' Falls benötigt, hier die Anzeige wegen erlaubtem oder nicht erlaubtem Verschieben setzen.
    End Sub

    ''' <summary>
    ''' Row 0 is the header and cannot be edited.
    ''' </summary>
    Private Sub ElementKatalogGrid_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.StartEdit
        If Me.Row = 0 Then
            e.Cancel = True
        End If
    End Sub


    Private CopyElementsList As New List(Of ClassInnerItem)
    ''' <summary>
    ''' Written by BeforeRowColChange and returned by SelectedElement.
    ''' </summary>
    Private _SelectedElement As ClassContainer
    Private _ptDown As Point
    ''' <summary>
    ''' Set through the write-only clsClip property.
    ''' </summary>
    Private _clsClip As bp_Runtime.bp_Clip
    Private _cellDrag As C1.Win.C1FlexGrid.CellRange
    Private _cellDrop As C1.Win.C1FlexGrid.CellRange
    ''' <summary>
    ''' Module tag written into the shared clip when a drag starts.
    ''' </summary>
    Private Const STR_ELEMENTENET As String = "ELEMENTENET"

End Class
