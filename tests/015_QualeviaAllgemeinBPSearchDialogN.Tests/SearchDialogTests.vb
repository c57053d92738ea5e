Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Qualevia.Allgemein.BPSearchDialogNET
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A host form with a grid or a tree and the search dialog over it, used as the project tree uses
''' it: the host moves the cursor to each hit that the dialog reports.
''' </summary>
Friend Class Host
    Implements IDisposable

    ''' <summary>
    ''' Showing this form before the dialog opens gives the target control a visible parent.
    ''' </summary>
    Public ReadOnly Form As New Form
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the dialog's four events.
    ''' </summary>
    Public WithEvents Search As New clsBPSearch
    ''' <summary>
    ''' Holds every reported hit, including Nothing for "no more hits", which RowsOf turns into -1.
    ''' </summary>
    Public ReadOnly Hits As New List(Of FoundInfo)
    Public Replaced As FoundInfo
    Public AllReplaced As FoundInfo()
    Public AllMarked As FoundInfo()

    Public Sub New(target As Control)
        Form.Controls.Add(target)
        Form.Show()
    End Sub

    ''' <summary>The open dialog.</summary>
    Public ReadOnly Property Dialog As Form
        Get
            ' Single throws when no dialog or more than one is open, so each test must close its
            ' dialog; Dispose does this.
            Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmSearch")
        End Get
    End Property

    Public Function Field(Of T As Control)(name As String) As T
        ' Searches all nested containers; Single requires each control name to be unique in the
        ' dialog.
        Return DirectCast(Dialog.Controls.Find(name, True).Single, T)
    End Function

    ''' <summary>Types the search and options into the dialog and presses a button.</summary>
    Public Sub Press(button As String, text As String, matchIndex As Integer, caseSensitive As Boolean, Optional replacement As String = "")
        ' Sets all four inputs before each click, so no press inherits text or options from the
        ' one before. The tests use match index 0 for part of the field, 1 for the whole field and
        ' 2 for the start.
        Field(Of ComboBox)("cboSucheNach").Text = text
        Field(Of ComboBox)("cboErsetzenMit").Text = replacement
        Field(Of ComboBox)("cboMatchType").SelectedIndex = matchIndex
        Field(Of CheckBox)("chkCaseSensitiv").Checked = caseSensitive
        Field(Of Button)(button).PerformClick()
    End Sub

    ''' <summary>
    ''' Moving the grid row or the tree selection to each hit is what makes the next press continue
    ''' after it: "Schule" hits row 0, then row 1. Nodes.Find searches all levels by key and takes
    ''' the first node found.
    ''' </summary>
    Private Sub Found(info As FoundInfo, noMsg As Boolean) Handles Search.PressedSuchen
        Hits.Add(info)
        If info Is Nothing Then Return
        If Search.FlexForSearch IsNot Nothing Then
            Search.FlexForSearch.Row = info.FlexRowIdx
        Else
            Search.TreeForSearch.SelectedNode = Search.TreeForSearch.Nodes.Find(info.TreeNodeName, True)(0)
        End If
    End Sub

    Private Sub ReplacedOne(info As FoundInfo) Handles Search.PressedErsetzen
        Replaced = info
    End Sub

    Private Sub ReplacedAll(infos As FoundInfo()) Handles Search.PressedAlleErsetzen
        AllReplaced = infos
    End Sub

    Private Sub MarkedAll(infos As FoundInfo()) Handles Search.PressedAlleMarkieren
        AllMarked = infos
    End Sub

    ''' <summary>
    ''' Closes the dialog before disposing the form, so the next test's Dialog lookup finds only its
    ''' own dialog.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Search.EndSearchDialog()
        Form.Dispose()
    End Sub
End Class

Public Class SearchDialogTests

    ''' <summary>A grid without fixed rows, as in the project tree; row 0 is a data row.</summary>
    Private Shared Function Grid(ParamArray texts As Object()) As C1FlexGrid
        ' With no fixed rows, a row index equals the data index. The UserData "PR0", "PR1" and so
        ' on comes back as FlexRowData.
        Dim flex As New C1FlexGrid
        flex.Cols.Count = 1
        flex.Rows.Fixed = 0
        flex.Rows.Count = texts.Length
        ' A Double column lets the tolerance test compare numbers rather than text.
        If texts.Length > 0 AndAlso TypeOf texts(0) Is Double Then flex.Cols(0).DataType = GetType(Double)
        For row As Integer = 0 To texts.Length - 1
            flex(row, 0) = texts(row)
            flex.Rows(row).UserData = "PR" & row
        Next
        ' Col 0 is the one column the dialog searches.
        flex.Col = 0
        Return flex
    End Function

    Private Shared Function RowsOf(infos As IEnumerable(Of FoundInfo)) As Integer()
        Return infos.Select(Function(i) If(i Is Nothing, -1, i.FlexRowIdx)).ToArray
    End Function

    <Fact>
    Public Sub SearchesTheGridByEachMatchTypeAndCase()
        Dim flex = Grid("Neubau Schule", "Schule", "Umbau schule", "Anbau")
        Using host As New Host(flex)
            ' The caller's name for "part of the field" selects that kind in the dialog.
            host.Search.ShowSearchDialog(host.Form, flex, "Bezeichnung", "", "", True, False, True, False, EnumMatchTyp.Enthaelt, 0, True)
            Assert.Equal(CInt(EnumMatchTyp.mtTeil), host.Field(Of ComboBox)("cboMatchType").SelectedIndex)
            Assert.Equal("Bezeichnung", host.Field(Of Label)("lblSucheInColText").Text)

            ' Part of the field, case kept: from the top, then on from each hit, then no more.
            For i As Integer = 1 To 3
                host.Press("btnSuchen", "Schule", 0, True)
            Next
            ' Row 2 "Umbau schule" has lowercase "schule", and "Anbau" lacks the text, so the
            ' third press reports Nothing.
            Assert.Equal({0, 1, -1}, RowsOf(host.Hits))
            Assert.Equal("PR0", host.Hits(0).FlexRowData)

            ' Ignoring case, the third row is a hit too.
            host.Hits.Clear()
            ' With Row = 0 the search starts after row 0, so the case-insensitive hits are rows 1
            ' and 2.
            flex.Row = 0
            host.Press("btnSuchen", "SCHULE", 0, False)
            host.Press("btnSuchen", "SCHULE", 0, False)
            Assert.Equal({1, 2}, RowsOf(host.Hits))

            ' The whole field, and the start of the field.
            host.Hits.Clear()
            flex.Row = 0
            host.Press("btnSuchen", "Schule", 1, True)
            ' Row -1 makes the search include row 0. "Um" starts only row 2, and from there no
            ' field starts with "bau", so the result is -1.
            flex.Row = -1
            host.Press("btnSuchen", "Um", 2, True)
            host.Press("btnSuchen", "bau", 2, True)
            Assert.Equal({1, 2, -1}, RowsOf(host.Hits))
        End Using
    End Sub

    <Fact>
    Public Sub FindsNumbersWithinTheTolerance()
        Dim flex = Grid(99.4, 99.6, 100.4, 101.0)
        Using host As New Host(flex)
            host.Search.ShowSearchDialog(host.Form, flex, "Betrag", "", "", True, False, True, False, EnumMatchTyp.equal, 0.5, True)
            Assert.True(host.Field(Of TextBox)("txtZulAbwNumWert").Enabled)
            ' With tolerance 0.5, "100" matches 99.6 and 100.4 (each 0.4 away) but not 99.4 or
            ' 101, each of which is more than 0.5 away.
            host.Press("btnSuchen", "100", 1, True)
            host.Press("btnSuchen", "100", 1, True)
            host.Press("btnSuchen", "100", 1, True)
            Assert.Equal({1, 2, -1}, RowsOf(host.Hits))
        End Using
    End Sub

    <Fact>
    Public Sub ReplacesOneAndAllByMatchType()
        Dim flex = Grid("Haus Nord", "Hausnr", "Gartenhaus", "Haus")
        Using host As New Host(flex)
            host.Search.ShowSearchDialog(host.Form, flex, "Bezeichnung", "", "", False, True, True, False, EnumMatchTyp.TeilDesFeldes, 0, True)
            host.Press("btnErsetzen", "haus", 0, False, "Hof")
            ' Case ignored: the first "Haus" in "Haus Nord" becomes "Hof Nord".
            Assert.Equal(0, host.Replaced.FlexRowIdx)
            Assert.Equal("Hof Nord", host.Replaced.NewText)

            flex.Row = -1
            host.Press("btnAlleErsetzen", "haus", 0, False, "Hof")
            ' Lowercase "haus" in "Gartenhaus" is replaced too, giving "GartenHof".
            Assert.Equal({"Hof Nord", "Hofnr", "GartenHof", "Hof"}, host.AllReplaced.Select(Function(i) i.NewText).ToArray)

            ' Emptied lists, so that the new text does not pick the earlier one of other case.
            host.Search.ClearSearchAndReplaceTextCombo()
            flex.Row = -1
            ' The grid still holds the old texts, since only NewText is reported. Matching the
            ' start with case kept skips "Gartenhaus", which leaves three rows.
            host.Press("btnAlleErsetzen", "Haus", 2, True, "Wohn")
            Assert.Equal({"Wohn Nord", "Wohnnr", "Wohn"}, host.AllReplaced.Select(Function(i) i.NewText).ToArray)

            flex.Row = -1
            host.Press("btnAlleErsetzen", "Haus", 1, True, "Hof")
            ' Whole field: only row 3 holds exactly "Haus".
            Assert.Equal({3}, RowsOf(host.AllReplaced))
            Assert.Equal("Hof", host.AllReplaced(0).NewText)
        End Using
    End Sub

    <Fact>
    Public Sub MarksAllHits()
        Dim flex = Grid("LV Rohbau", "LV Ausbau", "Kosten", "LV Dach")
        Using host As New Host(flex)
            host.Search.ShowSearchDialog(host.Form, flex, "Bezeichnung", "", "", True, True, True, False, EnumMatchTyp.mtAnfang, 0, True)
            host.Press("btnAlleMarkieren", "LV", 2, True)
            Assert.Equal({0, 1, 3}, RowsOf(host.AllMarked))
            host.Press("btnAlleMarkieren", "Fenster", 2, True)
            ' "Fenster" has no hit, and the event sets the array back to Nothing.
            Assert.Null(host.AllMarked)
        End Using
    End Sub

    ''' <summary>
    ''' Node keys are P1, K11, K12, P2 and X7. P1 is selected, so searches begin after it.
    ''' </summary>
    Private Shared Function Tree() As TreeView
        Dim view As New TreeView
        Dim p1 = view.Nodes.Add("P1", "Projekt Schule")
        p1.Nodes.Add("K11", "Kostenschätzung Rohbau")
        p1.Nodes.Add("K12", "Kostenberechnung Schule")
        Dim p2 = view.Nodes.Add("P2", "Projekt Halle")
        p2.Nodes.Add("X7", "Schulhof")
        view.ExpandAll()
        view.SelectedNode = p1
        Return view
    End Function

    <Fact>
    Public Sub SearchesAndReplacesInATree()
        Dim view = Tree()
        Using host As New Host(view)
            host.Search.ShowSearchDialog(host.Form, view, "Projekte", "", "", False, True, True, True, EnumMatchTyp.TeilDesFeldes, 0, True)
            host.Press("btnSuchen", "schul", 0, False)
            host.Press("btnSuchen", "schul", 0, False)
            ' "Kostenschätzung" does not contain "schul", so after P1 the hits are K12 and X7
            ' under P2.
            Assert.Equal({"K12", "X7"}, host.Hits.Select(Function(i) i.TreeNodeName).ToArray)
            Assert.Equal("P2", host.Hits(1).TreeNodeParentName)

            view.SelectedNode = view.Nodes(0)
            ' The search starts after the selected P1, so the first node whose text starts with
            ' "Projekt" is P2.
            host.Press("btnErsetzen", "Projekt", 2, True, "Bauvorhaben")
            Assert.Equal("P2", host.Replaced.TreeNodeName)
            Assert.Equal("Bauvorhaben Halle", host.Replaced.NewText)

            ' Marking all goes on from the last child of one branch into the next.
            view.SelectedNode = view.Nodes(0)
            host.Press("btnAlleMarkieren", "schul", 0, False)
            Assert.Equal({"K12", "X7"}, host.AllMarked.Select(Function(i) i.TreeNodeName).ToArray)

            ' With no node selected the search starts at the top.
            view.SelectedNode = Nothing
            host.Press("btnSuchen", "Projekt", 2, True)
            Assert.Equal("P1", host.Hits.Last.TreeNodeName)
        End Using
    End Sub

    <Fact>
    Public Sub TypeAheadFindsTheNextNodeAndForgetsTheKeys()
        Dim view = Tree()
        Using host As New Host(view)
            ' The members used here are shared, so this state carries over between tests;
            ' FromBeginning is set back at the end.
            clsSearchInTreeView.TreeView = view
            clsSearchInTreeView.FromBeginning = False
            clsSearchInTreeView.Buffer = "Kosten"
            Assert.Equal("K11", clsSearchInTreeView.Search())
            ' The leading asterisk lets a node match where the text appears inside its text, not
            ' only at its start.
            clsSearchInTreeView.Buffer = "*berechnung"
            Assert.Equal("K12", clsSearchInTreeView.Search())
            clsSearchInTreeView.Buffer = "Garten"
            Assert.Equal("", clsSearchInTreeView.Search())
            ' From the beginning the first node is a hit too.
            clsSearchInTreeView.FromBeginning = True
            clsSearchInTreeView.Buffer = "Projekt"
            Assert.Equal("P1", clsSearchInTreeView.Search())
            clsSearchInTreeView.FromBeginning = False

            ' The test waits ten times the 50 ms interval before stopping the timer, then expects
            ' the buffer to be empty.
            clsSearchInTreeView.ClearBufferAfterMilliseconds = 50
            clsSearchInTreeView.StartTimer()
            Threading.Thread.Sleep(500)
            clsSearchInTreeView.EndTimer()
            Assert.Equal("", clsSearchInTreeView.Buffer)
        End Using
    End Sub
End Class
