Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The structure of an estimate, edited from the grid's menus: inserting lots, building parts, cost
''' groups, free entries, headings and positions, editing, resetting and deleting rows, renumbering,
''' cut, copy and paste, and drag and drop.
''' </summary>
Public Class StructureTests

    ''' <summary>The standard estimate of KplTestData, opened; gives its items.</summary>
    Private Shared Function Items(projekt As KplTestData.Projekt) As KplTestData.Schaetzung
        Return New KplTestData.Schaetzung(projekt.ID * 10 + 1, projekt.KsFile)
    End Function

    Private Shared Sub Open(form As frmStart, projekt As KplTestData.Projekt)
        MainWindowUser.OpenEstimate(form, projekt.ID, "DIN06", projekt.ID * 10 + 1)
    End Sub

    ''' <summary>The user clicks the grid's row whose number is nr.</summary>
    Private Shared Sub SelectRow(form As frmStart, nr As String)
        Dim grid = MainWindowUser.Grid(form)
        grid.Row = MainWindowUser.RowOf(grid, nr)
    End Sub

    Private Shared Function Numbers(form As frmStart) As String
        Return String.Join(",", MainWindowUser.Numbers(MainWindowUser.Grid(form)))
    End Function

    ''' <summary>Number and name of a new lot, building part or free entry.</summary>
    Private Shared Function Enter(nr As String, bez As String) As Action(Of frmNeuLosBauteil)
        Return Sub(dialog)
                   MainWindowUser.Named(Of TextBox)(dialog, "txtNr").Text = nr
                   MainWindowUser.Named(Of TextBox)(dialog, "txtBez").Text = bez
                   MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
               End Sub
    End Function

    ''' <summary>The parent's number of the saved item with that number.</summary>
    Private Shared Function ParentOf(items As KplTestData.Schaetzung, nr As String) As String
        Dim parentID As Integer = CInt(items.RowOf(nr)("PARENTID"))
        Return CStr(items.Rows().Single(Function(h) CInt(h("ID")) = parentID)("NR"))
    End Function

    ''' <summary>A lot goes below the project and takes its cost groups; a building part goes below the lot.</summary>
    <Fact>
    Public Sub InsertingALotAndABuildingPart()
        Using projekt = KplTestData.StandardProject(150, "2050-01")
            Dim grids As New List(Of String)
            Dim user As New MainWindowUser
            user.OnForm(Enter("L1", "Los 1")).OnForm(Enter("A", "Haus A"))
            user.Run(Sub(form)
                         Open(form, projekt)
                         SelectRow(form, "2050-01")
                         MainWindowUser.Click(form, "mnuLosEinfuegen")
                         grids.Add(Numbers(form))
                         SelectRow(form, "L1")
                         MainWindowUser.Click(form, "mnuBauteilEinfuegen")
                         grids.Add(Numbers(form))
                     End Sub)
            Dim saved = Items(projekt)
            Assert.Equal("2050-01", ParentOf(saved, "L1"))
            Assert.Equal("L1", ParentOf(saved, "A"))
            Assert.Equal("A", ParentOf(saved, "300"))
            Assert.Equal({"2050-01,L1,300,310,1,320", "2050-01,L1,A,300,310,1,320"}, grids)
        End Using
    End Sub

    ''' <summary>Cost groups are picked from the catalogue's list; a free entry goes below a cost group.</summary>
    <Fact>
    Public Sub InsertingCostGroupsAndAFreeEntry()
        Using projekt = KplTestData.StandardProject(151, "2051-01")
            Dim grids As New List(Of String)
            Dim user As New MainWindowUser
            user.OnForm(Of frmAuswahl)(
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "FlexAuswahl")
                    ' Only the cost group 400 is marked.
                    For row As Integer = list.FixedRows To list.Rows - 1
                        list.IsSelected(row) = False
                    Next
                    list.Row = MainWindowUser.RowWith(list, "400")
                    list.IsSelected(list.Row) = True
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub)
            user.OnForm(Enter("X1", "Sonstiges"))
            user.Run(Sub(form)
                         Open(form, projekt)
                         SelectRow(form, "2051-01")
                         MainWindowUser.Click(form, "mnuKostengruppenEinfuegen")
                         grids.Add(Numbers(form))
                         SelectRow(form, "320")
                         MainWindowUser.Click(form, "mnuFreieEingabeEinfuegen")
                         grids.Add(Numbers(form))
                     End Sub)
            Dim saved = Items(projekt)
            Assert.Equal("2051-01", ParentOf(saved, "400"))
            Assert.Single(saved.Rows().Where(Function(h) CStr(h("NR")) = "300"))
            Assert.Equal("320", ParentOf(saved, "X1"))
            Assert.Equal("FRENR", saved.RowOf("X1")("KENNUNG"))
            ' The grid shows the new rows at once (siblings in the order of the program's hash table).
            Assert.Contains("400", grids(0).Split(","c))
            Assert.Contains("X1", grids(1).Split(","c))
        End Using
    End Sub

    ''' <summary>A heading and a position (its long form) go below a cost group; the position's value adds up.</summary>
    <Fact>
    Public Sub InsertingAHeadingAndAPosition()
        Using projekt = KplTestData.StandardProject(152, "2052-01")
            Dim headingRow, rowAfterTyping As Integer
            Dim user As New MainWindowUser
            user.OnForm(Of frmNeuLosBauteil)(
                Sub(dialog)
                    MainWindowUser.Named(Of TextBox)(dialog, "txtBez").Text = "Erdarbeiten"
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub)
            user.OnForm(Of frmPosLangform)(
                Sub(dialog)
                    MainWindowUser.Named(Of TextBox)(dialog, "txtKurztext").Text = "Verbau"
                    MainWindowUser.Named(Of TextBox)(dialog, "txtMenge").Text = "20"
                    MainWindowUser.Named(Of TextBox)(dialog, "txtPreis").Text = "150"
                    MainWindowUser.ClickTool(dialog, "TSBOkCloseNew")
                End Sub)
            user.Run(Sub(form)
                         Open(form, projekt)
                         SelectRow(form, "1")
                         MainWindowUser.Click(form, "mnuUeberschriftEinfuegen")
                         ' Typing a number below which none starts so, in the new heading's empty number cell.
                         Dim grid = MainWindowUser.Grid(form)
                         grid.Col = grid.ColIndex("NR")
                         headingRow = grid.Row
                         MainWindowUser.Call(form, "C1FlexGridClassicDetail_Enter", grid, EventArgs.Empty)
                         For Each key As Char In "10"
                             MainWindowUser.Call(form, "C1FlexGridClassicDetail_KeyPress", grid, New KeyPressEventArgs(key))
                         Next
                         MainWindowUser.Call(form, "C1FlexGridClassicDetail_Leave", grid, EventArgs.Empty)
                         rowAfterTyping = grid.Row
                         SelectRow(form, "1")
                         MainWindowUser.Click(form, "popmnuPositionFreieEingabeEinfuegen")
                     End Sub)
            Assert.Equal(headingRow, rowAfterTyping)
            Dim saved = Items(projekt)
            Dim heading = saved.Rows().Single(Function(h) Convert.ToString(h("FRENRTYP")) = "UEBERSCHRIFT")
            Assert.Equal("Erdarbeiten", heading("BEZEICHNUNG"))
            Dim verbau = saved.Rows().Single(Function(h) CStr(h("BEZEICHNUNG")) = "Verbau")
            Assert.Equal("POSITION", verbau("FRENRTYP"))
            Assert.Equal(3000D, CDec(verbau("GPSCHAETZ")))
            Assert.Equal(13000D, CDec(saved.RowOf("310")("GPSCHAETZ")))
            Assert.Equal(113000D, CDec(saved.RowOf("300")("GPSCHAETZ")))
        End Using
    End Sub

    ''' <summary>A position edited in its long form is saved; the sums of its cost groups follow.</summary>
    <Fact>
    Public Sub EditingAPosition()
        Using projekt = KplTestData.StandardProject(153, "2053-01")
            Dim sum300 As Object = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    Open(form, projekt)
                    SelectRow(form, "1")
                    MainWindowUser.Click(form, "popmnuBearbeiteAktuellePosition")
                    ' The long form stays open beside the grid.
                    Dim langform = MainWindowUser.Member(Of frmPosLangform)(form, "globFrmPosLangform")
                    MainWindowUser.Named(Of TextBox)(langform, "txtMenge").Text = "50"
                    MainWindowUser.ClickTool(langform, "TSBOkCloseUpd")
                    sum300 = MainWindowUser.Cell(MainWindowUser.Grid(form), "300", "GPSCHAETZ")
                End Sub)
            Dim saved = Items(projekt)
            Assert.Equal(50.0, CDbl(saved.RowOf("1")("MENGE")))
            Assert.Equal(12500D, CDec(saved.RowOf("1")("GPSCHAETZ")))
            Assert.Equal(12500D, CDec(saved.RowOf("310")("GPSCHAETZ")))
            Assert.Equal(112500D, CDec(saved.RowOf("300")("GPSCHAETZ")))
            Assert.Equal(112500D, CDec(sum300))
        End Using
    End Sub

    ''' <summary>Deleting a row (after the question) takes its value out of the sums above.</summary>
    <Fact>
    Public Sub DeletingARow()
        Using projekt = KplTestData.StandardProject(154, "2054-01")
            Dim user As New MainWindowUser
            user.Answer("Yes", "Aushub")
            user.Run(Sub(form)
                         Open(form, projekt)
                         SelectRow(form, "1")
                         MainWindowUser.Click(form, "mnuLoescheAktPos")
                     End Sub)
            Dim saved = Items(projekt)
            Assert.Null(saved.RowOf("1"))
            Assert.Equal(0D, CDec(saved.RowOf("310")("GPSCHAETZ")))
            Assert.Equal(100000D, CDec(saved.RowOf("300")("GPSCHAETZ")))
        End Using
    End Sub

    ''' <summary>Resetting a row sets it and its rows below to 0; deleting the 0 rows then removes what carries no value.</summary>
    <Fact>
    Public Sub ResettingARowAndDeletingTheNullRows()
        Using projekt = KplTestData.StandardProject(155, "2055-01")
            Dim user As New MainWindowUser
            user.Answer("Yes", "auf NULL gesetzt").Answer("Yes", "Schätzwert 0,00")
            Dim after As String = Nothing
            user.Run(Sub(form)
                         Open(form, projekt)
                         SelectRow(form, "310")
                         MainWindowUser.Click(form, "mnuSetNullAktPos")
                         MainWindowUser.Click(form, "mnuLoescheNULLWertZeilen")
                         after = Numbers(form)
                     End Sub)
            Dim saved = Items(projekt)
            Assert.Equal(100000D, CDec(saved.RowOf("300")("GPSCHAETZ")))
            Assert.Null(saved.RowOf("1"))
            Assert.NotNull(saved.RowOf("320"))
            Assert.DoesNotContain("1", after.Split(","c))
        End Using
    End Sub

    ''' <summary>Renumbering gives the positions below a cost group the numbers 0001, 0002 ... in their order.</summary>
    <Fact>
    Public Sub RenumberingPositions()
        Using projekt = KplTestData.StandardProject(156, "2056-01")
            Dim saved = Items(projekt)
            Dim kg310 As Integer = CInt(saved.RowOf("310")("ID"))
            Dim parent As New cKoBKBNetDetail With {.ID = kg310, .HierStufe = 2}
            saved.Add(parent, "FRENR", "7", "Verbau", "POSITION", 10, 100D, 1000D)
            Call New MainWindowUser().Run(
                Sub(form)
                    Open(form, projekt)
                    SelectRow(form, "310")
                    MainWindowUser.Click(form, "mnuNeuNummerierenVonPositionen")
                End Sub)
            Assert.Equal("Aushub", saved.RowOf("0001")("BEZEICHNUNG"))
            Assert.Equal("Verbau", saved.RowOf("0002")("BEZEICHNUNG"))
        End Using
    End Sub
    ''' <summary>The user works in the grid: it is the window's active control (Xvfb moves no focus).</summary>
    Private Shared Sub FocusGrid(form As frmStart)
        form.ActiveControl = MainWindowUser.Grid(form)
    End Sub

    ''' <summary>Cut and paste moves a position below another cost group; copy and paste adds a copy; the sums follow.</summary>
    <Fact>
    Public Sub CutCopyAndPaste()
        Using projekt = KplTestData.StandardProject(157, "2057-01")
            Call New MainWindowUser().Run(
                Sub(form)
                    Open(form, projekt)
                    SelectRow(form, "2057-01")
                    MainWindowUser.Click(form, "popmnuHierarchieKomplettAufklappen")
                    Dim grid = MainWindowUser.Grid(form)
                    FocusGrid(form)
                    grid.Row = MainWindowUser.RowWith(grid, "Aushub")
                    MainWindowUser.Click(form, "AusschneidenToolStripButton")
                    SelectRow(form, "320")
                    MainWindowUser.Click(form, "EinfuegenToolStripButton")
                    FocusGrid(form)
                    grid.Row = MainWindowUser.RowWith(grid, "Aushub")
                    MainWindowUser.Click(form, "KopierenToolStripButton")
                    SelectRow(form, "310")
                    MainWindowUser.Click(form, "EinfuegenToolStripButton")
                End Sub)
            Dim saved = Items(projekt)
            Dim parents = saved.Rows().Where(Function(h) CStr(h("BEZEICHNUNG")) = "Aushub").Select(Function(h) CInt(h("PARENTID"))).OrderBy(Function(x) x).ToArray()
            Assert.Equal({CInt(saved.RowOf("310")("ID")), CInt(saved.RowOf("320")("ID"))}, parents)
            Assert.Equal(10000D, CDec(saved.RowOf("310")("GPSCHAETZ")))
        End Using
    End Sub

    ''' <summary>
    ''' The user drops the rows that the grid's drag carries (its payload: the items of these IDs) on
    ''' the row of the item target.
    ''' </summary>
    Private Shared Sub Drop(form As frmStart, from As KplTestData.Schaetzung, projektID As Integer, sourceIDs As Integer(), target As Integer, effect As DragDropEffects)
        Dim payload As New clsKPLDragAndDrop
        payload.Add(New cKPLDragAndDrop("", projektID, from.ID, "DIN06", "", "", "", String.Join(",", sourceIDs)))
        Dim text As New IO.StringWriter
        Call New Xml.Serialization.XmlSerializer(GetType(clsKPLDragAndDrop)).Serialize(text, payload)
        Dim grid = MainWindowUser.Grid(form)
        Dim row As Integer = Enumerable.Range(0, grid.Rows).Single(Function(r) CStr(grid.RowData(r)) = "D" & target)
        MainWindowUser.DropText(grid, row, text.ToString(), effect)
    End Sub

    ''' <summary>
    ''' A position dragged on a cost group moves below it and is numbered there; getCorrectParent
    ''' refuses a cost group on a position and a position on a project that has cost groups: those
    ''' rows stay.
    ''' </summary>
    <Fact>
    Public Sub DragAndDropWithinAnEstimate()
        Using projekt = KplTestData.StandardProject(158, "2058-01")
            Dim saved = Items(projekt)
            Dim id = Function(nr As String) CInt(saved.RowOf(nr)("ID"))
            Dim position As Integer = id("1"), kg310 As Integer = id("310"), kg320 As Integer = id("320")
            Call New MainWindowUser().Run(
                Sub(form)
                    Open(form, projekt)
                    ' The user opens every level below the project to see the rows.
                    SelectRow(form, "2058-01")
                    MainWindowUser.Click(form, "popmnuHierarchieKomplettAufklappen")
                    Drop(form, saved, projekt.ID, {position}, kg320, DragDropEffects.Move)
                    Drop(form, saved, projekt.ID, {kg310}, position, DragDropEffects.Move)
                    Drop(form, saved, projekt.ID, {position}, id("2058-01"), DragDropEffects.Move)
                End Sub)
            Assert.Equal(kg320, CInt(saved.Row(position)("PARENTID")))
            Assert.Equal(id("300"), CInt(saved.Row(kg310)("PARENTID")))
            Assert.Equal(0D, CDec(saved.Row(kg310)("GPSCHAETZ")))
            Assert.Equal(5, saved.Rows().Count)
        End Using
    End Sub

    ''' <summary>Rows dragged from another estimate are copied below the cost group dropped on; the source keeps them.</summary>
    <Fact>
    Public Sub DragAndDropBetweenEstimates()
        Using projekt = KplTestData.StandardProject(159, "2059-01")
            Dim source = Items(projekt)
            Dim target = projekt.Schaetzung(1592, "DIN06", "Kostenberechnung")
            target.Add(target.Root, "DINNR", "300", "Bauwerk - Baukonstruktionen")
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, projekt.ID, "DIN06", 1592)
                    Drop(form, source, projekt.ID, {CInt(source.RowOf("310")("ID"))}, CInt(target.RowOf("300")("ID")), DragDropEffects.Move)
                End Sub)
            Assert.Equal("300", ParentOf(target, "310"))
            Assert.Equal("310", ParentOf(target, "1"))
            Assert.Equal(2, CInt(target.RowOf("310")("HIERSTUFE")))
            Assert.Equal(10000D, CDec(target.RowOf("300")("GPSCHAETZ")))
            Assert.NotNull(source.RowOf("1"))
        End Using
    End Sub
End Class
