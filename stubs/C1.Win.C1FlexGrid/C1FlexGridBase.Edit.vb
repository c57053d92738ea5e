' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): editing a cell. Written from
' the suite's callers and handlers. A text box, a combo box (Column.ComboList) or the column's own
' Editor control is laid over the cell; check boxes (Boolean columns) toggle in place. The events come
' in the order BeforeEdit, StartEdit, SetupEditor, (KeyDownEdit, KeyPressEdit, ChangeEdit),
' ValidateEdit, CellChanged, AfterEdit, LeaveEdit.
Imports System.Globalization
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase

        Private _editor As Control
        Private _editRow As Integer = -1
        Private _editCol As Integer = -1
        Private _textEditor As GridTextBox
        Private _comboEditor As GridComboBox
        Private ReadOnly _adopted As New HashSet(Of Control)
        Private _finishing As Boolean

        ''' <summary>The control editing a cell now, or Nothing.</summary>
        Public ReadOnly Property Editor As Control
            Get
                Return _editor
            End Get
        End Property

        ''' <summary>Hooks a control up as a cell editor of this grid.</summary>
        Friend Sub AdoptEditor(c As Control)
            If _adopted.Contains(c) Then Return
            _adopted.Add(c)
            c.Visible = False
            If c.Parent IsNot Me Then Controls.Add(c)
            AddHandler c.KeyDown, AddressOf Editor_KeyDown
            AddHandler c.KeyPress, AddressOf Editor_KeyPress
            AddHandler c.TextChanged, AddressOf Editor_TextChanged
            AddHandler c.Leave, AddressOf Editor_Leave
        End Sub

        Private Function CanEdit(row As Integer, col As Integer) As Boolean
            If row < _rows.Fixed OrElse col < _cols.Fixed OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return False
            Return _allowEditing AndAlso _cols(col).AllowEditing AndAlso _rows(row).AllowEditing
        End Function

        Public Function StartEditing() As Boolean
            Return StartEditing(_row, _col)
        End Function

        ''' <summary>Moves to the cell and opens its editor; False when the cell may not be edited.</summary>
        Public Function StartEditing(row As Integer, col As Integer) As Boolean
            If _editor IsNot Nothing AndAlso Not FinishEditing(False) Then Return False
            If Not CanEdit(row, col) Then Return False
            If (row <> _row OrElse col <> _col) AndAlso Not MoveSelection(row, col, row, col) Then Return False
            Dim e As New RowColEventArgs(row, col)
            OnBeforeEdit(e)
            If e.Cancel Then Return False
            e = New RowColEventArgs(row, col)
            OnStartEdit(e)
            If e.Cancel Then Return False
            If IsCheckBoxCell(row, col) Then Return CommitCheckBox(row, col)

            ShowCell(row, col)
            Dim ed As Control = ChooseEditor(col)
            _editRow = row
            _editCol = col
            Dim value As Object = GetData(row, col)
            Dim text As String = If(_cols(col).DataMap IsNot Nothing, GetDataDisplay(row, col), If(value Is Nothing, "", Convert.ToString(value, CultureInfo.CurrentCulture)))
            Dim combo As ComboBox = TryCast(ed, ComboBox)
            If combo IsNot Nothing AndAlso combo.DropDownStyle = ComboBoxStyle.DropDownList Then
                combo.SelectedIndex = combo.FindStringExact(text)
            Else
                ed.Text = text
            End If
            Dim style As CellStyle = GetCellStyleDisplay(row, col)
            ed.Font = style.Font
            _editor = ed
            PlaceEditor()
            OnSetupEditor(New RowColEventArgs(row, col))
            If _editor IsNot ed Then Return False
            ed.Visible = True
            ed.BringToFront()
            ed.Focus()
            Dim tb As TextBoxBase = TryCast(ed, TextBoxBase)
            If tb IsNot Nothing Then tb.SelectAll()
            Return True
        End Function

        Private Function ChooseEditor(col As Integer) As Control
            Dim c As Column = _cols(col)
            If c.Editor IsNot Nothing Then
                AdoptEditor(c.Editor)
                Return c.Editor
            End If
            If c.ComboList <> "" OrElse c.DataMap IsNot Nothing Then
                If _comboEditor Is Nothing Then
                    _comboEditor = New GridComboBox()
                    AdoptEditor(_comboEditor)
                End If
                ' A list starting with "|" lets the user type other values too.
                _comboEditor.DropDownStyle = If(c.ComboList.StartsWith("|"), ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                _comboEditor.Items.Clear()
                If c.DataMap IsNot Nothing Then
                    For Each item As Object In c.DataMap.Values
                        _comboEditor.Items.Add(Convert.ToString(item, CultureInfo.CurrentCulture))
                    Next
                Else
                    ' Items are split on "|" alone, so a ComboList of "..." becomes a one-item
                    ' drop-down list in this stub. In C1FlexGrid, "..." gives the cell an ellipsis
                    ' button that raises CellButtonClick, and "|..." gives an editable text with
                    ' that button.
                    For Each item As String In c.ComboList.Split("|"c)
                        If item <> "" Then _comboEditor.Items.Add(item)
                    Next
                End If
                Return _comboEditor
            End If
            If _textEditor Is Nothing Then
                _textEditor = New GridTextBox() With {.BorderStyle = BorderStyle.None}
                AdoptEditor(_textEditor)
            End If
            Return _textEditor
        End Function

        Private Sub PlaceEditor()
            If _editor Is Nothing OrElse _editRow >= _rows.Count OrElse _editCol >= _cols.Count Then Return
            Dim rc As Drawing.Rectangle = GetCellRect(_editRow, _editCol)
            rc.Width -= 1
            rc.Height -= 1
            _editor.Bounds = rc
        End Sub

        ''' <summary>Toggles a check box cell the user clicked, as an edit with its events.</summary>
        Private Sub ToggleCheckBox(row As Integer, col As Integer)
            If Not CanEdit(row, col) Then Return
            Dim e As New RowColEventArgs(row, col)
            OnBeforeEdit(e)
            If e.Cancel Then Return
            CommitCheckBox(row, col)
        End Sub

        Private Function CommitCheckBox(row As Integer, col As Integer) As Boolean
            Dim v As New ValidateEditEventArgs(row, col)
            OnValidateEdit(v)
            If v.Cancel Then Return False
            Dim current As Object = GetData(row, col)
            SetData(row, col, Not (TypeOf current Is Boolean AndAlso CBool(current)))
            OnAfterEdit(New RowColEventArgs(row, col))
            Return True
        End Function

        Public Function FinishEditing() As Boolean
            Return FinishEditing(False)
        End Function

        ''' <summary>
        ''' Ends the edit: with cancel the value is dropped, otherwise ValidateEdit may refuse it and the
        ''' text is stored as the column's DataType. False while the edit goes on.
        ''' </summary>
        Public Function FinishEditing(cancel As Boolean) As Boolean
            If _editor Is Nothing Then Return True
            If _finishing Then Return False
            _finishing = True
            Try
                Dim row As Integer = _editRow, col As Integer = _editCol
                Dim ed As Control = _editor
                If Not cancel Then
                    Dim v As New ValidateEditEventArgs(row, col)
                    OnValidateEdit(v)
                    If v.Cancel Then Return False
                    Dim converted As Boolean
                    Dim value As Object = Coerce(MapBack(col, ed.Text), _cols(col).DataType, converted)
                    If Not converted Then
                        If ed.ContainsFocus Then Return False
                        cancel = True
                    Else
                        SetData(row, col, value, False)
                    End If
                End If
                Dim hadFocus As Boolean = ed.ContainsFocus
                _editor = Nothing
                ed.Visible = False
                If Not cancel Then OnAfterEdit(New RowColEventArgs(row, col))
                OnLeaveEdit(New RowColEventArgs(row, col))
                If hadFocus AndAlso CanFocus Then Focus()
                InvalidateGrid()
                Return True
            Finally
                _finishing = False
            End Try
        End Function

        ''' <summary>The key of the column's DataMap that shows as text; the text itself without a map.</summary>
        Private Function MapBack(col As Integer, text As String) As Object
            Dim map As IDictionary = _cols(col).DataMap
            If map Is Nothing Then Return text
            For Each entry As DictionaryEntry In map
                If Convert.ToString(entry.Value, CultureInfo.CurrentCulture) = text Then Return entry.Key
            Next
            Return text
        End Function

        ''' <summary>The selected text of the editor.</summary>
        Friend ReadOnly Property EditorSelectedText As String
            Get
                Dim tb As TextBoxBase = TryCast(_editor, TextBoxBase)
                If tb IsNot Nothing Then Return tb.SelectedText
                Dim cb As ComboBox = TryCast(_editor, ComboBox)
                If cb IsNot Nothing Then Return cb.SelectedText
                Return ""
            End Get
        End Property

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            If sender IsNot _editor Then Return
            Dim ed As Control = _editor
            Dim ke As New KeyEditEventArgs(_editRow, _editCol, e)
            OnKeyDownEdit(ke)
            If ke.Handled Then
                e.Handled = True
                Return
            End If
            If _editor IsNot ed Then Return
            Dim combo As ComboBox = TryCast(ed, ComboBox)
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    FinishEditing(True)
                Case Keys.Enter
                    e.Handled = True
                    If FinishEditing(False) Then MoveByKeyAction(KeyActionEnter)
                Case Keys.Tab
                    e.Handled = True
                    If FinishEditing(False) Then MoveByKeyAction(If(KeyActionTab = KeyActionEnum.None, KeyActionEnum.MoveAcross, KeyActionTab), e.Shift)
                Case Keys.Up, Keys.Down
                    If combo IsNot Nothing Then Return
                    e.Handled = True
                    If FinishEditing(False) Then
                        Dim r As Integer = NextVisibleRow(_row, If(e.KeyCode = Keys.Up, -1, 1))
                        MoveSelection(r, _col, r, _col)
                        ShowCell(r, _col)
                    End If
            End Select
        End Sub

        Private Sub Editor_KeyPress(sender As Object, e As KeyPressEventArgs)
            If sender IsNot _editor Then
                If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ChrW(27) Then e.Handled = True
                Return
            End If
            Dim ke As New KeyPressEditEventArgs(_editRow, _editCol, e.KeyChar)
            OnKeyPressEdit(ke)
            If ke.Handled Then e.Handled = True
            If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ChrW(27) OrElse e.KeyChar = ControlChars.Tab Then e.Handled = True
        End Sub

        Private Sub Editor_TextChanged(sender As Object, e As EventArgs)
            If sender Is _editor AndAlso Not _finishing Then OnChangeEdit(EventArgs.Empty)
        End Sub

        Private Sub Editor_Leave(sender As Object, e As EventArgs)
            If sender IsNot _editor Then Return
            If Not FinishEditing(False) Then FinishEditing(True)
        End Sub

        ''' <summary>The text box editor; keeps the keys that end an edit away from the form.</summary>
        Private Class GridTextBox
            Inherits TextBox

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Escape, Keys.Tab, Keys.Up, Keys.Down
                        Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class

        Private Class GridComboBox
            Inherits ComboBox

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Escape, Keys.Tab
                        Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class

    End Class

End Namespace
