Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic

''' <summary>
''' Numeric text box laid over one grid cell while editing; hidden between edits, it writes its text
''' back to the cell when it loses focus.
''' </summary>
Public Class FlexNumericEditor
    Inherits Qualevia.Allgemein.Controls.NumericTextBox


    Private WithEvents _owner As C1FlexGridClassic

    ' info about the cell being edited
    Private _row, _col As Integer
    Private _pendingKey As Char = ControlChars.NullChar
    Private _cancel As Boolean = False

    Public Sub New(ByVal owner As C1FlexGridClassic)

        ' hide until edit time
        Visible = False

        ' prepare appearance as needed
        AutoSize = False
        BackColor = Color.Beige
        BorderStyle = BorderStyle.None

        ' keep reference to the grid
        _owner = owner

        ' add ourselves to the grid's Controls collection
        _owner.Controls.Add(Me)
    End Sub

    Public Sub CallBeforeDispose()
        _owner.Controls.Remove(Me)
    End Sub

    Public Sub StartEditing(ByVal row As Integer, ByVal col As Integer)

        ' save info about the cell we're editing
        _row = row
        _col = col
        _cancel = False

        ' position ourselves on the cell
        Dim r As Rectangle = _owner.GetCellRect(row, col, True)
        r.Width -= 1
        r.Height -= 1
        Bounds = r

        ' set the editor's text to the cell's contents
        Me.Text = ""
        ' Only a printable key above space replaces the cell's value; a null, control or space key
        ' shows the current value instead.
        If _pendingKey > " " Then
            Me.Text = _pendingKey.ToString
        ElseIf Not _owner(row, col) Is Nothing Then
            Me.Text = _owner(row, col).ToString
        End If

        ' show on top of grid and select contents
        MyBase.Select(Me.Text.Length, 0)
        Visible = True
        MyBase.Select() ' make sure we have the focus
    End Sub

    Public Sub SetPendingKey(ByVal chr As Char)
        ' save last key pressed on the grid (to start edit mode)
        _pendingKey = chr
    End Sub

    Public Sub UpdatePosition()
        ' resize if user changed column widths or scrolled
        ' but make sure we don't cover the fixed area

        ' start with cell boundaries
        Dim rcCell As Rectangle = _owner.GetCellRect(_row, _col, False)

        ' limit to grid's client rectangle
        Dim rc As Rectangle = _owner.ClientRectangle

        ' clip with fixed cell boundaries
        Dim rcFix As Rectangle = _owner.GetCellRect(_owner.FixedRows, _owner.FixedCols, False)
        ' The clip area runs from the first non-fixed cell to the client's right and bottom edge,
        ' so fixed rows and columns stay uncovered.
        rc.X = rcFix.X
        rc.Y = rcFix.Y
        rc.Width -= rc.X
        rc.Height -= rc.Y

        ' and make sure we don't cover the fixed area
        rcCell = Rectangle.Intersect(rcCell, rc)

        ' got enough room for the editor?
        If rcCell.Width > 0 Then
            ' Only positive sizes shrink, so an empty intersection never yields negative bounds.
            rcCell.Width -= 1
        End If

        If rcCell.Height > 0 Then
            rcCell.Height -= 1
        End If

        ' apply 
        Bounds = rcCell
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        ' when the editor loses focus, assign text to cell and call OnAfterEdit
        MyBase.OnLeave(e)
        ' The cell gets the text before the after-edit handler runs, so that handler sees the new
        ' value.
        If Not _cancel Then
            _owner.TextMatrix(_row, _col) = Me.Text
            _owner.Focus()
            frmStart.flexDetailAfterEdit(_row, _col, False, False)
        End If

        ' and hide editor under the grid to avoid re-triggering GotFocus
        _pendingKey = ControlChars.NullChar
        Visible = False
    End Sub

    ''' <summary>
    ''' Without this, Tab and Enter are taken as dialog keys; modified keys such as Shift+Tab do not
    ''' match and go to the base class.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keydata As Keys) As Boolean
        ' make sure we get certain keys
        If keydata = Keys.Tab Or keydata = Keys.Enter Then
            Return True
        End If
        Return MyBase.IsInputKey(keydata)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Escape
                ' ESC cancels editing
                _cancel = True
                ' _cancel is set first because focusing the grid raises Leave, which then skips
                ' the write-back.
                _owner.Select()
                e.Handled = True

            Case Keys.Tab, Keys.Enter, Keys.PageUp, Keys.PageDown, Keys.Up, Keys.Down
                ' TAB, ENTER and navigation keys end editing
                _owner.Select()
                e.Handled = True
                ' Select above raises Leave, committing the value before the current cell moves.
                MoveCursor(e.KeyCode)

            Case Else
                ' not an editing key: let base class handle it
                MyBase.OnKeyDown(e)
        End Select
    End Sub

    Protected Sub MoveCursor(ByVal key As Keys)

        Dim row As Integer = _owner.Row
        Dim col As Integer = _owner.Col

        Dim moveFocus As Boolean = True

        Select Case key
            Case Keys.Enter
                ' The helper positions the grid itself; the Select below would override it.
                moveFocus = (False)
                Call Flex_PositionToNextEditableCell(_owner, FlexCellWeiterschaltung.LeftRightDown, "")

            Case Keys.Tab
                col += 1
            Case Keys.Up
                row -= 1
            Case Keys.Down
                row += 1
            Case Keys.PageUp
                ' Clamped below, not wrapped: from row 5 with one fixed row this lands on row 1.
                row -= 10
            Case Keys.PageDown
                row += 10
        End Select

        ' move to new cell within the non-fixed area
        If row < _owner.FixedRows Then row = _owner.FixedRows
        If col < _owner.FixedCols Then col = _owner.FixedCols
        If row > _owner.Rows - 1 Then row = _owner.Rows - 1
        If col > _owner.Cols - 1 Then col = _owner.Cols - 1
        If moveFocus Then
            _owner.Select(row, col)
        End If
        _owner.Focus()
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' swallow bell sounds (ENTER, ESC, TAB)
        Select Case e.KeyChar
            Case ControlChars.Tab, ControlChars.Cr, ChrW(27)
                e.Handled = True
            Case Else
                ' let base class handle the key
                MyBase.OnKeyPress(e)
        End Select
    End Sub

End Class
