' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): the grid control. Written
' from the suite's callers, not from the maker's code. This file holds the cells, rows, columns,
' styles, selection and the events; painting, mouse and keys are in C1FlexGridBase.View.vb, cell
' editing in C1FlexGridBase.Edit.vb, binding, files, sorting and the clipboard in
' C1FlexGridBase.Data.vb.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    ''' <summary>An owner-drawn grid of cells with fixed, frozen and scrollable rows and columns.</summary>
    Partial Public Class C1FlexGridBase
        Inherits Control

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _tree As GridTree

        Private _row As Integer = -1
        Private _col As Integer = -1
        Private _rowSel As Integer = -1
        Private _colSel As Integer = -1
        Private _cursorMoved As Boolean

        Private _selectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private _allowEditing As Boolean = True
        Private _allowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Private _allowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Private _allowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Private _allowFreezing As AllowFreezingEnum = AllowFreezingEnum.None
        Private _allowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private _extendLastCol As Boolean
        Private _focusRect As FocusRectEnum = FocusRectEnum.Light
        Private _highLight As HighLightEnum = HighLightEnum.Always
        Private _redraw As Boolean = True
        Private _drawMode As DrawModeEnum = DrawModeEnum.Normal
        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D

        Public Sub New()
            _styles = New CellStyleCollection(Me)
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _tree = New GridTree(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            InitView()
            _rows.Count = 50
            _cols.Count = 10
        End Sub

#Region "Events"
        Public Event BeforeRowColChange As RangeEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        Public Event AfterSelChange As RangeEventHandler
        ''' <summary>After every change of Row or Col.</summary>
        Public Event RowColChange As EventHandler
        ''' <summary>After every change of the selection.</summary>
        Public Event SelChange As EventHandler
        Public Event BeforeEdit As RowColEventHandler
        Public Event StartEdit As RowColEventHandler
        Public Event SetupEditor As RowColEventHandler
        Public Event ValidateEdit As ValidateEditEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event LeaveEdit As RowColEventHandler
        Public Event ChangeEdit As EventHandler
        Public Event KeyDownEdit As KeyEditEventHandler
        Public Event KeyPressEdit As KeyPressEditEventHandler
        ''' <summary>After the data of a cell changed, by the user or by code.</summary>
        Public Event CellChanged As RowColEventHandler
        Public Event CellButtonClick As RowColEventHandler
        Public Event BeforeMouseDown As BeforeMouseDownEventHandler
        Public Event BeforeDoubleClick As BeforeMouseDownEventHandler
        Public Event MouseEnterCell As RowColEventHandler
        Public Event MouseLeaveCell As RowColEventHandler
        Public Event BeforeCollapse As RowColEventHandler
        Public Event AfterCollapse As RowColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event AfterDragColumn As DragRowColEventHandler
        Public Event AfterFreezeColumn As RowColEventHandler
        Public Event AfterScroll As RangeEventHandler
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler
        ''' <summary>The user starts dragging rows with DragMode Automatic.</summary>
        Public Event StartDrag As DragEventHandler

        Protected Overridable Sub OnBeforeRowColChange(e As RangeEventArgs)
            RaiseEvent BeforeRowColChange(Me, e)
        End Sub
        Protected Overridable Sub OnAfterRowColChange(e As RangeEventArgs)
            RaiseEvent AfterRowColChange(Me, e)
            RaiseEvent RowColChange(Me, EventArgs.Empty)
        End Sub
        Protected Overridable Sub OnAfterSelChange(e As RangeEventArgs)
            RaiseEvent AfterSelChange(Me, e)
            RaiseEvent SelChange(Me, EventArgs.Empty)
        End Sub
        Protected Overridable Sub OnBeforeEdit(e As RowColEventArgs)
            RaiseEvent BeforeEdit(Me, e)
        End Sub
        Protected Overridable Sub OnStartEdit(e As RowColEventArgs)
            RaiseEvent StartEdit(Me, e)
        End Sub
        Protected Overridable Sub OnSetupEditor(e As RowColEventArgs)
            RaiseEvent SetupEditor(Me, e)
        End Sub
        Protected Overridable Sub OnValidateEdit(e As ValidateEditEventArgs)
            RaiseEvent ValidateEdit(Me, e)
        End Sub
        Protected Overridable Sub OnAfterEdit(e As RowColEventArgs)
            RaiseEvent AfterEdit(Me, e)
        End Sub
        Protected Overridable Sub OnLeaveEdit(e As RowColEventArgs)
            RaiseEvent LeaveEdit(Me, e)
        End Sub
        Protected Overridable Sub OnChangeEdit(e As EventArgs)
            RaiseEvent ChangeEdit(Me, e)
        End Sub
        Protected Overridable Sub OnKeyDownEdit(e As KeyEditEventArgs)
            RaiseEvent KeyDownEdit(Me, e)
        End Sub
        Protected Overridable Sub OnKeyPressEdit(e As KeyPressEditEventArgs)
            RaiseEvent KeyPressEdit(Me, e)
        End Sub
        Protected Overridable Sub OnCellChanged(e As RowColEventArgs)
            RaiseEvent CellChanged(Me, e)
        End Sub
        Protected Overridable Sub OnCellButtonClick(e As RowColEventArgs)
            RaiseEvent CellButtonClick(Me, e)
        End Sub
        Protected Overridable Sub OnBeforeMouseDown(e As BeforeMouseDownEventArgs)
            RaiseEvent BeforeMouseDown(Me, e)
        End Sub
        Protected Overridable Sub OnBeforeCollapse(e As RowColEventArgs)
            RaiseEvent BeforeCollapse(Me, e)
        End Sub
        Protected Overridable Sub OnAfterCollapse(e As RowColEventArgs)
            RaiseEvent AfterCollapse(Me, e)
        End Sub
        Protected Overridable Sub OnAfterResizeColumn(e As RowColEventArgs)
            RaiseEvent AfterResizeColumn(Me, e)
        End Sub
        Protected Overridable Sub OnAfterDragColumn(e As DragRowColEventArgs)
            RaiseEvent AfterDragColumn(Me, e)
        End Sub
        Protected Overridable Sub OnAfterFreezeColumn(e As RowColEventArgs)
            RaiseEvent AfterFreezeColumn(Me, e)
        End Sub
        Protected Overridable Sub OnAfterScroll(e As RangeEventArgs)
            RaiseEvent AfterScroll(Me, e)
        End Sub
        Protected Overridable Sub OnOwnerDrawCell(e As OwnerDrawCellEventArgs)
            RaiseEvent OwnerDrawCell(Me, e)
        End Sub
        Protected Overridable Sub OnStartDrag(e As DragEventArgs)
            RaiseEvent StartDrag(Me, e)
        End Sub
#End Region

#Region "Structure"
        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        ''' <summary>The top-level nodes of the outline.</summary>
        Public ReadOnly Property Nodes As Node()
            Get
                Dim minLevel As Integer = Integer.MaxValue
                For i As Integer = _rows.Fixed To _rows.Count - 1
                    If _rows(i)._isNode Then minLevel = Math.Min(minLevel, _rows(i)._level)
                Next
                Dim result As New List(Of Node)
                For i As Integer = _rows.Fixed To _rows.Count - 1
                    If _rows(i)._isNode AndAlso _rows(i)._level = minLevel Then result.Add(_rows(i).Node)
                Next
                Return result.ToArray()
            End Get
        End Property

        ''' <summary>Called after rows or columns were added, removed or moved.</summary>
        Friend Sub StructureChanged()
            _rows._version += 1
            _cols._version += 1
            ClampCursor()
            LayoutChanged()
        End Sub

        ''' <summary>
        ''' Keeps the cursor on a cell that exists, quietly. Until it is moved, the cursor stands on the
        ''' first scrollable cell, also after the fixed rows or columns change.
        ''' </summary>
        Private Sub ClampCursor()
            If Not _cursorMoved Then
                _row = -1
                _col = -1
                _rowSel = -1
                _colSel = -1
            End If
            If _row >= _rows.Count Then _row = If(_rows.Count > _rows.Fixed, _rows.Count - 1, -1)
            If _row < 0 AndAlso _rows.Count > _rows.Fixed Then _row = _rows.Fixed
            If _col >= _cols.Count Then _col = If(_cols.Count > _cols.Fixed, _cols.Count - 1, -1)
            If _col < 0 AndAlso _cols.Count > _cols.Fixed Then _col = _cols.Fixed
            If _rowSel >= _rows.Count OrElse _rowSel < 0 Then _rowSel = _row
            If _colSel >= _cols.Count OrElse _colSel < 0 Then _colSel = _col
            If _editor IsNot Nothing AndAlso (_editRow >= _rows.Count OrElse _editCol >= _cols.Count) Then FinishEditing(True)
        End Sub

        Private Function ColumnAt(col As Integer) As Column
            If col < 0 OrElse col >= _cols.Count Then Throw New ArgumentOutOfRangeException("col", col, "No such column.")
            Return _cols(col)
        End Function

        Private Function RowAt(row As Integer) As Row
            If row < 0 OrElse row >= _rows.Count Then Throw New ArgumentOutOfRangeException("row", row, "No such row.")
            Return _rows(row)
        End Function

        Friend Function IsFixedCell(row As Integer, col As Integer) As Boolean
            Return row < _rows.Fixed OrElse col < _cols.Fixed
        End Function
#End Region

#Region "Cell data"
        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(row As Integer, colName As String) As Object
            Get
                Return GetData(row, colName)
            End Get
            Set(value As Object)
                SetData(row, colName, value)
            End Set
        End Property

        Public Function GetData(row As Integer, col As Integer) As Object
            Dim cd As CellData = RowAt(row).GetCell(ColumnAt(col), False)
            If cd Is Nothing Then Return Nothing
            Return cd.Value
        End Function

        Friend Function GetData(row As Integer, colName As String) As Object
            Return GetData(row, ColIndexOf(colName))
        End Function

        Private Function ColIndexOf(colName As String) As Integer
            Dim c As Integer = _cols.IndexOf(colName)
            If c < 0 Then Throw New ArgumentException("No column named '" & colName & "'.", "colName")
            Return c
        End Function

        ''' <summary>Stores a value, converted to the column's DataType where it converts.</summary>
        Public Function SetData(row As Integer, col As Integer, value As Object) As Boolean
            Return SetData(row, col, value, True)
        End Function

        Friend Function SetData(row As Integer, colName As String, value As Object) As Boolean
            Return SetData(row, ColIndexOf(colName), value, True)
        End Function

        Friend Function SetData(row As Integer, col As Integer, value As Object, coerceToType As Boolean) As Boolean
            Dim r As Row = RowAt(row)
            Dim c As Column = ColumnAt(col)
            Dim converted As Boolean = True
            If coerceToType AndAlso Not IsFixedCell(row, col) Then value = Coerce(value, c.DataType, converted)
            Dim cd As CellData = r.GetCell(c, True)
            If Equals(cd.Value, value) AndAlso (cd.Value Is Nothing OrElse value Is Nothing OrElse cd.Value.GetType() Is value.GetType()) Then Return converted
            cd.Value = value
            WriteBack(r, c, value)
            InvalidateGrid()
            OnCellChanged(New RowColEventArgs(row, col))
            Return converted
        End Function

        ''' <summary>value as dataType; on failure the value itself and converted = False.</summary>
        Friend Shared Function Coerce(value As Object, dataType As Type, ByRef converted As Boolean) As Object
            converted = True
            If dataType Is Nothing OrElse value Is Nothing OrElse TypeOf value Is DBNull Then Return value
            If dataType.IsInstanceOfType(value) Then Return value
            If dataType Is GetType(String) Then Return value.ToString()
            If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then Return Nothing
            Try
                Dim target As Type = If(Nullable.GetUnderlyingType(dataType), dataType)
                If target.IsEnum Then Return [Enum].Parse(target, value.ToString(), True)
                If target Is GetType(Boolean) AndAlso TypeOf value Is String Then
                    Dim s As String = CStr(value).Trim()
                    If s = "-1" OrElse s = "1" Then Return True
                    If s = "0" Then Return False
                    Return Boolean.Parse(s)
                End If
                Return Convert.ChangeType(value, target, CultureInfo.CurrentCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                converted = False
                Return value
            End Try
        End Function

        ''' <summary>The text the cell shows: the value formatted by the column's or style's Format.</summary>
        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Dim map As IDictionary = ColumnAt(col).DataMap
            If map IsNot Nothing AndAlso map.Contains(v) Then Return Convert.ToString(map(v), CultureInfo.CurrentCulture)
            Dim fmt As String = ColumnAt(col).Format
            If fmt = "" Then
                Dim s As CellStyle = GetCellStyle(row, col)
                If s Is Nothing Then s = _rows(row).Style
                If s IsNot Nothing Then fmt = s.Format
            End If
            If fmt <> "" AndAlso TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(fmt, CultureInfo.CurrentCulture)
            If TypeOf v Is Date AndAlso DirectCast(v, Date).TimeOfDay = TimeSpan.Zero Then Return DirectCast(v, Date).ToShortDateString()
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The text of the cell, with its image and the state of its check box.</summary>
        Public Function GetDataDisplay(row As Integer, col As Integer, ByRef img As Image, ByRef checkBox As CheckEnum) As String
            img = GetCellImage(row, col)
            checkBox = CheckEnum.None
            If IsCheckBoxCell(row, col) Then
                Dim v As Object = GetData(row, col)
                checkBox = If(TypeOf v Is Boolean AndAlso CBool(v), CheckEnum.Checked, CheckEnum.Unchecked)
                Return ""
            End If
            Return GetDataDisplay(row, col)
        End Function

        Public Function GetCellImage(row As Integer, col As Integer) As Image
            Dim cd As CellData = RowAt(row).GetCell(ColumnAt(col), False)
            If cd Is Nothing Then Return Nothing
            Return cd.Image
        End Function

        Public Sub SetCellImage(row As Integer, col As Integer, newImage As Image)
            RowAt(row).GetCell(ColumnAt(col), True).Image = newImage
            InvalidateGrid()
        End Sub

        Public Function GetUserData(row As Integer, col As Integer) As Object
            Dim cd As CellData = RowAt(row).GetCell(ColumnAt(col), False)
            If cd Is Nothing Then Return Nothing
            Return cd.UserData
        End Function

        Public Sub SetUserData(row As Integer, col As Integer, data As Object)
            RowAt(row).GetCell(ColumnAt(col), True).UserData = data
        End Sub

        ''' <summary>The style set on that cell alone, or Nothing.</summary>
        Public Function GetCellStyle(row As Integer, col As Integer) As CellStyle
            Dim cd As CellData = RowAt(row).GetCell(ColumnAt(col), False)
            If cd Is Nothing Then Return Nothing
            Return cd.Style
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, newStyle As CellStyle)
            RowAt(row).GetCell(ColumnAt(col), True).Style = newStyle
            InvalidateGrid()
        End Sub

        ''' <summary>The style of that cell only, made (from the one it has) when it has none of its own.</summary>
        Friend Function CellStyleNew(row As Integer, col As Integer) As CellStyle
            Dim cd As CellData = RowAt(row).GetCell(ColumnAt(col), True)
            If cd.Style Is Nothing OrElse Not cd.Style._private Then
                Dim s As CellStyle = If(cd.Style Is Nothing, New CellStyle(Me, "", Nothing), cd.Style.CloneDefined(""))
                s._private = True
                cd.Style = s
            End If
            Return cd.Style
        End Function

        ''' <summary>The style a cell is drawn with: Normal, Fixed, Frozen or Alternate, then column, row and cell.</summary>
        Public Function GetCellStyleDisplay(row As Integer, col As Integer) As CellStyle
            Dim s As New CellStyle(Me, "", Nothing) With {._detached = True}
            Dim r As Row = RowAt(row)
            Dim c As Column = ColumnAt(col)
            If IsFixedCell(row, col) Then
                s.MergeWith(_styles.Fixed)
                If row < _rows.Fixed AndAlso c._textAlignFixed.HasValue Then s.TextAlign = c._textAlignFixed.Value
            Else
                If row < _rows.Fixed + _rows.Frozen OrElse col < _cols.Fixed + _cols.Frozen Then s.MergeWith(_styles.Frozen)
                If Not _styles.Alternate.IsEmpty AndAlso IsAlternateRow(row) Then s.MergeWith(_styles.Alternate)
                s.MergeWith(c.Style)
            End If
            s.MergeWith(r.Style)
            s.MergeWith(GetCellStyle(row, col))
            Return s
        End Function

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

#End Region

#Region "Rows and text"
        ''' <summary>Appends a row; the tab-separated text fills its cells from the first column (an empty piece as "").</summary>
        Public Function AddItem(item As String) As Row
            Return AddItem(item, _rows.Count)
        End Function

        Public Function AddItem(item As String, index As Integer) As Row
            Dim r As Row = _rows.Insert(index)
            If item IsNot Nothing Then
                Dim parts As String() = item.Split(ControlChars.Tab)
                For i As Integer = 0 To Math.Min(parts.Length, _cols.Count) - 1
                    SetData(index, i, parts(i))
                Next
            End If
            Return r
        End Function

        ''' <summary>Appends a row whose cells, from the first column, hold the items.</summary>
        Public Function AddItem(items As Object()) As Row
            Dim index As Integer = _rows.Count
            Dim r As Row = _rows.Insert(index)
            If items IsNot Nothing Then
                For i As Integer = 0 To Math.Min(items.Length, _cols.Count) - 1
                    If items(i) IsNot Nothing Then SetData(index, i, items(i))
                Next
            End If
            Return r
        End Function

        Public Sub RemoveItem(index As Integer)
            _rows.Remove(index)
        End Sub

        ''' <summary>
        ''' The first row from rowStart whose text in col matches, or -1. With wrap the search goes
        ''' on from the top.
        ''' </summary>
        Public Function FindRow(strFind As String, rowStart As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, Optional wrap As Boolean = False) As Integer
            If strFind Is Nothing Then Return -1
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim n As Integer = _rows.Count
            If rowStart < 0 Then rowStart = 0
            For k As Integer = 0 To n - 1
                Dim r As Integer = rowStart + k
                If r >= n Then
                    If Not wrap Then Exit For
                    r -= n
                End If
                Dim s As String = GetDataDisplay(r, col)
                If fullMatch Then
                    If String.Equals(s, strFind, cmp) Then Return r
                ElseIf s.StartsWith(strFind, cmp) Then
                    Return r
                End If
            Next
            Return -1
        End Function

        ''' <summary>The first row from rowStart whose value in col equals objFind, or -1.</summary>
        Friend Function FindRow(objFind As Object, rowStart As Integer, col As Integer, wrap As Boolean) As Integer
            Dim n As Integer = _rows.Count
            If rowStart < 0 Then rowStart = 0
            For k As Integer = 0 To n - 1
                Dim r As Integer = rowStart + k
                If r >= n Then
                    If Not wrap Then Exit For
                    r -= n
                End If
                Dim v As Object = If(col < 0, _rows(r).UserData, GetData(r, col))
                If Equals(v, objFind) OrElse (v IsNot Nothing AndAlso objFind IsNot Nothing AndAlso v.ToString() = objFind.ToString()) Then Return r
            Next
            Return -1
        End Function
#End Region

#Region "Selection"
        ''' <summary>The cursor row; setting it selects that row's cell in the cursor column.</summary>
        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                [Select](value, _col)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                [Select](_row, value)
            End Set
        End Property

        Public Property RowSel As Integer
            Get
                Return _rowSel
            End Get
            Set(value As Integer)
                MoveSelection(_row, _col, value, _colSel)
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return _colSel
            End Get
            Set(value As Integer)
                MoveSelection(_row, _col, _rowSel, value)
            End Set
        End Property

        Public Property SelectionMode As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(value As SelectionModeEnum)
                _selectionMode = value
                If Not IsListBoxMode Then
                    For Each r As Row In _rows
                        r._selected = False
                    Next
                End If
                InvalidateGrid()
            End Set
        End Property

        Friend ReadOnly Property IsListBoxMode As Boolean
            Get
                Return _selectionMode = SelectionModeEnum.ListBox
            End Get
        End Property

        Friend ReadOnly Property IsRowMode As Boolean
            Get
                Return _selectionMode = SelectionModeEnum.Row OrElse _selectionMode = SelectionModeEnum.RowRange OrElse _selectionMode = SelectionModeEnum.ListBox
            End Get
        End Property

        ''' <summary>
        ''' The selected block, normalized; in row modes it spans all scrollable columns. In ListBox
        ''' mode, while the cursor row is not marked, the marked rows (Row.Selected) are the block.
        ''' </summary>
        Public ReadOnly Property Selection As CellRange
            Get
                Dim sel As New CellRange(Me, _row, _col, _rowSel, _colSel)
                If IsListBoxMode AndAlso (_row < _rows.Fixed OrElse Not _rows(_row)._selected) Then
                    Dim marked As List(Of Row) = _rows._list.FindAll(Function(r) r._selected AndAlso r.Index >= _rows.Fixed)
                    If marked.Count > 0 Then
                        sel.r1 = marked(0).Index
                        sel.r2 = marked(marked.Count - 1).Index
                    End If
                End If
                sel.Normalize()
                If IsRowMode AndAlso sel.r1 >= 0 Then
                    sel.c1 = _cols.Fixed
                    sel.c2 = _cols.Count - 1
                ElseIf (_selectionMode = SelectionModeEnum.Column OrElse _selectionMode = SelectionModeEnum.ColumnRange) AndAlso _col >= 0 Then
                    sel.r1 = _rows.Fixed
                    sel.r2 = _rows.Count - 1
                End If
                Return sel
            End Get
        End Property

        Friend Function IsRowSelected(r As Row) As Boolean
            If IsListBoxMode Then Return r._selected
            Dim i As Integer = r.Index
            If i < _rows.Fixed OrElse _row < 0 Then Return False
            Return i >= Math.Min(_row, _rowSel) AndAlso i <= Math.Max(_row, _rowSel)
        End Function

        Friend Sub SetRowSelected(r As Row, value As Boolean)
            r._selected = value
            InvalidateGrid()
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer)
            MoveSelection(row, col, row, col)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, show As Boolean)
            MoveSelection(row, col, row, col)
            If show Then ShowCell(row, col)
        End Sub

        Public Overloads Sub [Select](row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            MoveSelection(row1, col1, row2, col2)
        End Sub

        ''' <summary>
        ''' Moves cursor and selection, raising Before/AfterRowColChange and AfterSelChange.
        ''' A column below 0 keeps the cursor column. Returns False when a handler cancelled.
        ''' </summary>
        Friend Function MoveSelection(row As Integer, col As Integer, rowSel As Integer, colSel As Integer) As Boolean
            If col < 0 Then
                col = If(_col >= 0, _col, Math.Min(_cols.Fixed, _cols.Count - 1))
                If colSel < 0 Then colSel = col
            End If
            row = Math.Max(-1, Math.Min(row, _rows.Count - 1))
            col = Math.Max(-1, Math.Min(col, _cols.Count - 1))
            rowSel = Math.Max(-1, Math.Min(rowSel, _rows.Count - 1))
            colSel = Math.Max(-1, Math.Min(colSel, _cols.Count - 1))
            If _selectionMode = SelectionModeEnum.Cell OrElse _selectionMode = SelectionModeEnum.Row OrElse _selectionMode = SelectionModeEnum.ListBox Then
                rowSel = row
                colSel = col
            End If
            Dim rowColChanged As Boolean = (row <> _row OrElse col <> _col)
            If Not rowColChanged AndAlso rowSel = _rowSel AndAlso colSel = _colSel Then Return True
            If _editor IsNot Nothing AndAlso Not FinishEditing(False) Then Return False
            Dim oldSel As CellRange = Selection
            Dim oldRC As New CellRange(Me, _row, _col, _row, _col)
            Dim newRC As New CellRange(Me, row, col, row, col)
            If rowColChanged Then
                Dim eb As New RangeEventArgs(oldRC, newRC)
                OnBeforeRowColChange(eb)
                If eb.Cancel Then Return False
            End If
            _row = row
            _col = col
            _rowSel = rowSel
            _colSel = colSel
            _cursorMoved = True
            InvalidateGrid()
            If rowColChanged Then OnAfterRowColChange(New RangeEventArgs(oldRC, newRC))
            OnAfterSelChange(New RangeEventArgs(oldSel, Selection))
            Return True
        End Function
#End Region

#Region "Options"
        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowSorting As AllowSortingEnum
            Get
                Return _allowSorting
            End Get
            Set(value As AllowSortingEnum)
                _allowSorting = value
            End Set
        End Property

        Public Property AllowDragging As AllowDraggingEnum
            Get
                Return _allowDragging
            End Get
            Set(value As AllowDraggingEnum)
                _allowDragging = value
            End Set
        End Property

        Public Property AllowResizing As AllowResizingEnum
            Get
                Return _allowResizing
            End Get
            Set(value As AllowResizingEnum)
                _allowResizing = value
            End Set
        End Property

        Public Property AllowFreezing As AllowFreezingEnum
            Get
                Return _allowFreezing
            End Get
            Set(value As AllowFreezingEnum)
                _allowFreezing = value
            End Set
        End Property

        ''' <summary>Which cells with equal neighbours are drawn as one (rows and columns with AllowMerging).</summary>
        Public Property AllowMerging As AllowMergingEnum
            Get
                Return _allowMerging
            End Get
            Set(value As AllowMergingEnum)
                _allowMerging = value
                InvalidateGrid()
            End Set
        End Property

        Public Property AllowFiltering As Boolean
        Public Property AutoClipboard As Boolean
        Public Property AutoResize As Boolean = True
        Public Property AutoGenerateColumns As Boolean = True
        Public Property EditOptions As EditFlags = EditFlags.AutoSearch
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property KeyActionTab As KeyActionEnum = KeyActionEnum.None
        Public Property ScrollOptions As ScrollFlags = ScrollFlags.None
        Public Property ShowButtons As ShowButtonsEnum = ShowButtonsEnum.WithFocus
        Public Property ShowCellLabels As Boolean
        Public Property ShowSortPosition As ShowSortPositionEnum = ShowSortPositionEnum.Auto
        Public Property ShowThemedHeaders As ShowThemedHeadersEnum = ShowThemedHeadersEnum.Both
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property DragMode As DragModeEnum = DragModeEnum.Manual

        Public Property DropMode As DropModeEnum
            Get
                Return If(AllowDrop, DropModeEnum.Manual, DropModeEnum.None)
            End Get
            Set(value As DropModeEnum)
                AllowDrop = (value = DropModeEnum.Manual)
            End Set
        End Property

        ''' <summary>Widens the last visible column to the right edge.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(value As Boolean)
                _extendLastCol = value
                LayoutChanged()
            End Set
        End Property

        Public Property FocusRect As FocusRectEnum
            Get
                Return _focusRect
            End Get
            Set(value As FocusRectEnum)
                _focusRect = value
                InvalidateGrid()
            End Set
        End Property

        Public Property HighLight As HighLightEnum
            Get
                Return _highLight
            End Get
            Set(value As HighLightEnum)
                _highLight = value
                InvalidateGrid()
            End Set
        End Property

        Public Property ShowCursor As Boolean

        Public Property DrawMode As DrawModeEnum
            Get
                Return _drawMode
            End Get
            Set(value As DrawModeEnum)
                _drawMode = value
                InvalidateGrid()
            End Set
        End Property

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>While False the grid is not repainted.</summary>
        Public Property Redraw As Boolean
            Get
                Return _redraw
            End Get
            Set(value As Boolean)
                _redraw = value
                If value Then LayoutChanged()
            End Set
        End Property

        ''' <summary>The layout of the columns as the designer writes it: "cols,fixed,...,Columns:n{Key:Value;...}".</summary>
        <Browsable(False)>
        Public Property ColumnInfo As String
            Get
                Return BuildColumnInfo()
            End Get
            Set(value As String)
                ParseColumnInfo(value)
            End Set
        End Property

        ''' <summary>The named styles as the designer writes them.</summary>
        <Browsable(False)>
        Public Property StyleInfo As String
            Get
                Return _styles.BuildString(False)
            End Get
            Set(value As String)
                _styles.ParseString(value)
            End Set
        End Property

        Public Overrides Property Font As Font
            Get
                Return MyBase.Font
            End Get
            Set(value As Font)
                MyBase.Font = value
                LayoutChanged()
            End Set
        End Property
#End Region

    End Class

    ''' <summary>The grid of the suite's forms.</summary>
    Public Class C1FlexGrid
        Inherits C1FlexGridBase
    End Class


End Namespace
