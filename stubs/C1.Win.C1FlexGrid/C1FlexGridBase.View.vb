' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): layout, scrolling, painting,
' hit testing, mouse and keyboard of the grid. Written from the suite's callers. Fixed and frozen rows
' and columns stay in place; the others scroll by pixels with two scroll bars.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase

        Private _vScroll As VScrollBar
        Private _hScroll As HScrollBar
        Private _scrollX As Integer
        Private _scrollY As Integer
        Private _scrollBars As ScrollBars = ScrollBars.Both
        Private _layoutDirty As Boolean = True
        Private _rowTop As Integer() = {}
        Private _rowHeight As Integer() = {}
        Private _rowAlternate As Boolean() = {}
        Private _colLeft As Integer() = {}
        Private _colWidth As Integer() = {}
        Private _pinnedRows As Integer
        Private _pinnedCols As Integer
        Private _pinnedHeight As Integer
        Private _pinnedWidth As Integer
        Private _totalHeight As Integer
        Private _totalWidth As Integer
        Private _view As Rectangle

        ' Mouse gestures in progress.
        Private _resizeCol As Integer = -1
        Private _resizeStartX As Integer
        Private _resizeStartWidth As Integer
        Private _selecting As Boolean
        Private _dragStart As Point?
        Private _headerCol As Integer = -1
        Private _headerDown As Point
        Private _headerDragging As Boolean
        ' The cell under the mouse, for MouseEnterCell and MouseLeaveCell.
        Private _hoverRow As Integer = -1
        Private _hoverCol As Integer = -1

        Private Const TreeButtonSize As Integer = 9
        Private Const CheckBoxSize As Integer = 13

        Private Sub InitView()
            _vScroll = New VScrollBar() With {.Visible = False, .TabStop = False}
            _hScroll = New HScrollBar() With {.Visible = False, .TabStop = False}
            AddHandler _vScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
            AddHandler _hScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
        End Sub

        Public Property ScrollBars As ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(value As ScrollBars)
                _scrollBars = value
                LayoutChanged()
            End Set
        End Property

        Friend Sub InvalidateGrid()
            If _redraw Then Invalidate()
        End Sub

        ''' <summary>Sizes, visibility or the outline changed: the layout is computed again.</summary>
        Friend Sub LayoutChanged()
            _layoutDirty = True
            If _redraw Then Invalidate()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutChanged()
        End Sub

        Friend Sub EnsureLayout()
            If Not _layoutDirty Then Return
            _layoutDirty = False
            Dim nr As Integer = _rows.Count
            Dim nc As Integer = _cols.Count
            ReDim _rowTop(nr - 1)
            ReDim _rowHeight(nr - 1)
            ReDim _rowAlternate(nr - 1)
            ReDim _colLeft(nc - 1)
            ReDim _colWidth(nc - 1)
            _pinnedRows = Math.Min(nr, _rows.Fixed + _rows.Frozen)
            _pinnedCols = Math.Min(nc, _cols.Fixed + _cols.Frozen)

            ' Rows under a collapsed node are not shown.
            Dim hideLevel As Integer = -1
            Dim y As Integer = 0
            Dim shownScrollable As Integer = 0
            For i As Integer = 0 To nr - 1
                Dim r As Row = _rows(i)
                If i < _rows.Fixed Then
                    r._shown = True
                Else
                    If hideLevel >= 0 AndAlso r._isNode AndAlso r._level <= hideLevel Then hideLevel = -1
                    r._shown = (hideLevel < 0)
                    If r._shown AndAlso r._isNode AndAlso r._collapsed Then hideLevel = r._level
                End If
                _rowTop(i) = y
                _rowHeight(i) = If(r._visible AndAlso r._shown, r.HeightDisplay, 0)
                If i >= _rows.Fixed AndAlso _rowHeight(i) > 0 Then
                    _rowAlternate(i) = (shownScrollable Mod 2 = 1)
                    shownScrollable += 1
                End If
                y += _rowHeight(i)
                If i = _pinnedRows - 1 Then _pinnedHeight = y
            Next
            If _pinnedRows = 0 Then _pinnedHeight = 0
            _totalHeight = y
            Dim x As Integer = 0
            Dim lastVisible As Integer = -1
            For i As Integer = 0 To nc - 1
                Dim c As Column = _cols(i)
                _colLeft(i) = x
                _colWidth(i) = If(c._visible, c.WidthDisplay, 0)
                If _colWidth(i) > 0 Then lastVisible = i
                x += _colWidth(i)
                If i = _pinnedCols - 1 Then _pinnedWidth = x
            Next
            If _pinnedCols = 0 Then _pinnedWidth = 0
            _totalWidth = x

            ' Scroll bars where the content is larger than the view.
            Dim inset As Integer = If(_borderStyle = Util.BaseControls.BorderStyleEnum.None, 0, 1)
            Dim area As New Rectangle(inset, inset, Math.Max(0, ClientSize.Width - 2 * inset), Math.Max(0, ClientSize.Height - 2 * inset))
            Dim allowV As Boolean = (_scrollBars And ScrollBars.Vertical) <> 0
            Dim allowH As Boolean = (_scrollBars And ScrollBars.Horizontal) <> 0
            Dim always As Boolean = (ScrollOptions And ScrollFlags.AlwaysVisible) <> 0
            Dim needV As Boolean = allowV AndAlso (always OrElse _totalHeight > area.Height)
            Dim needH As Boolean = allowH AndAlso (always OrElse _totalWidth > area.Width - If(needV, SystemInformation.VerticalScrollBarWidth, 0))
            If Not needV AndAlso allowV AndAlso needH AndAlso _totalHeight > area.Height - SystemInformation.HorizontalScrollBarHeight Then needV = True
            Dim viewW As Integer = Math.Max(0, area.Width - If(needV, SystemInformation.VerticalScrollBarWidth, 0))
            Dim viewH As Integer = Math.Max(0, area.Height - If(needH, SystemInformation.HorizontalScrollBarHeight, 0))
            _view = New Rectangle(area.X, area.Y, viewW, viewH)

            If _extendLastCol AndAlso lastVisible >= 0 AndAlso _totalWidth < viewW Then
                _colWidth(lastVisible) += viewW - _totalWidth
                For i As Integer = lastVisible + 1 To nc - 1
                    _colLeft(i) += viewW - _totalWidth
                Next
                If lastVisible < _pinnedCols Then _pinnedWidth += viewW - _totalWidth
                _totalWidth = viewW
            End If

            Dim maxY As Integer = Math.Max(0, _totalHeight - viewH)
            Dim maxX As Integer = Math.Max(0, _totalWidth - viewW)
            _scrollY = Math.Max(0, Math.Min(_scrollY, maxY))
            _scrollX = Math.Max(0, Math.Min(_scrollX, maxX))
            SetupScrollBar(_vScroll, needV, _scrollY, maxY, Math.Max(1, viewH - _pinnedHeight), _rows.DefaultSize,
                           New Rectangle(area.Right - SystemInformation.VerticalScrollBarWidth, area.Y, SystemInformation.VerticalScrollBarWidth, viewH))
            SetupScrollBar(_hScroll, needH, _scrollX, maxX, Math.Max(1, viewW - _pinnedWidth), _cols.DefaultSize,
                           New Rectangle(area.X, area.Bottom - SystemInformation.HorizontalScrollBarHeight, viewW, SystemInformation.HorizontalScrollBarHeight))
            If _editor IsNot Nothing Then PlaceEditor()
        End Sub

        Private _settingScrollBars As Boolean

        Private Sub SetupScrollBar(bar As ScrollBar, show As Boolean, value As Integer, max As Integer, page As Integer, smallStep As Integer, bounds As Rectangle)
            _settingScrollBars = True
            Try
                bar.Visible = show
                If show Then
                    bar.Bounds = bounds
                    bar.Minimum = 0
                    bar.LargeChange = page
                    bar.SmallChange = Math.Max(1, smallStep)
                    bar.Maximum = max + page - 1
                    bar.Value = Math.Min(value, max)
                End If
            Finally
                _settingScrollBars = False
            End Try
        End Sub

        Private Sub ScrollBar_ValueChanged(sender As Object, e As EventArgs)
            If _settingScrollBars Then Return
            If sender Is _vScroll Then
                ScrollTo(_scrollX, _vScroll.Value)
            Else
                ScrollTo(_hScroll.Value, _scrollY)
            End If
        End Sub

        ''' <summary>Scrolls to those pixel offsets and raises AfterScroll when the view moved.</summary>
        Private Sub ScrollTo(x As Integer, y As Integer)
            EnsureLayout()
            Dim maxY As Integer = Math.Max(0, _totalHeight - _view.Height)
            Dim maxX As Integer = Math.Max(0, _totalWidth - _view.Width)
            x = Math.Max(0, Math.Min(x, maxX))
            y = Math.Max(0, Math.Min(y, maxY))
            If x = _scrollX AndAlso y = _scrollY Then Return
            Dim oldRange As New CellRange(Me, TopRow, LeftCol, BottomRow, RightCol)
            _scrollX = x
            _scrollY = y
            _layoutDirty = True
            EnsureLayout()
            Invalidate()
            OnAfterScroll(New RangeEventArgs(oldRange, New CellRange(Me, TopRow, LeftCol, BottomRow, RightCol)))
        End Sub

        Private Function RowScreenTop(i As Integer) As Integer
            Return _view.Y + _rowTop(i) - If(i >= _pinnedRows, _scrollY, 0)
        End Function

        Private Function ColScreenLeft(i As Integer) As Integer
            Return _view.X + _colLeft(i) - If(i >= _pinnedCols, _scrollX, 0)
        End Function

        Friend Function IsAlternateRow(row As Integer) As Boolean
            EnsureLayout()
            Return row < _rowAlternate.Length AndAlso _rowAlternate(row)
        End Function

        ''' <summary>The first scrollable row in view.</summary>
        Public Property TopRow As Integer
            Get
                EnsureLayout()
                For i As Integer = _pinnedRows To _rows.Count - 1
                    If _rowHeight(i) > 0 AndAlso _rowTop(i) + _rowHeight(i) > _pinnedHeight + _scrollY Then Return i
                Next
                Return -1
            End Get
            Set(value As Integer)
                EnsureLayout()
                value = Math.Max(_pinnedRows, Math.Min(value, _rows.Count - 1))
                If value < 0 OrElse value >= _rows.Count Then Return
                ScrollTo(_scrollX, _rowTop(value) - _pinnedHeight)
            End Set
        End Property

        ''' <summary>The last row in view.</summary>
        Friend ReadOnly Property BottomRow As Integer
            Get
                EnsureLayout()
                Dim last As Integer = -1
                For i As Integer = Math.Max(0, TopRow) To _rows.Count - 1
                    If _rowHeight(i) = 0 Then Continue For
                    If RowScreenTop(i) >= _view.Bottom Then Exit For
                    last = i
                Next
                Return last
            End Get
        End Property

        ''' <summary>
        ''' LeftCol is Friend and read-only in this stub, and BottomRow and RightCol are Friend too.
        ''' C1FlexGrid exposes all three as public, and its LeftCol can be set to scroll the grid
        ''' horizontally, as TopRow does vertically.
        ''' </summary>
        Friend ReadOnly Property LeftCol As Integer
            Get
                EnsureLayout()
                For i As Integer = _pinnedCols To _cols.Count - 1
                    If _colWidth(i) > 0 AndAlso _colLeft(i) + _colWidth(i) > _pinnedWidth + _scrollX Then Return i
                Next
                Return -1
            End Get
        End Property

        Friend ReadOnly Property RightCol As Integer
            Get
                EnsureLayout()
                Dim last As Integer = -1
                For i As Integer = Math.Max(0, LeftCol) To _cols.Count - 1
                    If _colWidth(i) = 0 Then Continue For
                    If ColScreenLeft(i) >= _view.Right Then Exit For
                    last = i
                Next
                Return last
            End Get
        End Property

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Friend Sub ShowCell(row As Integer, col As Integer)
            ' ShowCell is Friend in this stub, while C1FlexGrid offers it as a public method for
            ' scrolling a cell into view.
            EnsureLayout()
            Dim x As Integer = _scrollX, y As Integer = _scrollY
            If row >= _pinnedRows AndAlso row < _rows.Count Then
                Dim top As Integer = _rowTop(row) - _pinnedHeight
                Dim bottom As Integer = _rowTop(row) + _rowHeight(row) - _view.Height
                If top < y Then y = top
                If bottom > y Then y = Math.Min(bottom, top)
            End If
            If col >= _pinnedCols AndAlso col < _cols.Count Then
                Dim left As Integer = _colLeft(col) - _pinnedWidth
                Dim right As Integer = _colLeft(col) + _colWidth(col) - _view.Width
                If left < x Then x = left
                If right > x Then x = Math.Min(right, left)
            End If
            ScrollTo(x, y)
        End Sub

        ''' <summary>The cell's rectangle in client coordinates.</summary>
        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            EnsureLayout()
            If row < 0 OrElse row >= _rows.Count OrElse col < 0 OrElse col >= _cols.Count Then Return Rectangle.Empty
            Return New Rectangle(ColScreenLeft(col), RowScreenTop(row), _colWidth(col), _rowHeight(row))
        End Function

        Public Function GetCellRect(row As Integer, col As Integer, show As Boolean) As Rectangle
            If show Then ShowCell(row, col)
            Return GetCellRect(row, col)
        End Function

#Region "Hit test"
        Private Function RowAtY(y As Integer) As Integer
            If y < _view.Y OrElse y >= _view.Bottom Then Return -1
            Dim cy As Integer = y - _view.Y
            If cy < _pinnedHeight Then
                For i As Integer = 0 To _pinnedRows - 1
                    If _rowHeight(i) > 0 AndAlso cy >= _rowTop(i) AndAlso cy < _rowTop(i) + _rowHeight(i) Then Return i
                Next
                Return -1
            End If
            cy += _scrollY
            Dim lo As Integer = _pinnedRows, hi As Integer = _rows.Count - 1
            While lo <= hi
                Dim m As Integer = (lo + hi) \ 2
                If cy < _rowTop(m) Then
                    hi = m - 1
                ElseIf cy >= _rowTop(m) + _rowHeight(m) Then
                    lo = m + 1
                Else
                    Return m
                End If
            End While
            Return -1
        End Function

        Private Function ColAtX(x As Integer) As Integer
            If x < _view.X OrElse x >= _view.Right Then Return -1
            Dim cx As Integer = x - _view.X
            If cx < _pinnedWidth Then
                For i As Integer = 0 To _pinnedCols - 1
                    If _colWidth(i) > 0 AndAlso cx >= _colLeft(i) AndAlso cx < _colLeft(i) + _colWidth(i) Then Return i
                Next
                Return -1
            End If
            cx += _scrollX
            For i As Integer = _pinnedCols To _cols.Count - 1
                If _colWidth(i) > 0 AndAlso cx >= _colLeft(i) AndAlso cx < _colLeft(i) + _colWidth(i) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The row under the mouse, -1 where there is none.</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                Dim pt As Point = PointToClient(Control.MousePosition)
                Return HitTest(pt.X, pt.Y).Row
            End Get
        End Property

        ''' <summary>The column under the mouse, -1 where there is none.</summary>
        Public ReadOnly Property MouseCol As Integer
            Get
                Dim pt As Point = PointToClient(Control.MousePosition)
                Return HitTest(pt.X, pt.Y).Column
            End Get
        End Property

        Public Function HitTest(x As Integer, y As Integer) As HitTestInfo
            EnsureLayout()
            Dim pt As New Point(x, y)
            Dim row As Integer = RowAtY(y)
            Dim col As Integer = ColAtX(x)
            If row < 0 OrElse col < 0 Then Return New HitTestInfo(row, col, HitTestTypeEnum.None)
            Dim rc As Rectangle = GetCellRect(row, col)
            If row < _rows.Fixed Then
                ' Only column edges are tested for resizing, so no row ever yields a resize hit in
                ' this stub. C1FlexGrid also lets the user drag row edges when AllowResizing
                ' includes Rows.
                If (_allowResizing = AllowResizingEnum.Columns OrElse _allowResizing = AllowResizingEnum.Both) AndAlso _cols(col).AllowResizing Then
                    If x >= rc.Right - 3 Then Return New HitTestInfo(row, col, HitTestTypeEnum.ColumnResize)
                    If x <= rc.Left + 2 Then
                        Dim prev As Integer = col - 1
                        While prev >= 0 AndAlso _colWidth(prev) = 0
                            prev -= 1
                        End While
                        If prev >= 0 Then Return New HitTestInfo(row, prev, HitTestTypeEnum.ColumnResize)
                    End If
                End If
                Return New HitTestInfo(row, col, HitTestTypeEnum.ColumnHeader)
            End If
            If col < _cols.Fixed AndAlso col <> _tree.Column Then Return New HitTestInfo(row, col, HitTestTypeEnum.RowHeader)
            If col = _tree.Column AndAlso TreeButtonRect(row, rc).Contains(pt) Then Return New HitTestInfo(row, col, HitTestTypeEnum.OutlineTree)
            If IsCheckBoxCell(row, col) AndAlso CheckBoxRect(row, col, rc).Contains(pt) Then Return New HitTestInfo(row, col, HitTestTypeEnum.Checkbox)
            If col < _cols.Fixed Then Return New HitTestInfo(row, col, HitTestTypeEnum.RowHeader)
            Return New HitTestInfo(row, col, HitTestTypeEnum.Cell)
        End Function

        Public Function HitTest(pt As Point) As HitTestInfo
            Return HitTest(pt.X, pt.Y)
        End Function

        ''' <summary>The cell under the mouse.</summary>
        Public Function HitTest() As HitTestInfo
            Return HitTest(PointToClient(Control.MousePosition))
        End Function

        ''' <summary>Outline level of a row for drawing: its own for nodes, one below its node for data rows.</summary>
        Friend Function IndentLevel(row As Integer) As Integer
            Dim r As Row = _rows(row)
            If r._isNode Then Return r._level
            For i As Integer = row - 1 To _rows.Fixed Step -1
                If _rows(i)._isNode Then Return _rows(i)._level + 1
            Next
            Return 0
        End Function

        Private Function HasOutline() As Boolean
            For i As Integer = _rows.Fixed To _rows.Count - 1
                If _rows(i)._isNode Then Return True
            Next
            Return False
        End Function

        Private Function NodeHasChildren(row As Integer) As Boolean
            Return row + 1 < _rows.Count AndAlso _rows(row)._isNode AndAlso Not (_rows(row + 1)._isNode AndAlso _rows(row + 1)._level <= _rows(row)._level)
        End Function

        Private Function TreeButtonRect(row As Integer, cell As Rectangle) As Rectangle
            If Not NodeHasChildren(row) OrElse (_tree.Style And TreeStyleFlags.Symbols) = 0 Then Return Rectangle.Empty
            Dim x As Integer = cell.X + 3 + IndentLevel(row) * _tree.Indent
            Return New Rectangle(x, cell.Y + (cell.Height - TreeButtonSize) \ 2, TreeButtonSize, TreeButtonSize)
        End Function

        Private Function IsCheckBoxCell(row As Integer, col As Integer) As Boolean
            If IsFixedCell(row, col) Then Return False
            Dim v As Object = GetData(row, col)
            Return _cols(col).DataType Is GetType(Boolean) OrElse (_cols(col).DataType Is Nothing AndAlso TypeOf v Is Boolean)
        End Function

        Private Function CheckBoxRect(row As Integer, col As Integer, cell As Rectangle) As Rectangle
            Return New Rectangle(cell.X + (cell.Width - CheckBoxSize) \ 2, cell.Y + (cell.Height - CheckBoxSize) \ 2, CheckBoxSize, CheckBoxSize)
        End Function
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not _redraw Then Return
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            g.Clear(_styles.EmptyArea.BackColor)
            Dim drawn As New HashSet(Of Long)
            ' Scrolling cells first, then the frozen and fixed parts over them.
            For Each part As Integer In New Integer() {0, 1, 2, 3}
                Dim pinnedR As Boolean = (part And 1) <> 0
                Dim pinnedC As Boolean = (part And 2) <> 0
                Dim clip As New Rectangle(If(pinnedC, _view.X, _view.X + _pinnedWidth), If(pinnedR, _view.Y, _view.Y + _pinnedHeight),
                                          If(pinnedC, Math.Min(_pinnedWidth, _view.Width), Math.Max(0, _view.Width - _pinnedWidth)),
                                          If(pinnedR, Math.Min(_pinnedHeight, _view.Height), Math.Max(0, _view.Height - _pinnedHeight)))
                If clip.Width <= 0 OrElse clip.Height <= 0 Then Continue For
                g.SetClip(clip)
                drawn.Clear()
                Dim r0 As Integer = If(pinnedR, 0, _pinnedRows)
                Dim r1 As Integer = If(pinnedR, _pinnedRows - 1, _rows.Count - 1)
                Dim c0 As Integer = If(pinnedC, 0, _pinnedCols)
                Dim c1 As Integer = If(pinnedC, _pinnedCols - 1, _cols.Count - 1)
                If Not pinnedR Then r0 = Math.Max(r0, FirstRowFrom(_pinnedHeight + _scrollY))
                For r As Integer = r0 To r1
                    If _rowHeight(r) = 0 Then Continue For
                    Dim y As Integer = RowScreenTop(r)
                    If y >= clip.Bottom Then Exit For
                    For c As Integer = c0 To c1
                        If _colWidth(c) = 0 Then Continue For
                        Dim x As Integer = ColScreenLeft(c)
                        If x >= clip.Right Then Exit For
                        If x + _colWidth(c) <= clip.Left Then Continue For
                        ' Every AllowMerging value other than None and FixedOnly merges equal
                        ' neighbours freely in this stub. In C1FlexGrid the Restrict, Spill and
                        ' Nodes values limit or change which cells merge.
                        Dim m As CellRange = GetMergedRange(r, c)
                        Dim key As Long = CLng(m.r1) * 100000L + m.c1
                        If drawn.Contains(key) Then Continue For
                        drawn.Add(key)
                        Dim rc As Rectangle = Rectangle.Union(GetCellRect(m.r1, m.c1), GetCellRect(m.r2, m.c2))
                        PaintCell(g, m.r1, m.c1, rc)
                    Next
                Next
            Next
            g.ResetClip()
            If _borderStyle <> Util.BaseControls.BorderStyleEnum.None Then
                ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
            If _vScroll.Visible AndAlso _hScroll.Visible Then
                Using b As New SolidBrush(SystemColors.Control)
                    g.FillRectangle(b, New Rectangle(_vScroll.Left, _hScroll.Top, _vScroll.Width, _hScroll.Height))
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Function FirstRowFrom(contentY As Integer) As Integer
            Dim lo As Integer = _pinnedRows, hi As Integer = _rows.Count - 1, found As Integer = _rows.Count
            While lo <= hi
                Dim m As Integer = (lo + hi) \ 2
                If _rowTop(m) + _rowHeight(m) > contentY Then
                    found = m
                    hi = m - 1
                Else
                    lo = m + 1
                End If
            End While
            Return found
        End Function

        ''' <summary>
        ''' The block drawn as one cell: equal texts side by side in a row with AllowMerging, or one
        ''' above the other in a column with AllowMerging, as far as the grid's AllowMerging lets.
        ''' </summary>
        Friend Function GetMergedRange(row As Integer, col As Integer) As CellRange
            Dim result As New CellRange(Me, row, col, row, col)
            If _allowMerging = AllowMergingEnum.None Then Return result
            If _allowMerging = AllowMergingEnum.FixedOnly AndAlso Not IsFixedCell(row, col) Then Return result
            Dim text As String = GetDataDisplay(row, col)
            If text = "" Then Return result
            Dim fixedRow As Boolean = row < _rows.Fixed
            Dim fixedCol As Boolean = col < _cols.Fixed
            If _rows(row).AllowMerging Then
                While result.c1 > 0 AndAlso (result.c1 - 1 < _cols.Fixed) = fixedCol AndAlso GetDataDisplay(row, result.c1 - 1) = text
                    result.c1 -= 1
                End While
                While result.c2 < _cols.Count - 1 AndAlso (result.c2 + 1 < _cols.Fixed) = fixedCol AndAlso GetDataDisplay(row, result.c2 + 1) = text
                    result.c2 += 1
                End While
            End If
            If result.c1 = result.c2 AndAlso _cols(col).AllowMerging Then
                While result.r1 > 0 AndAlso (result.r1 - 1 < _rows.Fixed) = fixedRow AndAlso GetDataDisplay(result.r1 - 1, col) = text
                    result.r1 -= 1
                End While
                While result.r2 < _rows.Count - 1 AndAlso (result.r2 + 1 < _rows.Fixed) = fixedRow AndAlso GetDataDisplay(result.r2 + 1, col) = text
                    result.r2 += 1
                End While
            End If
            Return result
        End Function

        Private Function IsHighlighted(row As Integer, col As Integer) As Boolean
            If IsFixedCell(row, col) OrElse _row < 0 Then Return False
            If _highLight = HighLightEnum.Never Then Return False
            If _highLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus Then Return False
            If IsListBoxMode Then Return _rows(row)._selected
            Return Selection.Contains(row, col)
        End Function

        Private Sub PaintCell(g As Graphics, row As Integer, col As Integer, bounds As Rectangle)
            Dim style As CellStyle = GetCellStyleDisplay(row, col)
            If IsHighlighted(row, col) Then
                If row = _row AndAlso col = _col AndAlso Not IsRowMode Then
                    style.MergeWith(_styles.Focus)
                Else
                    style.MergeWith(_styles.Highlight)
                End If
            End If
            Dim text As String = GetDataDisplay(row, col)
            Dim img As Image = GetCellImage(row, col)
            If _drawMode = DrawModeEnum.OwnerDraw Then
                ' The handler draws over the cell's background.
                Using b As New SolidBrush(style.BackColor)
                    g.FillRectangle(b, bounds)
                End Using
                Dim e As New OwnerDrawCellEventArgs(g, row, col, bounds)
                ' The default drawing that follows uses the style, text and image read before the
                ' event. In C1FlexGrid a handler that leaves Handled unset can assign e.Style,
                ' e.Text or e.Image, and the grid draws the cell with those values.
                OnOwnerDrawCell(e)
                If e.Handled Then Return
            End If
            DrawCellDefault(g, row, col, bounds, style, text, img)
            If row = _row AndAlso col = _col AndAlso _focusRect <> FocusRectEnum.None AndAlso ContainsFocus AndAlso Not IsRowMode Then
                Dim fr As New Rectangle(bounds.X + 1, bounds.Y + 1, bounds.Width - 3, bounds.Height - 3)
                If _focusRect = FocusRectEnum.Solid OrElse _focusRect = FocusRectEnum.Heavy Then
                    Using p As New Pen(style.ForeColor, If(_focusRect = FocusRectEnum.Heavy, 2, 1))
                        g.DrawRectangle(p, fr)
                    End Using
                Else
                    ControlPaint.DrawFocusRectangle(g, fr)
                End If
            End If
        End Sub

        ''' <summary>Background, outline, check box or image, text and border of one cell.</summary>
        Private Sub DrawCellDefault(g As Graphics, row As Integer, col As Integer, bounds As Rectangle, style As CellStyle, text As String, img As Image)
            If style Is Nothing Then style = GetCellStyleDisplay(row, col)
            Using b As New SolidBrush(style.BackColor)
                g.FillRectangle(b, bounds)
            End Using
            Dim content As New Rectangle(bounds.X + 2, bounds.Y + 1, bounds.Width - 5, bounds.Height - 3)

            ' Only the expand and collapse button and the node image are drawn here. C1FlexGrid
            ' also draws the connecting tree lines when Tree.Style includes Lines.
            If col = _tree.Column AndAlso row >= _rows.Fixed AndAlso HasOutline() Then
                Dim indent As Integer = IndentLevel(row) * _tree.Indent
                Dim btn As Rectangle = TreeButtonRect(row, bounds)
                If Not btn.IsEmpty Then
                    Using p As New Pen(_tree.LineColor)
                        g.FillRectangle(Brushes.White, btn)
                        g.DrawRectangle(p, btn)
                        Dim mid As Integer = btn.Y + btn.Height \ 2
                        g.DrawLine(Pens.Black, btn.X + 2, mid, btn.Right - 2, mid)
                        If _rows(row)._collapsed Then g.DrawLine(Pens.Black, btn.X + btn.Width \ 2, btn.Y + 2, btn.X + btn.Width \ 2, btn.Bottom - 2)
                    End Using
                End If
                Dim shift As Integer = indent + TreeButtonSize + 5
                content.X += shift
                content.Width -= shift
                Dim nodeImage As Image = Nothing
                If _rows(row)._isNode Then nodeImage = If(_rows(row)._collapsed, _tree.NodeImageCollapsed, _tree.NodeImageExpanded)
                If nodeImage IsNot Nothing Then
                    g.DrawImage(nodeImage, content.X, content.Y + (content.Height - nodeImage.Height) \ 2, nodeImage.Width, nodeImage.Height)
                    content.X += nodeImage.Width + 2
                    content.Width -= nodeImage.Width + 2
                End If
            End If

            If IsCheckBoxCell(row, col) Then
                Dim v As Object = GetData(row, col)
                Dim isChecked As Boolean = TypeOf v Is Boolean AndAlso CBool(v)
                ControlPaint.DrawCheckBox(g, CheckBoxRect(row, col, bounds), If(isChecked, ButtonState.Checked Or ButtonState.Flat, ButtonState.Flat))
                text = ""
            End If

            If img IsNot Nothing Then
                Dim w As Integer = Math.Min(img.Width, Math.Max(0, content.Width))
                Dim h As Integer = Math.Min(img.Height, Math.Max(0, bounds.Height - 2))
                Dim ix As Integer = If(style.ImageAlign = ImageAlignEnum.RightCenter, content.Right - w,
                                       If(style.ImageAlign = ImageAlignEnum.CenterCenter AndAlso text = "", content.X + (content.Width - w) \ 2, content.X))
                g.DrawImage(img, ix, bounds.Y + (bounds.Height - h) \ 2, w, h)
                If style.ImageAlign = ImageAlignEnum.RightCenter Then
                    content.Width -= w + 2
                Else
                    content.X += w + 2
                    content.Width -= w + 2
                End If
            End If

            If text <> "" AndAlso content.Width > 0 Then
                TextRenderer.DrawText(g, text, style.Font, content, style.ForeColor, TextFlags(style, row, col))
            End If
            DrawBorder(g, bounds, style.Border)
        End Sub

        Private Function TextFlags(style As CellStyle, row As Integer, col As Integer) As TextFormatFlags
            Dim f As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding
            f = f Or If(style.WordWrap, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
            Dim a As TextAlignEnum = style.TextAlign
            Select Case a
                Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop, TextAlignEnum.GeneralTop
                    f = f Or TextFormatFlags.Top
                Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom, TextAlignEnum.GeneralBottom
                    f = f Or TextFormatFlags.Bottom
                Case Else
                    f = f Or TextFormatFlags.VerticalCenter
            End Select
            Select Case a
                Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
                    f = f Or TextFormatFlags.HorizontalCenter
                Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom
                    f = f Or TextFormatFlags.Right
                Case TextAlignEnum.GeneralTop, TextAlignEnum.GeneralCenter, TextAlignEnum.GeneralBottom
                    ' General: numbers and dates to the right, everything else to the left.
                    Dim v As Object = If(row >= 0 AndAlso col >= 0, GetData(row, col), Nothing)
                    If v IsNot Nothing AndAlso (TypeOf v Is Date OrElse (TypeOf v IsNot String AndAlso TypeOf v IsNot Boolean AndAlso TypeOf v Is IConvertible AndAlso Type.GetTypeCode(v.GetType()) >= TypeCode.SByte)) Then
                        f = f Or TextFormatFlags.Right
                    End If
            End Select
            Return f
        End Function

        Private Shared Sub DrawBorder(g As Graphics, bounds As Rectangle, border As CellBorder)
            If border.Style = BorderStyleEnum.None OrElse border.Width <= 0 Then Return
            Dim right As Boolean = border.Direction <> BorderDirEnum.Horizontal
            Dim bottom As Boolean = border.Direction <> BorderDirEnum.Vertical
            Dim x2 As Integer = bounds.Right - 1, y2 As Integer = bounds.Bottom - 1
            Select Case border.Style
                Case BorderStyleEnum.Raised, BorderStyleEnum.Inset, BorderStyleEnum.Groove, BorderStyleEnum.Fillet
                    Dim light As Color = If(border.Style = BorderStyleEnum.Inset, SystemColors.ControlDark, SystemColors.ControlLightLight)
                    Dim dark As Color = If(border.Style = BorderStyleEnum.Inset, SystemColors.ControlLightLight, SystemColors.ControlDark)
                    Using pl As New Pen(light), pd As New Pen(dark)
                        If bottom Then g.DrawLine(pl, bounds.X, bounds.Y, x2, bounds.Y)
                        If right Then g.DrawLine(pl, bounds.X, bounds.Y, bounds.X, y2)
                        If bottom Then g.DrawLine(pd, bounds.X, y2, x2, y2)
                        If right Then g.DrawLine(pd, x2, bounds.Y, x2, y2)
                    End Using
                Case Else
                    Using p As New Pen(border.Color, border.Width)
                        If border.Style = BorderStyleEnum.Dotted Then p.DashStyle = DashStyle.Dot
                        If bottom Then g.DrawLine(p, bounds.X, y2, x2, y2)
                        If right Then g.DrawLine(p, x2, bounds.Y, x2, y2)
                        If border.Style = BorderStyleEnum.Double Then
                            If bottom Then g.DrawLine(p, bounds.X, y2 - 2, x2, y2 - 2)
                            If right Then g.DrawLine(p, x2 - 2, bounds.Y, x2 - 2, y2)
                        End If
                    End Using
            End Select
        End Sub
#End Region

#Region "Outline"
        ''' <summary>Collapses or expands a node row, raising BeforeCollapse (cancelable) and AfterCollapse.</summary>
        Friend Sub SetCollapsed(r As Row, value As Boolean)
            If Not r._isNode OrElse r._collapsed = value Then Return
            Dim index As Integer = r.Index
            Dim e As New RowColEventArgs(index, -1)
            OnBeforeCollapse(e)
            If e.Cancel Then Return
            r._collapsed = value
            LayoutChanged()
            OnAfterCollapse(New RowColEventArgs(index, -1))
        End Sub
#End Region

#Region "Mouse"
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If CanFocus AndAlso Not ContainsFocus Then Focus()
            Dim before As New BeforeMouseDownEventArgs(e)
            OnBeforeMouseDown(before)
            If Not before.Cancel Then HandleMouseDown(e)
            MyBase.OnMouseDown(e)
        End Sub

        Private Sub HandleMouseDown(e As MouseEventArgs)
            If _editor IsNot Nothing AndAlso Not FinishEditing(False) Then Return
            If e.Button <> MouseButtons.Left Then Return
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            Select Case ht.Type
                Case HitTestTypeEnum.ColumnResize
                    ' The drag starts without any event in this stub, and only AfterResizeColumn
                    ' is raised when the mouse is released. C1FlexGrid first raises
                    ' BeforeResizeColumn, which a handler can cancel.
                    _resizeCol = ht.Column
                    _resizeStartX = e.X
                    _resizeStartWidth = _colWidth(ht.Column)
                Case HitTestTypeEnum.OutlineTree
                    SetCollapsed(_rows(ht.Row), Not _rows(ht.Row)._collapsed)
                Case HitTestTypeEnum.ColumnHeader
                    _headerCol = ht.Column
                    _headerDown = e.Location
                    _headerDragging = False
                Case HitTestTypeEnum.Cell, HitTestTypeEnum.RowHeader, HitTestTypeEnum.Checkbox
                    Dim wasCurrent As Boolean = (ht.Row = _row AndAlso ht.Column = _col)
                    Dim col As Integer = If(ht.Column < _cols.Fixed, If(_col >= _cols.Fixed, _col, _cols.Fixed), ht.Column)
                    Dim shift As Boolean = (ModifierKeys And Keys.Shift) = Keys.Shift
                    Dim ctrl As Boolean = (ModifierKeys And Keys.Control) = Keys.Control
                    If IsListBoxMode Then
                        If shift AndAlso _row >= _rows.Fixed Then
                            For i As Integer = Math.Min(_row, ht.Row) To Math.Max(_row, ht.Row)
                                _rows(i)._selected = True
                            Next
                        ElseIf ctrl Then
                            _rows(ht.Row)._selected = Not _rows(ht.Row)._selected
                        Else
                            For Each r As Row In _rows
                                r._selected = False
                            Next
                            _rows(ht.Row)._selected = True
                        End If
                        InvalidateGrid()
                        MoveSelection(ht.Row, col, ht.Row, col)
                    ElseIf shift AndAlso _row >= 0 Then
                        MoveSelection(_row, _col, ht.Row, col)
                    Else
                        If Not MoveSelection(ht.Row, col, ht.Row, col) Then Return
                        _selecting = True
                    End If
                    If DragMode = DragModeEnum.Automatic Then _dragStart = e.Location
                    If ht.Type = HitTestTypeEnum.Checkbox Then
                        ToggleCheckBox(ht.Row, ht.Column)
                    ElseIf wasCurrent AndAlso ht.Type = HitTestTypeEnum.Cell AndAlso Not shift AndAlso Not ctrl AndAlso _row = ht.Row AndAlso _col = ht.Column Then
                        StartEditing(ht.Row, ht.Column)
                    End If
            End Select
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim hover As HitTestInfo = HitTest(e.X, e.Y)
            If hover.Row <> _hoverRow OrElse hover.Column <> _hoverCol Then
                LeaveHoverCell()
                _hoverRow = hover.Row
                _hoverCol = hover.Column
                If _hoverRow >= 0 AndAlso _hoverCol >= 0 Then RaiseEvent MouseEnterCell(Me, New RowColEventArgs(_hoverRow, _hoverCol))
            End If
            If _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(0, _resizeStartWidth + e.X - _resizeStartX)
            ElseIf _headerCol >= 0 Then
                ' Only column headers can be dragged in this stub, and a Rows value of
                ' AllowDragging has no effect. C1FlexGrid also lets the user drag rows by their
                ' headers when AllowDragging includes Rows.
                If Not _headerDragging AndAlso Math.Abs(e.X - _headerDown.X) > SystemInformation.DragSize.Width AndAlso
                   (_allowDragging = AllowDraggingEnum.Columns OrElse _allowDragging = AllowDraggingEnum.Both) AndAlso
                   _headerCol >= _cols.Fixed AndAlso _cols(_headerCol).AllowDragging Then
                    _headerDragging = True
                    Cursor = Cursors.SizeWE
                End If
            ElseIf _dragStart.HasValue AndAlso e.Button = MouseButtons.Left Then
                Dim d As Size = SystemInformation.DragSize
                If Math.Abs(e.X - _dragStart.Value.X) > d.Width OrElse Math.Abs(e.Y - _dragStart.Value.Y) > d.Height Then
                    _dragStart = Nothing
                    _selecting = False
                    OnStartDrag(New DragEventArgs(Nothing, 0, e.X, e.Y, DragDropEffects.All, DragDropEffects.None))
                End If
            ElseIf _selecting AndAlso e.Button = MouseButtons.Left Then
                Dim ht As HitTestInfo = HitTest(e.X, e.Y)
                If ht.Row >= _rows.Fixed AndAlso ht.Column >= _cols.Fixed Then MoveSelection(_row, _col, ht.Row, ht.Column)
            Else
                Dim ht As HitTestInfo = HitTest(e.X, e.Y)
                Cursor = If(ht.Type = HitTestTypeEnum.ColumnResize, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If _resizeCol >= 0 Then
                Dim c As Integer = _resizeCol
                _resizeCol = -1
                OnAfterResizeColumn(New RowColEventArgs(-1, c))
            ElseIf _headerCol >= 0 Then
                Dim c As Integer = _headerCol
                _headerCol = -1
                If _headerDragging Then
                    _headerDragging = False
                    Cursor = Cursors.Default
                    Dim target As Integer = ColAtX(e.X)
                    If target >= _cols.Fixed AndAlso target <> c Then
                        _cols.Move(c, target)
                        OnAfterDragColumn(New DragRowColEventArgs(-1, target))
                    End If
                ElseIf _allowSorting <> AllowSortingEnum.None AndAlso c >= _cols.Fixed AndAlso _cols(c).AllowSorting AndAlso ColAtX(e.X) = c Then
                    Dim order As SortFlags = If(_cols(c)._sort = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending)
                    Sort(order, c)
                End If
            End If
            _selecting = False
            _dragStart = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            LeaveHoverCell()
            MyBase.OnMouseLeave(e)
        End Sub

        Private Sub LeaveHoverCell()
            If _hoverRow >= 0 AndAlso _hoverCol >= 0 Then RaiseEvent MouseLeaveCell(Me, New RowColEventArgs(_hoverRow, _hoverCol))
            _hoverRow = -1
            _hoverCol = -1
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            Dim pt As Point = PointToClient(MousePosition)
            ' A handler of BeforeDoubleClick may cancel the double click and the edit it starts.
            Dim before As New BeforeMouseDownEventArgs(New MouseEventArgs(MouseButtons.Left, 2, pt.X, pt.Y, 0))
            RaiseEvent BeforeDoubleClick(Me, before)
            If before.Cancel Then Return
            MyBase.OnDoubleClick(e)
            Dim ht As HitTestInfo = HitTest(pt.X, pt.Y)
            If ht.Type = HitTestTypeEnum.Cell AndAlso _editor Is Nothing Then StartEditing(ht.Row, ht.Column)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollTo(_scrollX, _scrollY - Math.Sign(e.Delta) * 3 * _rows.DefaultSize)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            InvalidateGrid()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            InvalidateGrid()
        End Sub
#End Region

#Region "Keys"
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter
                    Return True
                Case Keys.Tab
                    Return KeyActionTab <> KeyActionEnum.None AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _rows.Count = 0 OrElse _cols.Count = 0 Then Return
            Dim row As Integer = If(e.Shift AndAlso Not IsListBoxMode, _rowSel, _row)
            Dim col As Integer = If(e.Shift AndAlso Not IsListBoxMode, _colSel, _col)
            Dim page As Integer = Math.Max(1, (_view.Height - _pinnedHeight) \ Math.Max(1, _rows.DefaultSize))
            Select Case e.KeyCode
                Case Keys.Up : row = NextVisibleRow(row, -1)
                Case Keys.Down : row = NextVisibleRow(row, 1)
                Case Keys.PageUp : row = NextVisibleRow(row, -page)
                Case Keys.PageDown : row = NextVisibleRow(row, page)
                Case Keys.Left : col = NextVisibleCol(col, -1)
                Case Keys.Right : col = NextVisibleCol(col, 1)
                Case Keys.Home
                    If e.Control Then row = NextVisibleRow(_rows.Fixed - 1, 1) Else col = NextVisibleCol(_cols.Fixed - 1, 1)
                Case Keys.End
                    If e.Control Then row = NextVisibleRow(_rows.Count, -1) Else col = NextVisibleCol(_cols.Count, -1)
                Case Keys.Enter
                    e.Handled = True
                    MoveByKeyAction(KeyActionEnter)
                    Return
                Case Keys.Tab
                    If KeyActionTab = KeyActionEnum.None Then Return
                    e.Handled = True
                    MoveByKeyAction(KeyActionTab, e.Shift)
                    Return
                Case Keys.F2
                    e.Handled = True
                    StartEditing()
                    Return
                Case Keys.Space
                    If _row >= 0 AndAlso _col >= 0 AndAlso IsCheckBoxCell(_row, _col) Then
                        e.Handled = True
                        ToggleCheckBox(_row, _col)
                    End If
                    Return
                Case Else
                    Return
            End Select
            e.Handled = True
            If e.Shift AndAlso Not IsListBoxMode AndAlso _selectionMode <> SelectionModeEnum.Cell AndAlso _selectionMode <> SelectionModeEnum.Row Then
                MoveSelection(_row, _col, row, col)
            Else
                If IsListBoxMode AndAlso row <> _row Then
                    For Each r As Row In _rows
                        r._selected = False
                    Next
                    If row >= _rows.Fixed Then _rows(row)._selected = True
                End If
                MoveSelection(row, col, row, col)
            End If
            ShowCell(row, col)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse _editor IsNot Nothing OrElse Char.IsControl(e.KeyChar) Then Return
            If _row < 0 OrElse _col < 0 OrElse IsCheckBoxCell(_row, _col) Then Return
            If StartEditing(_row, _col) Then
                Dim tb As TextBoxBase = TryCast(_editor, TextBoxBase)
                If tb IsNot Nothing Then
                    tb.Text = e.KeyChar.ToString()
                    tb.SelectionStart = tb.TextLength
                    e.Handled = True
                ElseIf TypeOf _editor Is ComboBox AndAlso DirectCast(_editor, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then
                    _editor.Text = e.KeyChar.ToString()
                    DirectCast(_editor, ComboBox).SelectionStart = 1
                    e.Handled = True
                End If
            End If
        End Sub

        ''' <summary>Moves the cursor after Enter or Tab as the key action says.</summary>
        Private Sub MoveByKeyAction(action As KeyActionEnum, Optional backwards As Boolean = False)
            Dim row As Integer = _row, col As Integer = _col
            Dim stepValue As Integer = If(backwards, -1, 1)
            Select Case action
                Case KeyActionEnum.MoveDown
                    row = NextVisibleRow(row, stepValue)
                Case KeyActionEnum.MoveAcross
                    Dim nextCol As Integer = NextVisibleCol(col, stepValue)
                    If nextCol = col Then
                        Dim nextRow As Integer = NextVisibleRow(row, stepValue)
                        If nextRow <> row Then
                            row = nextRow
                            col = If(backwards, NextVisibleCol(_cols.Count, -1), NextVisibleCol(_cols.Fixed - 1, 1))
                        End If
                    Else
                        col = nextCol
                    End If
                ' Any other action leaves the cursor where it is in this stub, including the
                ' library's MoveAcrossOut. In C1FlexGrid, MoveAcrossOut moves across the cells and
                ' then passes focus out of the grid after the last cell.
                Case Else
                    Return
            End Select
            MoveSelection(row, col, row, col)
            ShowCell(row, col)
        End Sub

        Private Function NextVisibleRow(row As Integer, delta As Integer) As Integer
            EnsureLayout()
            Dim dirStep As Integer = Math.Sign(delta)
            Dim result As Integer = row
            Dim i As Integer = row
            Dim remaining As Integer = Math.Abs(delta)
            While remaining > 0
                i += dirStep
                If i < _rows.Fixed OrElse i >= _rows.Count Then Exit While
                If _rowHeight(i) > 0 Then
                    result = i
                    remaining -= 1
                End If
            End While
            Return result
        End Function

        Private Function NextVisibleCol(col As Integer, delta As Integer) As Integer
            EnsureLayout()
            Dim result As Integer = col
            Dim i As Integer = col
            Do
                i += Math.Sign(delta)
                If i < _cols.Fixed OrElse i >= _cols.Count Then Exit Do
                If _colWidth(i) > 0 Then
                    result = i
                    Exit Do
                End If
            Loop
            Return result
        End Function
#End Region

    End Class

End Namespace
