' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): RowCol, Row, Column and
' their collections. Written from the suite's callers. A row keeps the data, style and image of its
' cells keyed by Column, so rows and columns can be moved, inserted and removed freely.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    ''' <summary>What one cell holds besides being in a row and a column.</summary>
    Friend Class CellData
        Public Value As Object
        Public Style As CellStyle
        Public Image As Image
        Public UserData As Object
    End Class

    ''' <summary>What rows and columns have in common.</summary>
    Public MustInherit Class RowCol
        Friend _grid As C1FlexGridBase
        Friend _visible As Boolean = True
        Friend _size As Integer = -1
        Private _style As CellStyle
        Private _userData As Object
        Private _dataType As Type
        Private _format As String = ""
        Private _allowEditing As Boolean = True
        Private _allowMerging As Boolean
        Friend _selected As Boolean
        Friend _index As Integer = -1
        Friend _indexVersion As Integer = -1
        Private _comboList As String = ""
        Private _editor As Control
        Private _dataMap As IDictionary

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        Public MustOverride ReadOnly Property Index As Integer

        Public MustOverride ReadOnly Property IsVisible As Boolean

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible <> value Then
                    _visible = value
                    If _grid IsNot Nothing Then _grid.LayoutChanged()
                End If
            End Set
        End Property

        Public Property UserData As Object
            Get
                Return _userData
            End Get
            Set(value As Object)
                _userData = value
            End Set
        End Property

        ''' <summary>The style of every cell in this row or column, or Nothing.</summary>
        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        ''' <summary>The style of this row or column, made when there is none.</summary>
        Public ReadOnly Property StyleNew As CellStyle
            Get
                If _style Is Nothing OrElse Not _style._private Then
                    Dim s As CellStyle = If(_style Is Nothing, New CellStyle(_grid, "", Nothing), _style.CloneDefined(""))
                    s._private = True
                    _style = s
                End If
                Return _style
            End Get
        End Property

        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        Public Property Format As String
            Get
                Return _format
            End Get
            Set(value As String)
                _format = If(value, "")
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        ''' <summary>
        ''' Friend in this stub, unlike C1FlexGrid, where AllowMerging on rows and columns is public
        ''' to callers outside the assembly.
        ''' </summary>
        Friend Property AllowMerging As Boolean
            Get
                Return _allowMerging
            End Get
            Set(value As Boolean)
                _allowMerging = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        ''' <summary>Pipe-separated choices the cell editor offers ("|a|b" lets the user type too).</summary>
        Public Property ComboList As String
            Get
                Return _comboList
            End Get
            Set(value As String)
                _comboList = If(value, "")
            End Set
        End Property

        ''' <summary>A control of the caller that edits the cells instead of the grid's own editor.</summary>
        Public Property Editor As Control
            Get
                Return _editor
            End Get
            Set(value As Control)
                _editor = value
                If value IsNot Nothing AndAlso _grid IsNot Nothing Then _grid.AdoptEditor(value)
            End Set
        End Property

        ''' <summary>Alignment of the cells, kept in the style of this row or column.</summary>
        Public Property TextAlign As TextAlignEnum
            Get
                If _style IsNot Nothing Then Return _style.TextAlign
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(value As TextAlignEnum)
                StyleNew.TextAlign = value
            End Set
        End Property

        ''' <summary>Moves this row or column to another index.</summary>
        Public Sub Move(indexNew As Integer)
            If TypeOf Me Is Row Then
                _grid.Rows.Move(Index, indexNew)
            Else
                _grid.Cols.Move(Index, indexNew)
            End If
        End Sub

        ''' <summary>Values shown instead of the stored keys (and offered by the editor).</summary>
        Public Property DataMap As IDictionary
            Get
                Return _dataMap
            End Get
            Set(value As IDictionary)
                _dataMap = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                If _style IsNot Nothing Then Return _style.ImageAlign
                Return ImageAlignEnum.LeftCenter
            End Get
            Set(value As ImageAlignEnum)
                StyleNew.ImageAlign = value
            End Set
        End Property

        ''' <summary>In ListBox selection mode the mark of the row; otherwise whether the selection covers it.</summary>
        Public Overridable Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property
    End Class

    Public Class Row
        Inherits RowCol

        Friend _cells As New Dictionary(Of Column, CellData)
        Friend _isNode As Boolean
        Friend _level As Integer
        Friend _collapsed As Boolean
        Friend _node As Node
        Private _dataSource As Object
        ' Computed by the layout: the row is shown (visible and no collapsed node above it).
        Friend _shown As Boolean = True

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                If _grid Is Nothing Then Return -1
                Return _grid.Rows.IndexOfFast(Me)
            End Get
        End Property

        ''' <summary>Height in pixels; -1 takes Rows.DefaultSize.</summary>
        Public Property Height As Integer
            Get
                Return _size
            End Get
            Set(value As Integer)
                _size = value
                If _grid IsNot Nothing Then _grid.LayoutChanged()
            End Set
        End Property

        Public Property HeightDisplay As Integer
            Get
                If _size < 0 AndAlso _grid IsNot Nothing Then Return _grid.Rows.DefaultSize
                Return Math.Max(_size, 0)
            End Get
            Set(value As Integer)
                Height = value
            End Set
        End Property

        ''' <summary>Visible and not hidden under a collapsed node.</summary>
        Public Overrides ReadOnly Property IsVisible As Boolean
            Get
                If _grid IsNot Nothing Then _grid.EnsureLayout()
                Return _visible AndAlso _shown
            End Get
        End Property

        Public Property IsNode As Boolean
            Get
                Return _isNode
            End Get
            Set(value As Boolean)
                If _isNode <> value Then
                    _isNode = value
                    If Not value Then _collapsed = False
                    If _grid IsNot Nothing Then _grid.LayoutChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The node of this row. A data row stays one: its node has the level below the node it
        ''' lies under and does not collapse.
        ''' </summary>
        Public ReadOnly Property Node As Node
            Get
                If _node Is Nothing Then _node = New Node(Me)
                Return _node
            End Get
        End Property

        ''' <summary>The item of the bound list this row shows.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
            End Set
        End Property

        Public Overrides Property Selected As Boolean
            Get
                If _grid IsNot Nothing Then Return _grid.IsRowSelected(Me)
                Return _selected
            End Get
            Set(value As Boolean)
                If _grid IsNot Nothing Then
                    _grid.SetRowSelected(Me, value)
                Else
                    _selected = value
                End If
            End Set
        End Property

        Default Public Property Item(col As Integer) As Object
            Get
                Return _grid.GetData(Index, col)
            End Get
            Set(value As Object)
                _grid.SetData(Index, col, value)
            End Set
        End Property

        Default Public Property Item(colName As String) As Object
            Get
                Return _grid.GetData(Index, colName)
            End Get
            Set(value As Object)
                _grid.SetData(Index, colName, value)
            End Set
        End Property

        Friend Function GetCell(col As Column, create As Boolean) As CellData
            Dim cd As CellData = Nothing
            If Not _cells.TryGetValue(col, cd) AndAlso create Then
                cd = New CellData()
                _cells(col) = cd
            End If
            Return cd
        End Function
    End Class

    Public Class Column
        Inherits RowCol

        Private _name As String = ""
        Private _allowSorting As Boolean = True
        Private _allowDragging As Boolean = True
        Private _allowResizing As Boolean = True
        Friend _sort As SortFlags = SortFlags.None
        Friend _textAlignFixed As TextAlignEnum?

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                If _grid Is Nothing Then Return -1
                Return _grid.Cols.IndexOfFast(Me)
            End Get
        End Property

        ''' <summary>The key by which Cols(name) finds the column.</summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        ''' <summary>Width in pixels; -1 takes Cols.DefaultSize.</summary>
        Public Property Width As Integer
            Get
                Return _size
            End Get
            Set(value As Integer)
                _size = value
                If _grid IsNot Nothing Then _grid.LayoutChanged()
            End Set
        End Property

        Public Property WidthDisplay As Integer
            Get
                If _size < 0 AndAlso _grid IsNot Nothing Then Return _grid.Cols.DefaultSize
                Return Math.Max(_size, 0)
            End Get
            Set(value As Integer)
                Width = value
            End Set
        End Property

        Public Overrides ReadOnly Property IsVisible As Boolean
            Get
                Return _visible
            End Get
        End Property

        ''' <summary>The text of the column in the first fixed row.</summary>
        Public Property Caption As String
            Get
                If _grid Is Nothing OrElse _grid.Rows.Fixed = 0 Then Return ""
                Dim v As Object = _grid.GetData(0, Index)
                Return If(v Is Nothing, "", v.ToString())
            End Get
            Set(value As String)
                If _grid IsNot Nothing AndAlso _grid.Rows.Fixed > 0 Then _grid.SetData(0, Index, value)
            End Set
        End Property

        ''' <summary>Alignment of the column's fixed cells.</summary>
        Public Property TextAlignFixed As TextAlignEnum
            Get
                Return If(_textAlignFixed, TextAlignEnum.GeneralCenter)
            End Get
            Set(value As TextAlignEnum)
                _textAlignFixed = value
                If _grid IsNot Nothing Then _grid.InvalidateGrid()
            End Set
        End Property

        ''' <summary>
        ''' Friend in this stub, unlike C1FlexGrid, where AllowSorting is public; the same holds for
        ''' AllowDragging and AllowResizing below.
        ''' </summary>
        Friend Property AllowSorting As Boolean
            Get
                Return _allowSorting
            End Get
            Set(value As Boolean)
                _allowSorting = value
            End Set
        End Property

        Friend Property AllowDragging As Boolean
            Get
                Return _allowDragging
            End Get
            Set(value As Boolean)
                _allowDragging = value
            End Set
        End Property

        Friend Property AllowResizing As Boolean
            Get
                Return _allowResizing
            End Get
            Set(value As Boolean)
                _allowResizing = value
            End Set
        End Property

        Default Public Property Item(row As Integer) As Object
            Get
                Return _grid.GetData(row, Index)
            End Get
            Set(value As Object)
                _grid.SetData(row, Index, value)
            End Set
        End Property
    End Class

    ''' <summary>The rows of a grid; the first Fixed rows are headers.</summary>
    Public Class RowCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGridBase
        Friend ReadOnly _list As New List(Of Row)
        Private _fixed As Integer = 1
        Private _frozen As Integer
        Private _defaultSize As Integer = 17

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        ' Bumped at every change of the list, so the cached indexes of the items can be checked.
        Friend _version As Integer

        Friend Function IndexOfFast(item As Row) As Integer
            If item._indexVersion <> _version Then
                For i As Integer = 0 To _list.Count - 1
                    _list(i)._index = i
                    _list(i)._indexVersion = _version
                Next
                If item._indexVersion <> _version Then Return -1
            End If
            Return item._index
        End Function

        Public Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count < value
                    _list.Add(New Row(_grid))
                End While
                If _list.Count > value Then _list.RemoveRange(value, _list.Count - value)
                If _fixed > value Then _fixed = value
                _grid.StructureChanged()
            End Set
        End Property

        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                If Count < value Then Count = value
                _fixed = value
                _grid.StructureChanged()
            End Set
        End Property

        ''' <summary>Scrollable rows kept in view below the fixed rows.</summary>
        Friend Property Frozen As Integer
            Get
                Return _frozen
            End Get
            Set(value As Integer)
                _frozen = Math.Max(0, value)
                _grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = value
                _grid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return _list(index)
            End Get
        End Property

        Friend Function IndexOf(row As Row) As Integer
            Return _list.IndexOf(row)
        End Function

        Public Function Add() As Row
            Return Insert(_list.Count)
        End Function

        Public Function Insert(index As Integer) As Row
            Dim r As New Row(_grid)
            _list.Insert(index, r)
            _grid.StructureChanged()
            Return r
        End Function

        Public Sub Remove(index As Integer)
            _list.RemoveAt(index)
            If _fixed > _list.Count Then _fixed = _list.Count
            _grid.StructureChanged()
        End Sub

        Public Sub Remove(row As Row)
            Dim i As Integer = _list.IndexOf(row)
            If i >= 0 Then Remove(i)
        End Sub

        Public Sub RemoveRange(index As Integer, count As Integer)
            _list.RemoveRange(index, count)
            If _fixed > _list.Count Then _fixed = _list.Count
            _grid.StructureChanged()
        End Sub

        ''' <summary>
        ''' Friend in this stub, unlike C1FlexGrid, where Rows.Move is public like Cols.Move.
        ''' </summary>
        Friend Sub Move(indexOld As Integer, indexNew As Integer)
            If indexOld = indexNew Then Return
            Dim r As Row = _list(indexOld)
            _list.RemoveAt(indexOld)
            _list.Insert(Math.Min(indexNew, _list.Count), r)
            _grid.StructureChanged()
        End Sub

        ''' <summary>Appends a node row at that outline level.</summary>
        Public Function AddNode(level As Integer) As Node
            Return InsertNode(_list.Count, level)
        End Function

        ''' <summary>
        ''' Friend in this stub, unlike C1FlexGrid, where Rows.InsertNode is public like AddNode.
        ''' </summary>
        Friend Function InsertNode(index As Integer, level As Integer) As Node
            Dim r As Row = Insert(index)
            r._isNode = True
            r._level = level
            _grid.LayoutChanged()
            Return r.Node
        End Function

        ''' <summary>The rows marked selected (ListBox mode) or covered by the selection.</summary>
        Public ReadOnly Property Selected As RowCollectionSelected
            Get
                Dim rows As New List(Of Row)
                For Each r As Row In _list
                    If r.Selected Then rows.Add(r)
                Next
                Return New RowCollectionSelected(rows)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A snapshot of the selected rows.</summary>
    Public Class RowCollectionSelected
        Implements IEnumerable

        Private ReadOnly _rows As List(Of Row)

        Friend Sub New(rows As List(Of Row))
            _rows = rows
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return _rows(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _rows.GetEnumerator()
        End Function
    End Class

    ''' <summary>The columns of a grid; the first Fixed columns are headers.</summary>
    Public Class ColumnCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGridBase
        Friend ReadOnly _list As New List(Of Column)
        Private _fixed As Integer = 1
        Private _frozen As Integer
        Private _defaultSize As Integer = 64

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        ' Bumped at every change of the list, so the cached indexes of the items can be checked.
        Friend _version As Integer

        Friend Function IndexOfFast(item As Column) As Integer
            If item._indexVersion <> _version Then
                For i As Integer = 0 To _list.Count - 1
                    _list(i)._index = i
                    _list(i)._indexVersion = _version
                Next
                If item._indexVersion <> _version Then Return -1
            End If
            Return item._index
        End Function

        Public Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count < value
                    _list.Add(New Column(_grid))
                End While
                If _list.Count > value Then _list.RemoveRange(value, _list.Count - value)
                If _fixed > value Then _fixed = value
                _grid.StructureChanged()
            End Set
        End Property

        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                If Count < value Then Count = value
                _fixed = value
                _grid.StructureChanged()
            End Set
        End Property

        ''' <summary>Scrollable columns kept in view beside the fixed columns.</summary>
        Public Property Frozen As Integer
            Get
                Return _frozen
            End Get
            Set(value As Integer)
                _frozen = Math.Max(0, value)
                _grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = value
                _grid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>The column of that name (case-insensitive); Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Return Nothing
                Return _list(i)
            End Get
        End Property

        Public Function IndexOf(name As String) As Integer
            If name Is Nothing Then Return -1
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Friend Function IndexOf(col As Column) As Integer
            Return _list.IndexOf(col)
        End Function

        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        Public Function Add() As Column
            Return Insert(_list.Count)
        End Function

        ''' <summary>
        ''' Friend in this stub, unlike C1FlexGrid, where Cols.Insert is public like Rows.Insert.
        ''' </summary>
        Friend Function Insert(index As Integer) As Column
            Dim c As New Column(_grid)
            _list.Insert(index, c)
            _grid.StructureChanged()
            Return c
        End Function

        Public Sub Remove(index As Integer)
            _list.RemoveAt(index)
            If _fixed > _list.Count Then _fixed = _list.Count
            _grid.StructureChanged()
        End Sub

        Public Sub Remove(name As String)
            Dim i As Integer = IndexOf(name)
            If i >= 0 Then Remove(i)
        End Sub

        Public Sub Remove(col As Column)
            Dim i As Integer = _list.IndexOf(col)
            If i >= 0 Then Remove(i)
        End Sub

        Public Sub Move(indexOld As Integer, indexNew As Integer)
            If indexOld = indexNew Then Return
            Dim c As Column = _list(indexOld)
            _list.RemoveAt(indexOld)
            _list.Insert(Math.Min(indexNew, _list.Count), c)
            _grid.StructureChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToArray().GetEnumerator()
        End Function
    End Class

End Namespace
