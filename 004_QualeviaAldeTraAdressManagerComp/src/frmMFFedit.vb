' Lets the user build or edit a filter (cMFF) as grid rows of open brackets, field, condition,
' value, close brackets and UND/ODER connector, and turns those rows into an SQL-style condition
' string. On load, an existing filter's text is split back into rows, and the expression rebuilt
' from them is kept as the baseline. Grid edits keep LIKE conditions and "*" wildcards in step
' and, for new filters, regenerate the name. OK checks that every row is filled and the brackets
' balance, then updates or creates the filter and sets FilterChanged. Test sends the current
' expression to the database logic for a result count.
Imports C1.Win.C1FlexGrid

Friend Class frmMFFedit

    ''' <summary>
    ''' Held as a field, not a local, because fg_SetupEditor refills its items for each row and its
    ''' SelectedIndexChanged handler writes into the current cell.
    ''' </summary>
    Private WithEvents cmbValues As ComboBox

    Private _Filter As cMFF
    Public Property Filter() As cMFF
        Get
            Return _Filter
        End Get
        Set(ByVal value As cMFF)
            _Filter = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by the OK handler, when a new filter is created or the name or expression differs
    ''' from what was loaded; callers read it after the dialog closes.
    ''' </summary>
    Private _FilterChanged As Boolean = False
    Public ReadOnly Property FilterChanged() As Boolean
        Get
            Return _FilterChanged
        End Get
    End Property

    ''' <summary>
    ''' Expression rebuilt from the grid right after loading, so OK compares two outputs of
    ''' BuildExpression and not the stored text; it stays Nothing when no filter was passed in.
    ''' </summary>
    Private sExpressionOriginal As String

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim sExpressionNew As String

        ' On failure, CheckCompleteness has already opened the editor on the first empty cell, so
        ' no message is shown; brackets are checked only once all cells are filled.
        If Me.CheckCompleteness() = True Then
            If Me.CheckBrackets() = False Then
                MsgBox("Klammer-Fehler!", MsgBoxStyle.Critical, "Klammer-Fehler")
                Exit Sub
            End If
            sExpressionNew = Me.BuildExpression()
            If Not Filter Is Nothing Then
                If Not sExpressionOriginal.Equals(sExpressionNew) Then
                    Filter.FilterText = sExpressionNew
                    _FilterChanged = True
                End If
                If Not Filter.Name.Equals(Me.txtBox_FilterName.Text) Then
                    Filter.SetName(Me.txtBox_FilterName.Text)
                    _FilterChanged = True
                End If
            Else
                ' No filter was passed in, so the dialog creates one; FilterChanged is then always
                ' True.
                Filter = New cMFF(Me.txtBox_FilterName.Text, sExpressionNew)
                _FilterChanged = True
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cb As ComboBox
        Dim alFilterEntries As List(Of String())

        ' GetHicon creates an unmanaged icon handle that Icon.FromHandle does not own, so the icon
        ' is cloned before the handle is released with DestroyIcon.
        Dim hIcon As IntPtr = My.Resources.FILTER.GetHicon
        Me.Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
        DestroyIcon(hIcon)

        Me.ListBoxFelder.Items.AddRange(cDbFields.DbFields)

        Me.fg.EditOptions = EditFlags.AutoSearch Or EditFlags.MultiCheck

        'first column editor -> "open brackets"...
        cb = New ComboBox
        cb.FlatStyle = FlatStyle.Flat
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.Items.AddRange(New String() {"(", "((", "((("})
        AddHandler cb.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("OpenBrackets").Editor = cb

        'second column editor -> "field name"...
        cb = New ComboBox
        cb.FlatStyle = FlatStyle.Flat
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.Items.AddRange(cDbFields.DbFields)
        cb.DropDownHeight = 150
        AddHandler cb.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("Feldname").Editor = cb

        'third column editor -> "condition"...
        cb = New ComboBox
        cb.FlatStyle = FlatStyle.Flat
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.Items.AddRange(New String() {"=", ">=", ">", "<>", "<", "<=", Trt("WIE"), Trt("NICHT WIE")})
        AddHandler cb.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("Bedingung").Editor = cb

        'fourth column editor -> "value"...
        Me.cmbValues = New ComboBox
        Me.cmbValues.FlatStyle = FlatStyle.Flat
        Me.cmbValues.DropDownHeight = 250
        AddHandler Me.cmbValues.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("Wert").Editor = cmbValues

        'fifth column editor -> "closed brackets"...
        cb = New ComboBox
        cb.FlatStyle = FlatStyle.Flat
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.Items.AddRange(New String() {")", "))", ")))"})
        AddHandler cb.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("ClosedBrackets").Editor = cb

        'sixth column editor -> "and / or"...
        cb = New ComboBox
        cb.FlatStyle = FlatStyle.Flat
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.Items.AddRange(New String() {"UND", "ODER"})
        AddHandler cb.DropDownClosed, AddressOf Me.cmb_DropDownClosed
        Me.fg.Cols("AndOr").Editor = cb

        'Insert filter items (e.g. if edit an existing filter)...
        If Not Me.Filter Is Nothing Then
            Me.txtBox_FilterName.Text = Me.Filter.Name
            ' SplitExpression returns Nothing for text it cannot parse; the dialog then reports an
            ' invalid filter and closes.
            alFilterEntries = cExpressionParser.SplitExpression(Me.Filter.FilterText)
            If alFilterEntries Is Nothing Then
                MsgBox(Trt("Ungültiger") & " " & Trt("Filter") & "!", MsgBoxStyle.Critical, Trt("Filter"))
                Me.Close()
            Else
                For Each FilterEntry() As String In alFilterEntries
                    Dim newRow As Row = Me.fg.AddItem(FilterEntry)
                    ' Undoes the quote doubling that BuildExpression applies, so the value
                    ' round-trips: stored 'O''Brien' shows as O'Brien and is rebuilt as O''Brien.
                    If Not newRow(3) Is Nothing Then
                        newRow(3) = newRow(3).ToString.Replace("''", "'")
                    End If
                Next
            End If

            Me.sExpressionOriginal = Me.BuildExpression()

        End If

    End Sub

    Private Sub btn_DelRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DelRow.Click

        If Me.fg.Rows.Count > 1 Then
            'last row -> reset "and/or"...
            If Me.fg.Row = Me.fg.Rows.Count - 1 AndAlso Me.fg.Rows.Count > 2 Then
                Me.fg.Item(Me.fg.Rows.Count - 2, "AndOr") = String.Empty
            End If

            Me.fg.Rows.Remove(Me.fg.Row)
        End If

    End Sub

    Private Sub btn_DelAllRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DelAllRows.Click

        ' Keeps only the header row, removing every filter row.
        Me.fg.Rows.Count = 1

    End Sub

    Private Sub btn_AddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AddRow.Click

        ' Same as double-clicking the field list: adds a row for the selected field, or does
        ' nothing if none is selected.
        Me.ListBoxFelder_DoubleClick(Nothing, Nothing)

    End Sub

    Private Sub ListBoxFelder_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxFelder.DoubleClick

        If Not Me.ListBoxFelder.SelectedItem Is Nothing Then
            Me.AddNewFilterRow(Me.ListBoxFelder.SelectedItem.ToString)
        End If

    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click

        ' Row 1 is the first data row; moving it up would put it into the header row.
        If Me.fg.Row > 1 Then
            Me.fg.Rows(Me.fg.Row).Move(Me.fg.Row - 1)
        End If

    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click

        If Me.fg.Row < Me.fg.Rows.Count - 1 Then
            Me.fg.Rows(Me.fg.Row).Move(Me.fg.Row + 1)
        End If

    End Sub

    Private Sub btn_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Test.Click
        Dim ResultCount As String

        ' Only the brackets are checked here, not completeness; any exception from the count query
        ' is shown as "Fehler!" in the result box.
        If Me.CheckBrackets() Then
            Try
                ResultCount = cDbLogic.dbLogic.DbGetFilterResultCount(New cMFF(String.Empty, Me.BuildExpression())).ToString
            Catch ex As Exception
                ResultCount = "Fehler!"
            End Try
            Me.txtBox_Test.Text = ResultCount
        Else
            MsgBox("Klammer-Fehler!", MsgBoxStyle.Critical, "Klammer-Fehler")
        End If

    End Sub

    Private Sub fg_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles fg.BeforeMouseDown
        Dim HR As HitTestInfo

        HR = Me.fg.HitTest(e.X, e.Y)

        ' Mouse presses on the header row are cancelled.
        If HR.Row = 0 Then
            e.Cancel = True
        End If

    End Sub

    Private Sub AddNewFilterRow(ByVal FeldName As String)
        Dim myNewItem As Row

        ' The tab-separated string fills the six columns in order: "(", field, empty condition,
        ' empty value, ")", empty connector, so a new row starts with balanced brackets.
        myNewItem = Me.fg.AddItem("(" + vbTab + FeldName + vbTab + vbTab + vbTab + ")" + vbTab)
        ' If a previous data row exists and has no connector, it defaults to UND so the rows stay
        ' chained.
        If Me.fg.Rows.Count > 2 Then
            If String.IsNullOrEmpty(Me.fg.Item(myNewItem.Index - 1, 5).ToString) Then
                Me.fg.Item(myNewItem.Index - 1, 5) = "UND"
            End If
        End If
        ' Opens the condition column (2) next, since the field is already set.
        Me.fg.StartEditing(myNewItem.Index, 2)

    End Sub

    Private Sub fg_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.AfterEdit

        ' Choosing a connector in the last row appends a blank row and starts editing its field
        ' column.
        If e.Row = Me.fg.Rows.Count - 1 And e.Col = 5 Then 'insert new "empty" filter row...
            If Not (String.IsNullOrEmpty(Me.fg.Item(e.Row, e.Col).ToString)) Then
                Me.fg.AddItem("(" + vbTab + vbTab + vbTab + vbTab + ")" + vbTab)
                Me.fg.StartEditing(e.Row + 1, 1)
            End If
        ElseIf e.Col = 2 Then
            ' Switching a condition to WIE/NICHT WIE appends "*" to a non-empty value that has
            ' none.
            If Me.fg.Item(e.Row, e.Col).ToString = Trt("WIE") Or Me.fg.Item(e.Row, e.Col).ToString = Trt("NICHT WIE") Then
                If Not String.IsNullOrEmpty(Me.fg.Item(e.Row, 3).ToString) Then
                    If Not Me.fg.Item(e.Row, 3).ToString.Contains("*") Then
                        Me.fg.Item(e.Row, 3) = Me.fg.Item(e.Row, 3).ToString & "*"
                    End If
                End If
            End If
        ElseIf e.Col = 3 Then
            ' Typing "*" forces WIE unless the condition already contains WIE, so NICHT WIE is
            ' kept; a value without "*" under a LIKE condition gets one appended.
            If Me.fg.Item(e.Row, e.Col).ToString.Contains("*") And Not Me.fg.Item(e.Row, 2).ToString.Contains(Trt("WIE")) Then
                Me.fg.Item(e.Row, 2) = Trt("WIE")
            ElseIf Not Me.fg.Item(e.Row, e.Col).ToString.Contains("*") And (Me.fg.Item(e.Row, 2).ToString = Trt("WIE") Or Me.fg.Item(e.Row, 2).ToString = Trt("NICHT WIE")) Then
                Me.fg.Item(e.Row, 3) = Me.fg.Item(e.Row, 3).ToString & "*"
            End If
        End If

        ' For new filters the name is regenerated after every edit, replacing any typed name.
        If Me.Filter Is Nothing Then
            Me.txtBox_FilterName.Text = Me.CreateFilterName()
        End If

    End Sub

    Private Sub cmb_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.fg.FinishEditing()

    End Sub

    ''' <summary>
    ''' Counts bracket characters only: each open-bracket cell adds its length and each
    ''' close-bracket cell subtracts it. E.g. "((" and ")" in row 1 plus ")" in row 2 gives 2-1-1=0.
    ''' Order across rows is not checked.
    ''' </summary>
    Private Function CheckBrackets() As Boolean
        Dim I As Integer
        Dim Brackets As Integer = 0

        For I = Me.fg.Rows.Fixed To Me.fg.Rows.Count - 1
            Brackets += Me.fg.Item(I, 0).ToString.Length
            Brackets -= Me.fg.Item(I, 4).ToString.Length
        Next

        If Brackets = 0 Then
            CheckBrackets = True
        Else
            CheckBrackets = False
        End If

    End Function

    ''' <summary>
    ''' Columns 0 to 4 must be non-empty; the connector column may be blank. Stops at the first gap,
    ''' row by row, and opens its editor.
    ''' </summary>
    Private Function CheckCompleteness() As Boolean
        'Check if there are empty / incomplete fields (except "AndOr")...
        Dim I As Integer
        Dim K As Integer

        For I = Me.fg.Rows.Fixed To Me.fg.Rows.Count - 1
            For K = 0 To 4
                If String.IsNullOrEmpty(Me.fg.Item(I, K).ToString) Then
                    Me.fg.StartEditing(I, K)
                    CheckCompleteness = False
                    Exit Function
                End If
            Next
        Next

        CheckCompleteness = True

    End Function

    ''' <summary>
    ''' Each row becomes: brackets, field with table prefix, operator, value in single quotes with
    ''' inner quotes doubled, brackets, connector. E.g. "(", F, "=", "X", ")", "UND" gives "(
    ''' &lt;prefixed F&gt; = 'X' ) AND ". WIE and NICHT WIE map to LIKE and NOT LIKE; other
    ''' conditions are copied with spaces around them.
    ''' </summary>
    Private Function BuildExpression() As String
        Dim iRow As Integer
        Dim sExpression As New System.Text.StringBuilder

        For iRow = Me.fg.Rows.Fixed To Me.fg.Rows.Count - 1
            sExpression.Append(Me.fg.Item(iRow, 0).ToString)
            sExpression.Append(" ")
            sExpression.Append(cDbFields.GetFieldNameWithTblPrefix(Me.fg.Item(iRow, 1).ToString))

            Select Case Me.fg.Item(iRow, 2).ToString
                Case Trt("WIE")
                    sExpression.Append(" LIKE ")
                Case Trt("NICHT WIE")
                    sExpression.Append(" NOT LIKE ")
                Case Else
                    sExpression.Append(" ")
                    sExpression.Append(Me.fg.Item(iRow, 2).ToString)
                    sExpression.Append(" ")
            End Select

            sExpression.Append("'")
            sExpression.Append(Me.fg.Item(iRow, 3).ToString.Replace("'", "''"))
            sExpression.Append("' ")
            sExpression.Append(Me.fg.Item(iRow, 4).ToString)

            Select Case Me.fg.Item(iRow, 5).ToString
                Case "UND"
                    sExpression.Append(" AND ")
                Case "ODER"
                    sExpression.Append(" OR ")
            End Select
        Next

        BuildExpression = sExpression.ToString

    End Function

    ''' <summary>
    ''' Joins "field: value" for each row that has both, separated by ", ", then strips the trailing
    ''' separator. E.g. two complete rows give "A: 1, B: 2"; if no row is complete, the result is
    ''' empty.
    ''' </summary>
    Private Function CreateFilterName() As String
        Dim sFilterName As String = String.Empty
        Dim sFieldName As String
        Dim sFieldCon As String
        Dim iRow As Integer

        For iRow = Me.fg.Rows.Fixed To Me.fg.Rows.Count - 1
            sFieldName = Me.fg.Rows(iRow)("Feldname").ToString()
            sFieldCon = Me.fg.Rows(iRow)("Wert").ToString()

            If Not String.IsNullOrEmpty(sFieldName) And Not String.IsNullOrEmpty(sFieldCon) Then
                sFilterName &= sFieldName & ": " & sFieldCon & ", "
            End If
        Next

        If Not String.IsNullOrEmpty(sFilterName) Then
            sFilterName = sFilterName.Remove(sFilterName.Length - 2, 2)
        End If

        CreateFilterName = sFilterName

    End Function

    Private Sub fg_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.SetupEditor

        ' Each time the value editor opens, its list is reloaded from the database for the field
        ' in column 1 of that row.
        If e.Col = 3 Then
            Me.cmbValues.Items.Clear()
            Me.cmbValues.Items.AddRange(cDbLogic.dbLogic.DbGetValues(Me.fg.Item(e.Row, 1).ToString))
        End If

    End Sub

    Private Sub cmbValues_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValues.SelectedIndexChanged
        ' Writes the chosen value into the current cell, then appends "*" under a LIKE condition,
        ' matching the rule in fg_AfterEdit.
        Me.fg.Item(Me.fg.Row, Me.fg.Col) = Me.cmbValues.SelectedItem.ToString

        If (Me.fg.Item(Me.fg.Row, 2).ToString = Trt("WIE") Or Me.fg.Item(Me.fg.Row, 2).ToString = Trt("NICHT WIE")) And Not Me.fg.Item(Me.fg.Row, Me.fg.Col).ToString.Contains("*") Then
            Me.fg.Item(Me.fg.Row, Me.fg.Col) = Me.fg.Item(Me.fg.Row, Me.fg.Col).ToString & "*"
        End If

    End Sub

    Private Sub fg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fg.Click

    End Sub

End Class
