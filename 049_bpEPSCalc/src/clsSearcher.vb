Imports C1.Win.C1FlexGrid
Imports bp_FlexCalcGrid

''' <summary>
''' Finds a text in the grid's visible cells, from the cell after the current one on, row by row
''' (or backwards), and makes the cell found the current one. Without a text it asks for the
''' search in frmSearch: text, column, case, whole word and direction; SearchAgain goes on with the
''' same search.
''' </summary>
Public Class clsSearcher

    Public Class clsSearchOptions
        Public Template As String = ""
        ''' <summary>The grid column searched, or -1 for all.</summary>
        Public Column As Integer = -1
        Public MatchCase As Boolean
        Public WholeWord As Boolean
        Public Upwards As Boolean
    End Class

    Private _Flex As FlexCalcGrid

    Public ReadOnly Options As New clsSearchOptions

    Sub New(ByVal AFlex As FlexCalcGrid)
        _Flex = AFlex
    End Sub

    ''' <summary>Searches for ATemplate, or for what the search dialog asks when it is empty; True when found.</summary>
    Public Function Search(ByVal ATemplate As String) As Boolean
        If String.IsNullOrEmpty(ATemplate) Then
            If Not AskOptions() Then Return False
        Else
            Options.Template = ATemplate
        End If
        Return SearchAgain()
    End Function

    Public Function SearchAgain() As Boolean
        If String.IsNullOrEmpty(Options.Template) Then Return False

        Dim nFirstRow As Integer = _Flex.Rows.Fixed
        Dim nFirstCol As Integer = _Flex.Cols.Fixed
        Dim nCols As Integer = _Flex.Cols.Count - nFirstCol
        Dim nCells As Integer = (_Flex.Rows.Count - nFirstRow) * nCols
        If nCells <= 0 Then Return False

        ' The cells are counted row by row from the first scrollable one.
        Dim nCurrent As Integer = -1
        If _Flex.Row >= nFirstRow AndAlso _Flex.Col >= nFirstCol Then
            nCurrent = (_Flex.Row - nFirstRow) * nCols + (_Flex.Col - nFirstCol)
        ElseIf Options.Upwards Then
            nCurrent = nCells
        End If

        Dim nStep As Integer = If(Options.Upwards, -1, 1)
        Dim n As Integer = nCurrent + nStep
        Do While n >= 0 AndAlso n < nCells
            Dim nRow As Integer = nFirstRow + n \ nCols
            Dim nCol As Integer = nFirstCol + n Mod nCols
            If IsMatch(nRow, nCol) Then
                _Flex.Select(nRow, nCol)
                Return True
            End If
            n += nStep
        Loop
        Return False
    End Function

    Private Function IsMatch(ByVal ARow As Integer, ByVal ACol As Integer) As Boolean
        If Options.Column > -1 AndAlso ACol <> Options.Column Then Return False
        If Not _Flex.Cols(ACol).Visible OrElse Not _Flex.Rows(ARow).Visible Then Return False

        Dim sText As String = _Flex.GetDataDisplay(ARow, ACol)
        Dim comparison As StringComparison = If(Options.MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        Dim nPos As Integer = sText.IndexOf(Options.Template, comparison)
        Do While nPos > -1
            If Not Options.WholeWord Then Return True
            Dim nEnd As Integer = nPos + Options.Template.Length
            If (nPos = 0 OrElse Not Char.IsLetterOrDigit(sText(nPos - 1))) AndAlso
               (nEnd = sText.Length OrElse Not Char.IsLetterOrDigit(sText(nEnd))) Then Return True
            nPos = sText.IndexOf(Options.Template, nPos + 1, comparison)
        Loop
        Return False
    End Function

    ''' <summary>Shows the search dialog with the current options; True when the user searches.</summary>
    Private Function AskOptions() As Boolean
        Using dlg As New frmSearch
            dlg.Columns = _Flex.Cols
            dlg.C1TextBox1.Text = Options.Template
            If Options.Column >= _Flex.Cols.Fixed Then dlg.C1ComboBox2.SelectedIndex = Options.Column - _Flex.Cols.Fixed
            dlg.C1CheckBox2.Checked = Options.MatchCase
            dlg.C1CheckBox3.Checked = Options.WholeWord
            dlg.C1CheckBox4.Checked = Options.Upwards

            If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.C1TextBox1.Text = "" Then Return False

            Options.Template = dlg.C1TextBox1.Text
            ' The dialog lists the scrollable columns; no choice searches them all.
            Options.Column = If(dlg.C1ComboBox2.SelectedIndex > -1, dlg.C1ComboBox2.SelectedIndex + _Flex.Cols.Fixed, -1)
            Options.MatchCase = dlg.C1CheckBox2.Checked
            Options.WholeWord = dlg.C1CheckBox3.Checked
            Options.Upwards = dlg.C1CheckBox4.Checked
        End Using
        Return True
    End Function

End Class
