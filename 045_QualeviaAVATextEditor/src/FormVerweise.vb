' Shows the references held by a ClassTextFelder object in a grid and lets the user change each
' one. A change can come from a selection dialog or from typing into column 4 with autocomplete.
' FillFlex must run first, because every handler uses the object it stores. After each change the
' grid is rebound to the current reference list and SetFlexLayout is applied again.
Imports Qualevia.Allgemein.DB


Friend Class FormVerweise
    '---------------------------------------------------------------------------------------
    ' Beschreibung:	Daten aus Felder und Einstellungen holen, verweise aktualisieren und anzeigen
    ' Erstellung:	        15
    ' letzte Änderung:      01.07.09  
    '---------------------------------------------------------------------------------------
    Private _TextFelder As ClassTextFelder
    ''' <summary>
    ''' Entries loaded for the row being edited. GetSuggestions fills it when the editor opens, and
    ''' LeaveEdit reads it to map the typed text back to an entry. It stays Nothing until the first
    ''' edit.
    ''' </summary>
    Private _Suggestions As IEnumerable(Of SingleDBObj)
    ''' <summary>
    ''' InitVerweise runs before the list is fetched, so the grid shows freshly initialised
    ''' references for the areas in use.
    ''' </summary>
    Public Sub FillFlex(ByVal TextFelder As ClassTextFelder)
        _TextFelder = TextFelder
        _TextFelder.InitVerweise()
        FlexAuswahl.AutoGenerateColumns = True
        FlexAuswahl.DataSource = _TextFelder.Verweise.GetCurrentVerweisList(_TextFelder.GetUsedBereiche)
        SetFlexLayout()
    End Sub
    ''' <summary>
    ''' Hides columns 1 and 3 and makes column 2 read-only. It is called again after every new
    ''' DataSource so these settings apply to the rebound columns.
    ''' </summary>
    Private Sub SetFlexLayout()
        FlexAuswahl.Cols(1).Visible = False
        FlexAuswahl.Cols(3).Visible = False
        FlexAuswahl.Cols(2).Caption = "Bereich"
        FlexAuswahl.Cols(2).AllowEditing = False
    End Sub
    Private Sub ButtonAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAuswahl.Click
        Dim Id As String
        Dim BereichName As String
        Dim FormAuswahl As FormVerweisAuswahl = New FormVerweisAuswahl


        ' Row 0 is the header, so nothing happens unless a data row is selected. Column 1 holds
        ' the hidden area name that serves as the key.
        If FlexAuswahl.Row > 0 Then
            BereichName = FlexAuswahl.GetData(FlexAuswahl.Row, 1)
            FormAuswahl.Data = _TextFelder.Verweise.GetBereichsAuswahlData(BereichName)
            FormAuswahl.HashBereich = _TextFelder.Verweise.GetBereichHash(BereichName)
            FormAuswahl.ReturnColName = "ID"
            ' The returned column depends on the area ID: 3 returns IDAUF, 4 returns lIDZahl, and
            ' any other ID returns ID.
            If FormAuswahl.HashBereich("ID") = 3 Then
                FormAuswahl.ReturnColName = "IDAUF"
            ElseIf FormAuswahl.HashBereich("ID") = 4 Then 'Katalog
                FormAuswahl.ReturnColName = "lIDZahl"
            End If
            FormAuswahl.Text = FormAuswahl.HashBereich("TITEL")
            ' The reference changes only on OK. The dialog is disposed whatever the result.
            If FormAuswahl.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Id = FormAuswahl.GetSelectedId
                _TextFelder.Verweise.UpdateVerweis(BereichName, Id)
                FlexAuswahl.DataSource = _TextFelder.Verweise.GetCurrentVerweisList(_TextFelder.GetUsedBereiche)
                SetFlexLayout()
            End If
        End If
        FormAuswahl.Dispose()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Compares the edited text with each entry's search value and takes the ID of the first match.
    ''' Text that matches no entry leaves the reference unchanged.
    ''' </summary>
    Private Sub FlexAuswahl_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.LeaveEdit
        Dim BereichName As String
        Dim Suggestion As String
        Dim FoundItems As IEnumerable(Of SingleDBObj)
        Dim NewSearchID As String
        If _Suggestions IsNot Nothing Then
            If FlexAuswahl.Editor IsNot Nothing Then
                BereichName = FlexAuswahl.GetData(FlexAuswahl.Row, 1)
                Suggestion = FlexAuswahl.Editor.Text
                FoundItems = From x In _Suggestions
                             Where _TextFelder.Verweise.GetSearchValue(BereichName, x) = Suggestion
                If FoundItems IsNot Nothing AndAlso FoundItems.Any() Then
                    NewSearchID = _TextFelder.Verweise.GetSearchID(BereichName, FoundItems.FirstOrDefault)
                    _TextFelder.Verweise.UpdateVerweis(BereichName, NewSearchID)
                    FlexAuswahl.DataSource = _TextFelder.Verweise.GetCurrentVerweisList(_TextFelder.GetUsedBereiche)
                    SetFlexLayout()
                End If
            End If
        End If
    End Sub

    Private Sub FlexAuswahl_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.SetupEditor
        Dim EditorBox As TextBox = CType(FlexAuswahl.Editor, TextBox)
        ' Only column 4 can be edited. Starting an edit in any other column is cancelled.
        If Not e.Col = 4 Then
            e.Cancel = True
        Else
            If Not EditorBox Is Nothing Then
                EditorBox.Multiline = False
                EditorBox.AutoCompleteMode = AutoCompleteMode.Suggest
                EditorBox.AutoCompleteSource = AutoCompleteSource.CustomSource
                EditorBox.AutoCompleteCustomSource = GetSuggestions()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the entries for the current row's area into _Suggestions as a side effect. It
    ''' returns an empty collection when no data row is selected or the area has no data.
    ''' </summary>
    Private Function GetSuggestions() As AutoCompleteStringCollection
        Dim BereichName As String
        Dim suggestions As New AutoCompleteStringCollection
        If FlexAuswahl.Row > 0 Then
            BereichName = FlexAuswahl.GetData(FlexAuswahl.Row, 1)
            _Suggestions = _TextFelder.Verweise.GetBereichsAuswahlData(BereichName)
            If _Suggestions IsNot Nothing Then
                For Each Eintrag As SingleDBObj In _Suggestions
                    suggestions.Add(_TextFelder.Verweise.GetSearchValue(BereichName, Eintrag))
                Next
            End If
        End If
        Return suggestions
    End Function

    ''' <summary>
    ''' Selects the whole text so that typing replaces the current value.
    ''' </summary>
    Private Sub FlexAuswahl_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.StartEdit
        If FlexAuswahl.Editor IsNot Nothing Then
            CType(FlexAuswahl.Editor, TextBox).SelectAll()
        End If
    End Sub
End Class
