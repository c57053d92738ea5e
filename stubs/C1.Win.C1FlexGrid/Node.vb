' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): Node and GridTree. Written
' from the suite's callers. A node is a row marked as node with an outline level; the rows below it
' up to the next node of the same or a lower level are its descendants, and collapsing it hides them.
Imports System.Drawing

Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' Unlike the library's Node, this one has no Key, Checked, Select or RemoveNode members. It
    ''' wraps only its row and keeps level and collapsed state in fields of that row.
    ''' </summary>
    Public Class Node
        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Private ReadOnly Property Grid As C1FlexGridBase
            Get
                Return _row._grid
            End Get
        End Property

        Public ReadOnly Property Row As Row
            Get
                Return _row
            End Get
        End Property

        ''' <summary>The outline level; a data row's is one below the node it lies under.</summary>
        Public Property Level As Integer
            Get
                Return Grid.IndentLevel(_row.Index)
            End Get
            Set(value As Integer)
                _row._level = value
                Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The value in the tree column of the node's row.</summary>
        Friend Property Data As Object
            Get
                ' Data is public in the library's Node. This stub makes it Friend, so code outside
                ' the stub reaches the tree column only through the grid.
                Return Grid.GetData(_row.Index, Grid.Tree.Column)
            End Get
            Set(value As Object)
                Grid.SetData(_row.Index, Grid.Tree.Column, value)
            End Set
        End Property

        ''' <summary>The image in the tree column of the node's row.</summary>
        Public Property Image As Image
            Get
                Return Grid.GetCellImage(_row.Index, Grid.Tree.Column)
            End Get
            Set(value As Image)
                Grid.SetCellImage(_row.Index, Grid.Tree.Column, value)
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return _row._collapsed
            End Get
            Set(value As Boolean)
                Grid.SetCollapsed(_row, value)
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Not _row._collapsed
            End Get
            Set(value As Boolean)
                Grid.SetCollapsed(_row, Not value)
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return GetNode(NodeTypeEnum.Parent)
            End Get
        End Property

        Public ReadOnly Property FirstChild As Node
            Get
                Return GetNode(NodeTypeEnum.FirstChild)
            End Get
        End Property

        ''' <summary>The number of direct child nodes.</summary>
        Public ReadOnly Property Children As Integer
            Get
                Return ChildRows().Count
            End Get
        End Property

        Public ReadOnly Property Nodes As Node()
            Get
                Return ChildRows().Select(Function(r) r.Node).ToArray()
            End Get
        End Property

        ''' <summary>Index of the last row under this node (the node's own row when it has none).</summary>
        Friend Function LastDescendantIndex() As Integer
            Dim rows As RowCollection = Grid.Rows
            Dim i As Integer = _row.Index + 1
            While i < rows.Count
                Dim r As Row = rows(i)
                If r._isNode AndAlso r._level <= Level Then Exit While
                i += 1
            End While
            Return i - 1
        End Function

        Private Function ChildRows() As List(Of Row)
            Dim result As New List(Of Row)
            Dim rows As RowCollection = Grid.Rows
            Dim last As Integer = LastDescendantIndex()
            Dim childLevel As Integer = Integer.MaxValue
            For i As Integer = _row.Index + 1 To last
                Dim r As Row = rows(i)
                If r._isNode AndAlso r._level < childLevel Then childLevel = r._level
            Next
            For i As Integer = _row.Index + 1 To last
                Dim r As Row = rows(i)
                If r._isNode AndAlso r._level = childLevel Then result.Add(r)
            Next
            Return result
        End Function

        Public Function GetNode(nodeType As NodeTypeEnum) As Node
            Dim rows As RowCollection = Grid.Rows
            Dim index As Integer = _row.Index
            Select Case nodeType
                Case NodeTypeEnum.Parent
                    For i As Integer = index - 1 To rows.Fixed Step -1
                        Dim r As Row = rows(i)
                        If r._isNode AndAlso r._level < Level Then Return r.Node
                    Next
                    Return Nothing
                Case NodeTypeEnum.Root
                    Dim n As Node = Me
                    While n.Parent IsNot Nothing
                        n = n.Parent
                    End While
                    Return n
                Case NodeTypeEnum.FirstChild
                    Dim c As List(Of Row) = ChildRows()
                    Return If(c.Count = 0, Nothing, c(0).Node)
                Case NodeTypeEnum.LastChild
                    Dim c As List(Of Row) = ChildRows()
                    Return If(c.Count = 0, Nothing, c(c.Count - 1).Node)
                Case Else
                    Dim siblings As List(Of Row)
                    Dim p As Node = Parent
                    If p IsNot Nothing Then
                        siblings = p.ChildRows()
                    Else
                        siblings = New List(Of Row)
                        For i As Integer = rows.Fixed To rows.Count - 1
                            If rows(i)._isNode AndAlso rows(i)._level = Level Then siblings.Add(rows(i))
                        Next
                    End If
                    Dim k As Integer = siblings.IndexOf(_row)
                    Select Case nodeType
                        Case NodeTypeEnum.FirstSibling : Return siblings(0).Node
                        Case NodeTypeEnum.LastSibling : Return siblings(siblings.Count - 1).Node
                        Case NodeTypeEnum.PreviousSibling : Return If(k > 0, siblings(k - 1).Node, Nothing)
                        Case NodeTypeEnum.NextSibling : Return If(k >= 0 AndAlso k < siblings.Count - 1, siblings(k + 1).Node, Nothing)
                    End Select
                    Return Nothing
            End Select
        End Function

        ''' <summary>Adds a node related to this one; data goes into the tree column.</summary>
        Public Function AddNode(nodeType As NodeTypeEnum, data As Object) As Node
            Dim index As Integer
            Dim level As Integer
            Select Case nodeType
                Case NodeTypeEnum.FirstChild
                    index = _row.Index + 1
                    level = Me.Level + 1
                Case NodeTypeEnum.LastChild
                    index = LastDescendantIndex() + 1
                    level = Me.Level + 1
                Case NodeTypeEnum.PreviousSibling, NodeTypeEnum.FirstSibling
                    Dim target As Node = If(nodeType = NodeTypeEnum.FirstSibling, GetNode(NodeTypeEnum.FirstSibling), Me)
                    index = target.Row.Index
                    level = Me.Level
                Case Else
                    Dim target As Node = If(nodeType = NodeTypeEnum.LastSibling, GetNode(NodeTypeEnum.LastSibling), Me)
                    index = target.LastDescendantIndex() + 1
                    level = Me.Level
            End Select
            Dim n As Node = Grid.Rows.InsertNode(index, level)
            If data IsNot Nothing Then n.Data = data
            Return n
        End Function

        ''' <summary>Moves the node with its descendants.</summary>
        Public Function Move(moveTo As NodeMoveEnum) As Boolean
            Return Move(moveTo, Nothing)
        End Function

        Public Function Move(moveTo As NodeMoveEnum, targetNode As Node) As Boolean
            Dim rows As RowCollection = Grid.Rows
            Dim first As Integer = _row.Index
            Dim last As Integer = LastDescendantIndex()
            Dim block As New List(Of Row)
            For i As Integer = first To last
                block.Add(rows(i))
            Next
            Dim levelShift As Integer = 0
            Dim insertBefore As Row = Nothing
            Select Case moveTo
                Case NodeMoveEnum.ChildOf
                    If targetNode Is Nothing OrElse block.Contains(targetNode.Row) Then Return False
                    levelShift = targetNode.Level + 1 - _row._level
                    Dim after As Integer = targetNode.LastDescendantIndex() + 1
                    insertBefore = If(after < rows.Count, rows(after), Nothing)
                Case NodeMoveEnum.First
                    Dim p As Node = Parent
                    Dim firstIndex As Integer = If(p Is Nothing, rows.Fixed, p.Row.Index + 1)
                    insertBefore = rows(firstIndex)
                Case NodeMoveEnum.Last
                    Dim p As Node = Parent
                    Dim after As Integer = If(p Is Nothing, rows.Count, p.LastDescendantIndex() + 1)
                    insertBefore = If(after < rows.Count, rows(after), Nothing)
                Case NodeMoveEnum.Up
                    Dim prev As Node = GetNode(NodeTypeEnum.PreviousSibling)
                    If prev Is Nothing Then Return False
                    insertBefore = prev.Row
                Case NodeMoveEnum.Down
                    Dim nxt As Node = GetNode(NodeTypeEnum.NextSibling)
                    If nxt Is Nothing Then Return False
                    Dim after As Integer = nxt.LastDescendantIndex() + 1
                    insertBefore = If(after < rows.Count, rows(after), Nothing)
                Case NodeMoveEnum.In, NodeMoveEnum.Out
                    ' One level deeper (under the node above) or one level up, in place.
                    Dim shift As Integer = If(moveTo = NodeMoveEnum.In, 1, -1)
                    If _row._level + shift < 0 Then Return False
                    For Each r As Row In block
                        If r._isNode Then r._level += shift
                    Next
                    Grid.LayoutChanged()
                    Return True
            End Select
            If insertBefore Is Nothing OrElse Not block.Contains(insertBefore) Then
                rows._list.RemoveRange(first, block.Count)
                Dim at As Integer = If(insertBefore Is Nothing, rows._list.Count, rows._list.IndexOf(insertBefore))
                rows._list.InsertRange(at, block)
            End If
            If levelShift <> 0 Then
                For Each r As Row In block
                    If r._isNode Then r._level += levelShift
                Next
            End If
            Grid.StructureChanged()
            Return True
        End Function

        Public Sub EnsureVisible()
            Dim p As Node = Parent
            While p IsNot Nothing
                p.Expanded = True
                p = p.Parent
            End While
            Grid.ShowCell(_row.Index, Grid.Tree.Column)
        End Sub
    End Class

    ''' <summary>How the grid shows its outline tree.</summary>
    Public Class GridTree
        Private ReadOnly _grid As C1FlexGridBase
        Private _column As Integer = -1
        Private _style As TreeStyleFlags = TreeStyleFlags.Complete
        Private _lineColor As Color = Color.DarkGray
        Private _indent As Integer = 16
        Private _nodeImageExpanded As Image
        Private _nodeImageCollapsed As Image

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        ''' <summary>The column that shows the tree; -1 shows none.</summary>
        Public Property Column As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value
                _grid.InvalidateGrid()
            End Set
        End Property

        Public Property Style As TreeStyleFlags
            Get
                Return _style
            End Get
            Set(value As TreeStyleFlags)
                _style = value
                _grid.InvalidateGrid()
            End Set
        End Property

        ''' <summary>
        ''' LineColor, Indent and the two node images are public in the library. Here they are
        ''' Friend, so only the stub's own code can read or set them.
        ''' </summary>
        Friend Property LineColor As Color
            Get
                Return _lineColor
            End Get
            Set(value As Color)
                _lineColor = value
                _grid.InvalidateGrid()
            End Set
        End Property

        Friend Property Indent As Integer
            Get
                Return _indent
            End Get
            Set(value As Integer)
                _indent = value
                _grid.InvalidateGrid()
            End Set
        End Property

        Friend Property NodeImageExpanded As Image
            Get
                Return _nodeImageExpanded
            End Get
            Set(value As Image)
                _nodeImageExpanded = value
                _grid.InvalidateGrid()
            End Set
        End Property

        Friend Property NodeImageCollapsed As Image
            Get
                Return _nodeImageCollapsed
            End Get
            Set(value As Image)
                _nodeImageCollapsed = value
                _grid.InvalidateGrid()
            End Set
        End Property

        ''' <summary>The deepest outline level of the grid's nodes; -1 without nodes.</summary>
        Public ReadOnly Property MaximumLevel As Integer
            Get
                Dim result As Integer = -1
                For Each r As Row In _grid.Rows
                    If r._isNode AndAlso r._level > result Then result = r._level
                Next
                Return result
            End Get
        End Property

        ''' <summary>Expands the nodes above that level and collapses those at it or below.</summary>
        Public Sub Show(level As Integer)
            For Each r As Row In _grid.Rows
                If r._isNode Then r._collapsed = (r._level >= level)
            Next
            _grid.LayoutChanged()
        End Sub
    End Class

End Namespace
