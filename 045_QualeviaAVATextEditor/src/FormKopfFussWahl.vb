''' <summary>
''' Shows the header and footer list from ClassHeaderFooterImage.GetHeaderFooters in a read-only
''' grid titled "Kopfzeilen wählen", with the row named by the constructor's string preselected. The
''' constructor stores the list in Data, sets ReturnColName to "ID" and keeps the preselection name.
''' DoFillFlex binds Data to the grid, types the two flag columns as Boolean and then calls
''' PreSelect. SetVisibility limits the grid to four columns with fixed widths.
''' GetSelectedBezeichnung gives the caller the ListName of the chosen entry.
''' </summary>
Friend Class FormKopfFussWahl
    Inherits FormAllg

    Dim _PreSelection As String 'Selection Anfangsselect

    Public Overrides Sub DoFillFlex()

        'Alle Kopf
        FlexAuswahl.AutoGenerateColumns = True
        ' Columns are generated from Data only during this assignment; generation is switched off
        ' again right after.
        FlexAuswahl.DataSource = Data
        FlexAuswahl.AutoGenerateColumns = False

        ' Typing the flag columns as Boolean makes the grid show them as check boxes.
        FlexAuswahl.Cols("ISTVORLAGE").DataType = GetType(Boolean)
        FlexAuswahl.Cols("ISTSYSTEM").DataType = GetType(Boolean)

        FlexAuswahl.AllowEditing = False

        'Preselection
        PreSelect()
    End Sub

    Public Function GetSelectedBezeichnung() As String

        Try
            ' Any exception, such as a selected item that is not a cBaseListNamen, makes the
            ' method return "" instead of failing.
            Return CType(GetSelectedItem(), Qualevia.Allgemein.Base.cBaseListNamen).ListName
        Catch
            Return ""
        End Try
    End Function

    Public Sub PreSelect()
        ' An empty preselection leaves the grid's default selection untouched.
        If _PreSelection <> "" Then
            ' The search is case-sensitive, needs a full match and does not wrap. It returns -1
            ' when no row matches, and the > 0 test below also skips row 0.
            Dim SelectedLine As Integer = FlexAuswahl.FindRow(_PreSelection, 0, FlexAuswahl.Cols("LISTNAME").Index, True, True, False)
            If SelectedLine > 0 Then
                FlexAuswahl.Rows(SelectedLine).Selected = True
                FlexAuswahl.Select(SelectedLine, 0, True)
            End If
        End If
    End Sub

    Public Overrides Sub SetVisibility()
        Dim VisibleRows() As String = New String() {"LISTNAME", "BESCHREIBUNG", "ISTVORLAGE", "ISTSYSTEM"}
        For Each Col As C1.Win.C1FlexGrid.Column In FlexAuswahl.Cols
            ' The column name is upper-cased, so names match the list regardless of case.
            If VisibleRows.Contains(UCase(Col.Name)) Then
                Col.Visible = True
                Array.LastIndexOf(VisibleRows, UCase(Col.Name))
            ElseIf Col.Name <> "" Then
                Col.Visible = False
            End If
        Next
        FlexAuswahl.Cols("LISTNAME").Width = 300
        FlexAuswahl.Cols("BESCHREIBUNG").Width = 300
        FlexAuswahl.Cols("ISTVORLAGE").Width = 50
        FlexAuswahl.Cols("ISTSYSTEM").Width = 40

    End Sub

    Private Sub FormKopfFussWahl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TSBNeu.Enabled = False
        mnuNeuToolStripMenuItem.Enabled = False
        mnuDruckvorschauToolStripMenuItem.Visible = False
        mnuBearbeitenToolStripMenuItem.Visible = False
        mnuExportierenNachToolStripMenuItem.Visible = False

        Width = 800
        Height = 400

    End Sub

    Public Sub New(ByVal PreSelection As String)

        ' Dieser Aufruf ist zur Designerunterstützung erforderlich.
        InitializeComponent()
        Data = ClassHeaderFooterImage.GetHeaderFooters
        ReturnColName = "ID"

        Me.Text = "Kopfzeilen wählen"
        _PreSelection = PreSelection

    End Sub
End Class
