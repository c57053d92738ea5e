' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): CellRange, HitTestInfo, the
' event argument classes and their delegates. Written from the suite's callers and handlers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    ''' <summary>A block of cells from (r1, c1) to (r2, c2) of a grid.</summary>
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend _grid As C1FlexGridBase

        Friend Sub New(grid As C1FlexGridBase, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            _grid = grid
            r1 = row1
            c1 = col1
            r2 = row2
            c2 = col2
        End Sub

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property

        Public ReadOnly Property LeftCol As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                If _grid Is Nothing Then Return False
                Return TopRow >= 0 AndAlso LeftCol >= 0 AndAlso BottomRow < _grid.Rows.Count AndAlso RightCol < _grid.Cols.Count
            End Get
        End Property

        Public ReadOnly Property IsSingleCell As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        Friend Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
        End Function

        ''' <summary>The own style of the top-left cell; setting it sets every cell's.</summary>
        Public Property Style As CellStyle
            Get
                Return _grid.GetCellStyle(TopRow, LeftCol)
            End Get
            Set(value As CellStyle)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        _grid.SetCellStyle(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The style the top-left cell is drawn with.</summary>
        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                Return _grid.GetCellStyleDisplay(TopRow, LeftCol)
            End Get
        End Property

        Friend Sub Normalize()
            Dim t As Integer = TopRow, b As Integer = BottomRow, l As Integer = LeftCol, r As Integer = RightCol
            r1 = t : r2 = b : c1 = l : c2 = r
        End Sub
    End Structure

    ''' <summary>What lies under a point of the grid.</summary>
    Public Class HitTestInfo
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private ReadOnly _type As HitTestTypeEnum

        ' No cell: row and column -1.
        Public Sub New()
            Me.New(-1, -1, HitTestTypeEnum.None)
        End Sub

        Friend Sub New(row As Integer, col As Integer, type As HitTestTypeEnum)
            _row = row
            _col = col
            _type = type
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Type As HitTestTypeEnum
            Get
                Return _type
            End Get
        End Property
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs

        Public Sub New(row As Integer, col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    ''' <summary>A column the user dragged; Col is its new index.</summary>
    Public Class DragRowColEventArgs
        Inherits RowColEventArgs

        Public Sub New(row As Integer, col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs

        Private ReadOnly _old As CellRange
        Private ReadOnly _new As CellRange

        Public Sub New(oldRange As CellRange, newRange As CellRange)
            _old = oldRange
            _new = newRange
        End Sub

        Public ReadOnly Property OldRange As CellRange
            Get
                Return _old
            End Get
        End Property

        Public ReadOnly Property NewRange As CellRange
            Get
                Return _new
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    ''' <summary>A key pressed in the cell editor.</summary>
    Public Class KeyEditEventArgs
        Inherits KeyEventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer, e As KeyEventArgs)
            MyBase.New(e.KeyData)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    Public Class KeyPressEditEventArgs
        Inherits KeyPressEventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer, keyChar As Char)
            MyBase.New(keyChar)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    ''' <summary>A mouse button pressed on the grid, before the grid acts on it.</summary>
    Public Class BeforeMouseDownEventArgs
        Inherits MouseEventArgs

        Public Sub New(e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        End Sub

        Public Property Cancel As Boolean
    End Class

    ''' <summary>A cell about to be drawn in DrawModeEnum.OwnerDraw.</summary>
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' The library's args also carry the cell's Style, Text and Image for the handler to
        ''' change, and a DrawCell method to paint parts of the cell. This stub gives the handler
        ''' only the graphics, the cell and its bounds.
        ''' </summary>
        Private ReadOnly _graphics As Graphics
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private ReadOnly _bounds As Rectangle

        Friend Sub New(g As Graphics, row As Integer, col As Integer, bounds As Rectangle)
            _graphics = g
            _row = row
            _col = col
            _bounds = bounds
        End Sub

        Public ReadOnly Property Graphics As Graphics
            Get
                Return _graphics
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Bounds As Rectangle
            Get
                Return _bounds
            End Get
        End Property

        ''' <summary>Set by the handler when it drew the cell itself.</summary>
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
    Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)
    Public Delegate Sub DragRowColEventHandler(sender As Object, e As DragRowColEventArgs)
    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)
    Public Delegate Sub KeyEditEventHandler(sender As Object, e As KeyEditEventArgs)
    Public Delegate Sub KeyPressEditEventHandler(sender As Object, e As KeyPressEditEventArgs)
    Public Delegate Sub BeforeMouseDownEventHandler(sender As Object, e As BeforeMouseDownEventArgs)
    Public Delegate Sub OwnerDrawCellEventHandler(sender As Object, e As OwnerDrawCellEventArgs)

End Namespace
