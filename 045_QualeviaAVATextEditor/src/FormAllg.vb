' Shows records in a FlexGrid as a pick dialog and hands the chosen row back to the caller. On
' load the form is translated, then FillFlex disables the edit, new, delete and select-all entries
' before calling the overridable DoFillFlex, and then SetVisibility runs. The OK button, the
' toolbar, the menu and a double-click on a cell all end in btnOk_Click, which closes with
' DialogResult OK. After that the caller reads the choice through GetSelectedItem or
' GetSelectedId. Typing into a read-only grid is sent to the search box, and each change of its
' text runs doSearch.
Imports C1.Win.C1FlexGrid
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.Base

Friend Class FormAllg

    Private mvarHatListeBearbeitet As Boolean
    Private bClickOnFixedColumn As Boolean
    ''' <summary>
    ''' Column whose value GetSelectedId returns; while it is empty, column 1 is used.
    ''' </summary>
    Private _ReturnColName As String = ""

    Public Property Data As IEnumerable(Of Qualevia.Allgemein.DB.SingleDBObj)
    Public Property ReturnColName As String
        Get
            Return _ReturnColName
        End Get
        Set(value As String)
            _ReturnColName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the bound object behind the current row when the grid has a DataSource. Any
    ''' exception, such as a failed cast, is swallowed and Nothing is returned.
    ''' </summary>
    Public Function GetSelectedItem() As Allgemein.DB.SingleDBObj
        Try
            If Not FlexAuswahl.DataSource Is Nothing Then
                Return CType(Me.FlexAuswahl.Rows(Me.FlexAuswahl.Row).DataSource, Allgemein.DB.SingleDBObj)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetSelectedId() As String
        Dim sRes As String = ""
        With Me.FlexAuswahl
            ' Row 0 is the header row and -1 means no selection, so both give an empty string.
            If .Row >= 1 Then
                Dim iCol As Integer = 1
                ' Any non-empty name that the grid knows picks its column. For example, "ID" with
                ' Cols("ID").Index = 3 reads column 3. An unknown or empty name reads column 1.
                If _ReturnColName > "" And Me.FlexAuswahl.Cols.Contains(_ReturnColName) Then
                    iCol = Me.FlexAuswahl.Cols(_ReturnColName).Index
                End If
                sRes = .GetData(.Row, iCol)
            End If
        End With
        Return sRes
    End Function

    Private Sub FormAllg_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Translation comes first so the labels are set before filling. SetVisibility runs after
    ''' DoFillFlex, so overrides can adjust columns that already exist.
    ''' </summary>
    Private Sub FormAllg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModAllgTranNet.TransForm(Me, Nothing)
        FillFlex()
        SetVisibility()
        Me.FlexAuswahl.Focus()
    End Sub

    Public Overridable Sub SetVisibility()
    End Sub

    Public Overridable Sub DoFillFlex()
    End Sub

    ''' <summary>
    ''' The actions are disabled before DoFillFlex, so an override can re-enable only the ones it
    ''' supports.
    ''' </summary>
    Private Sub FillFlex()
        Me.TSBEdit.Enabled = False
        Me.mnuEditiermodusToolStripMenuItem.Enabled = False
        Me.TSBNeu.Enabled = False
        Me.mnuNeuToolStripMenuItem.Enabled = False
        Me.TSBDelete.Enabled = False
        Me.mnuLoeschenToolStripMenuItem.Enabled = False
        Me.mnuAllesSelektierenToolStripMenuItem.Enabled = False
        Me.mnuSelektierungAufhebenToolStripMenuItem.Enabled = False
        Me.AktDetailAnzeige.Text = ""
        Me.DoFillFlex()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' DialogResult is set to OK before Close, so ShowDialog returns OK. btnAbbruch_Click only
    ''' closes, which yields Cancel.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        With Me.FlexAuswahl
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End With
    End Sub

    Private Sub FlexAuswahl_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.AfterEdit
        With Me.FlexAuswahl
        End With
    End Sub

    Private Sub TSBOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBOk.Click
        ' Toolbar and menu handlers pass Nothing, which is harmless because btnOk_Click never
        ' reads its arguments.
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBEdit.Click
        doEdit()
    End Sub

    ''' <summary>
    ''' Empty hook reached from TSBEdit, the menu and the context menu. An override supplies the
    ''' behaviour.
    ''' </summary>
    Protected Overridable Sub doEdit()

    End Sub

    Private Sub TSBNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBNeu.Click
        doNeu()
    End Sub

    Protected Overridable Sub doNeu()

    End Sub


    Private Sub TSBDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBDelete.Click
        doDelete()
    End Sub

    Protected Overridable Sub doDelete()

    End Sub

    ''' <summary>
    ''' Searches the current column from row 1, case-insensitive, with partial matches and no wrap.
    ''' If "Mü" is found in row 4, the cursor moves there; when FindRow returns -1, the row stays
    ''' unchanged.
    ''' </summary>
    Protected Overridable Sub doSearch(ByVal Text As String)
        Dim iFound As Integer = FlexAuswahl.FindRow(Text, 1, Me.FlexAuswahl.Col, False, False, False)
        If iFound > -1 Then
            Me.FlexAuswahl.Row = iFound
        End If
    End Sub


    Private Sub FlexAuswahl_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.BeforeEdit
        With Me.FlexAuswahl
            ' Keeps the cell's value from before the edit in the grid's Tag.
            .Tag = .GetData(e.Row, e.Col)
        End With
    End Sub

    Private Sub FlexAuswahl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlexAuswahl.KeyPress
        With Me.FlexAuswahl
            ' Only a read-only grid redirects keys. The typed character replaces the search box's
            ' selection, and that raises TextChanged and so doSearch, which acts as type-ahead.
            If Not .AllowEditing Then
                ToolStripTextBoxSearch.Focus()
                ToolStripTextBoxSearch.SelectedText = e.KeyChar
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stretches the detail label over the status bar, leaving 20 pixels free at its right end.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBPositionText As String)
        Const CLBPositionWidth As Integer = 20
        Me.AktDetailAnzeige.Visible = True
        Me.AktDetailAnzeige.Text = parLBAktDetailAnzeigeText

        Me.AktDetailAnzeige.Width = Me.StatusBar.Width - CLBPositionWidth
    End Sub

    Private Sub mnuUebernehmenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUebernehmenToolStripMenuItem.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuNeuToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNeuToolStripMenuItem.Click
        doNeu()
    End Sub

    Private Sub mnuAbbrechenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbbrechenToolStripMenuItem.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub

    Private Sub de_selektiereAlle(ByVal bOpt As Boolean)
        With Me.FlexAuswahl
        End With
    End Sub

    Private Sub mnuDruckvorschauToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDruckvorschauToolStripMenuItem.Click
        Dim sText As String = Me.Text
    End Sub

    Private Sub mnuLoeschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoeschenToolStripMenuItem.Click
        doDelete()
    End Sub

    Private Sub mnuEditiermodusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditiermodusToolStripMenuItem.Click
        doEdit()
    End Sub

    Private Sub mnuAllesSelektierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllesSelektierenToolStripMenuItem.Click
        de_selektiereAlle(True)
    End Sub

    Private Sub mnuSelektierungAufhebenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelektierungAufhebenToolStripMenuItem.Click
        de_selektiereAlle(False)
    End Sub

    Private Sub mnuExportierenNachToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportierenNachToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Only a hit on a normal cell confirms the dialog; double-clicks on headers or empty space are
    ''' ignored.
    ''' </summary>
    Private Sub FlexAuswahl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexAuswahl.DoubleClick
        With Me.FlexAuswahl
            Dim loHti As C1.Win.C1FlexGrid.HitTestInfo = .HitTest()
            If loHti.Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
                btnOk_Click(Nothing, Nothing)
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemNeu.Click
        doNeu()
    End Sub

    Private Sub ToolStripMenuItemBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBearbeiten.Click
        doEdit()
    End Sub

    Private Sub ToolStripMenuItemLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLöschen.Click
        doDelete()
    End Sub

    ''' <summary>
    ''' Each keystroke in the search box starts a new search from row 1.
    ''' </summary>
    Private Sub ToolStripTextBoxSearch_TextChanged(sender As Object, e As EventArgs) Handles ToolStripTextBoxSearch.TextChanged
        doSearch(ToolStripTextBoxSearch.Text)
    End Sub
End Class
