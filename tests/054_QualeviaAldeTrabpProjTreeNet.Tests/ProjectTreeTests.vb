Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit

''' <summary>
''' The project tree as the start menu calls it (clsProjTree.ShowTree with the menu's constant), on
''' the projects of TestSetup.EnsureProjects; each kind as a tree and as a flat list.
''' </summary>
Public Class ProjectTreeTests
    ''' <summary>
    ''' The separator between the parts of the call parameters, e.g. "#1100" &amp; S &amp;
    ''' "STRUKTURID:3".
    ''' </summary>
    Private Shared ReadOnly S As String = Chr(158)

    Public Sub New()
        ' Each test starts from the projects that EnsureProjects sets up.
        TestSetup.EnsureProjects()
    End Sub

    ''' <summary>Each grid row as "level UserData text".</summary>
    Private Shared Function Listing(grid As C1FlexGrid) As String()
        ' Level comes from the row's tree node and UserData holds the row's key, e.g. "3 PR11
        ' 2024-01   Neubau Grundschule".
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(i) grid.Rows(i).Node.Level & " " & CStr(grid.Rows(i).UserData) & " " & CStr(grid(i, 0))).ToArray
    End Function

    Private Shared Function RowOf(grid As C1FlexGrid, userData As String) As Integer
        ' Single fails the test when no row, or more than one, carries the key.
        Return Enumerable.Range(0, grid.Rows.Count).Single(Function(i) CStr(grid.Rows(i).UserData) = userData)
    End Function

    ''' <summary>
    ''' Shows the tree of the menu constant (as a tree or a flat list), lists it after opening the
    ''' row "expand", picks the row "row" and presses OK; gives the call parameters that come back.
    ''' </summary>
    Private Shared Function Pick(kind As Integer, struktur As Boolean, row As String, Optional rows As List(Of String) = Nothing,
                                 Optional expand As String = Nothing, Optional messages As List(Of String) = Nothing) As String
        ' ShowTree reads this setting: -1 shows the tree with its structure levels, 0 the flat
        ' list.
        Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", If(struktur, -1, 0))
        Dim tree As New clsProjTree
        Dim window As Form = Nothing
        ' Run calls ShowTree and hands each dialog that opens to the handler; the messages it
        ' gives back are what the tree showed.
        Dim shown = TestSetup.Run(Sub() tree.ShowTree(kind),
            Sub(dialog)
                window = dialog
                Dim grid = TestSetup.Find(Of C1FlexGrid)(dialog, "C1FlexGrid1")
                ' Rows below a collapsed node are not listed, so the node is expanded first, e.g.
                ' PR13 for its order AU41.
                If expand IsNot Nothing Then grid.Rows(RowOf(grid, expand)).Node.Expanded = True
                rows?.AddRange(Listing(grid))
                grid.Row = RowOf(grid, row)
                TestSetup.Find(Of Button)(dialog, "cmdOK").PerformClick()
                ' When OK leaves the window open, as it does on a structure row, it is closed so
                ' that ShowTree returns.
                If dialog.Visible Then dialog.Close()
            End Sub)
        messages?.AddRange(shown)
        ' The tree's window is disposed once ShowTree returns: left to the finalizer, Mono's disposal
        ' of it fails in GDI+ and ends the program.
        Assert.True(window.IsDisposed)
        ' The result starts with "#" and the menu constant, followed by key:value pairs joined by
        ' S; it is empty when nothing was picked.
        Return tree.OutAufrufparameter
    End Function

    <Fact>
    Public Sub PicksAProjectInTheStructure()
        Dim rows As New List(Of String)
        Dim messages As New List(Of String)
        ' In the tree, PR11 returns STRUKTURID 3, the structure row ST3 it stands under.
        Assert.Equal("#1100" & S & "STRUKTURID:3" & S & "PRJID:11" & S & "PRJ:2024-01", Pick(1100, True, "PR11", rows, messages:=messages))
        Assert.Equal({"0 ST1 Projektorganisation", "1 ST2 Hochbau", "2 ST3 Schulen", "3 PR11 2024-01   Neubau Grundschule", "2 PR12 2024-02   Umbau Rathaus",
                      "1 ST4 Tiefbau", "2 PR13 2025-01   Kanal Nord", "0 ST-1 Nicht zugeordnete Projekte", "1 PR14 2025-02   Ohne Zuordnung"}, rows)
        ' Opening the tree logs in, and the licence server refuses; the tree is shown all the same, with
        ' every project.
        Assert.NotEmpty(messages)
        ' Every message shown is the licence message.
        Assert.All(messages, Sub(m) Assert.Contains("Lizenzdatei nicht gefunden!", m))
        ' The pick is the last project, where the tree opens next time.
        Dim last As String = ""
        ' With False the last project is read into "last", not written.
        WriteReadLastProjekt(last, False)
        Assert.Equal("2024-01", last)

        rows.Clear()
        ' The flat list shows only projects, each at level 0, and returns STRUKTURID 0.
        Assert.Equal("#1100" & S & "STRUKTURID:0" & S & "PRJID:14" & S & "PRJ:2025-02", Pick(1100, False, "PR14", rows))
        Assert.Equal({"0 PR11 2024-01   Neubau Grundschule", "0 PR12 2024-02   Umbau Rathaus", "0 PR13 2025-01   Kanal Nord", "0 PR14 2025-02   Ohne Zuordnung"}, rows)

        ' A structure row is no project: the tree says so and stays open.
        messages.Clear()
        ' Menu constant 1200 on the structure row ST2 returns an empty string.
        Assert.Equal("", Pick(1200, True, "ST2", messages:=messages))
        Assert.Contains("Positionieren Sie sich auf einen Projekteintrag um fortzufahren.", messages)
    End Sub

    <Fact>
    Public Sub PicksAnEstimate()
        Dim rows As New List(Of String)
        ' Estimates stand under the project's cost-group row, at level 5; the pick adds the
        ' estimate's ID and description.
        Assert.Equal("#1400" & S & "STRUKTURID:0" & S & "PRJID:11" & S & "PRJ:2024-01" & S & "BKBNETID:22" & S & "BKBNETBEZ:Kostenberechnung", Pick(1400, True, "KO22", rows))
        Assert.Equal({"0 ST1 Projektorganisation", "1 ST2 Hochbau", "2 ST3 Schulen", "3 PR11 2024-01   Neubau Grundschule", "4 DIDIN06 " & KostenGruppe(), "5 KO21 Kostenschätzung", "5 KO22 Kostenberechnung"}, rows)
        rows.Clear()
        Assert.Equal("#1500" & S & "STRUKTURID:0" & S & "PRJID:11" & S & "PRJ:2024-01" & S & "BKBNETID:21" & S & "BKBNETBEZ:Kostenschätzung", Pick(1500, False, "KO21", rows))
        Assert.Equal({"0 PR11 2024-01   Neubau Grundschule", "1 DIDIN06 " & KostenGruppe(), "2 KO21 Kostenschätzung", "2 KO22 Kostenberechnung"}, rows)
    End Sub

    Private Shared Function KostenGruppe() As String
        ' The cost group's display name is taken from the same call the tree uses, so the test
        ' does not fix its text.
        Return Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.GetAnzeigeNameFromName("DIN06")
    End Function

    <Fact>
    Public Sub PicksARoomBookProject()
        Dim rows As New List(Of String)
        ' Room-book kinds list the project with no rows below it.
        Assert.Equal("#2200" & S & "STRUKTURID:0" & S & "PRJID:11" & S & "PRJ:2024-01", Pick(2200, True, "PR11", rows))
        Assert.Equal({"0 ST1 Projektorganisation", "1 ST2 Hochbau", "2 ST3 Schulen", "3 PR11 2024-01   Neubau Grundschule"}, rows)
        rows.Clear()
        Assert.Equal("#2300" & S & "STRUKTURID:0" & S & "PRJID:11" & S & "PRJ:2024-01", Pick(2300, False, "PR11", rows))
        Assert.Equal({"0 PR11 2024-01   Neubau Grundschule"}, rows)
    End Sub

    <Fact>
    Public Sub PicksAnLV()
        Dim rows As New List(Of String)
        Assert.Equal("#3200" & S & "STRUKTURID:0" & S & "PRJID:12" & S & "PRJ:2024-02" & S & "LVID:32" & S & "LVNR:02", Pick(3200, True, "LV32", rows))
        Assert.Equal({"0 ST1 Projektorganisation", "1 ST2 Hochbau", "2 PR12 2024-02   Umbau Rathaus", "3 LV31 01   Rohbau", "3 LV32 02   Ausbau",
                      "1 ST4 Tiefbau", "2 PR13 2025-01   Kanal Nord", "3 LV33 01   Kanalbau"}, rows)
        ' 3600 lists only the LVs past the second status.
        rows.Clear()
        ' Of the three LVs, kind 3600 lists only LV32, under its project PR12.
        Assert.Equal("#3600" & S & "STRUKTURID:0" & S & "PRJID:12" & S & "PRJ:2024-02" & S & "LVID:32" & S & "LVNR:02", Pick(3600, False, "LV32", rows))
        Assert.Equal({"0 PR12 2024-02   Umbau Rathaus", "1 LV32 02   Ausbau"}, rows)
    End Sub

    <Fact>
    Public Sub PicksAnOrderAndAPayment()
        Dim rows As New List(Of String)
        ' Orders appear only once PR13 is expanded; the order row shows number and sub-number as
        ' "A1.0", returned as AUFTRAGNR A1 and UNTNR 0.
        Assert.Equal("#4200" & S & "STRUKTURID:0" & S & "PRJID:13" & S & "PRJ:2025-01" & S & "AUFTRAGID:41" & S & "AUFTRAGNR:A1" & S & "UNTNR:0",
                     Pick(4200, True, "AU41", rows, expand:="PR13"))
        Assert.Equal({"0 ST1 Projektorganisation", "1 ST4 Tiefbau", "2 PR13 2025-01   Kanal Nord", "3 AU41 A1.0   Erdarbeiten"}, rows)
        rows.Clear()
        Assert.Equal("#4400" & S & "STRUKTURID:0" & S & "PRJID:13" & S & "PRJ:2025-01" & S & "AUFTRAGID:41" & S & "AUFTRAGNR:A1" & S & "UNTNR:0" & S &
                     "ZAHLUNGID:51" & S & "ZAHLUNGKZAZ:AZ" & S & "ZAHLUNGAZNR:1", Pick(4400, False, "ZA51", rows, expand:="PR13"))
        Assert.Equal({"0 PR13 2025-01   Kanal Nord", "1 AU41 A1.0   Erdarbeiten", "2 ZA51 AZ 1   1. Abschlag"}, rows)
    End Sub
End Class

''' <summary>The search, the type-ahead and the filters of the project tree, and its structure editing.</summary>
Public Class ProjectTreeToolTests
    Private Shared ReadOnly S As String = Chr(158)

    Public Sub New()
        TestSetup.EnsureProjects()
    End Sub

    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        ' Raises protected On… methods, e.g. OnKeyPress, through reflection, as user input would.
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Private Shared Function Tool(dialog As Form, name As String) As ToolStripItem
        ' Toolbar buttons are looked up by name in ToolStrip1.
        Return TestSetup.Find(Of ToolStrip)(dialog, "ToolStrip1").Items(name)
    End Function

    Private Shared Function Picked(grid As C1FlexGrid) As String
        ' The key of the row the cursor stands on, e.g. "PR12".
        Return CStr(grid.Rows(grid.Row).UserData)
    End Function

    <Fact>
    Public Sub SearchesTheTreeAndTypesAhead()
        Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", -1)
        Dim tree As New clsProjTree
        Dim found As New List(Of String)
        TestSetup.Run(Sub() tree.ShowTree(1100),
            Sub(dialog)
                Dim grid = TestSetup.Find(Of C1FlexGrid)(dialog, "C1FlexGrid1")
                ' The cursor stands in the tree column from the start: the search looks there.
                Assert.Equal(0, grid.Col)
                grid.Row = 0
                ' The search button opens the frmSearch dialog; its Search button moves the tree's
                ' cursor to the match.
                Tool(dialog, "ToolStripButtonSearch").PerformClick()
                Dim search As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmSearch")
                ' The upper-case "RATHAUS" still finds PR12 "Umbau Rathaus".
                search.Controls.Find("cboSucheNach", True).Single.Text = "RATHAUS"
                DirectCast(search.Controls.Find("btnSuchen", True).Single, Button).PerformClick()
                found.Add(Picked(grid))

                ' Keys typed into the tree column go to the next row that starts with them.
                grid.Row = 0
                ' The tree gets OnEnter before the key presses, as it would when the user enters
                ' it.
                Raise(grid, "OnEnter", EventArgs.Empty)
                ' "2", "20" and "202" all lead to PR11 (2024-01); "2025" moves on to PR13
                ' (2025-01), the next row starting with it.
                For Each key As Char In "2025"
                    Raise(grid, "OnKeyPress", New KeyPressEventArgs(key))
                    found.Add(Picked(grid))
                Next
                TestSetup.Find(Of Button)(dialog, "cmdOK").PerformClick()
            End Sub)
        Assert.Equal({"PR12", "PR11", "PR11", "PR11", "PR13"}, found)
        ' The result names PR13 with STRUKTURID 4, its structure Tiefbau.
        Assert.Equal("#1100" & S & "STRUKTURID:4" & S & "PRJID:13" & S & "PRJ:2025-01", tree.OutAufrufparameter)
    End Sub

    <Fact>
    Public Sub FiltersByProjectNumberAndByStructure()
        Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", 0)
        Dim tree As New clsProjTree
        Dim listed As New List(Of String)
        TestSetup.Run(Sub() tree.ShowTree(3200),
            Sub(dialog)
                ' Several dialogs open one after another; each is told apart by its Name.
                Select Case dialog.Name
                    Case "frmProjTree"
                        Dim grid = TestSetup.Find(Of C1FlexGrid)(dialog, "C1FlexGrid1")
                        Dim filter = TestSetup.Find(Of ComboBox)(dialog, "cmbProFilter")
                        ' The number filter takes effect when Enter is released in the box;
                        ' "2024*" leaves PR12 with its two LVs.
                        filter.Text = "2024*"
                        Raise(filter, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                        listed.Add(String.Join(",", Enumerable.Range(0, grid.Rows.Count).Select(Function(i) CStr(grid.Rows(i).UserData))))
                        filter.Text = "---"
                        Raise(filter, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                        ' The filter button opens frmProjektfilter, and frmProjektfilter opens the
                        ' structure picker frmMain; both are handled below before the list is read
                        ' again.
                        TestSetup.Find(Of Button)(dialog, "btnProFilter").PerformClick()
                        listed.Add(String.Join(",", Enumerable.Range(0, grid.Rows.Count).Select(Function(i) CStr(grid.Rows(i).UserData))))
                        ' Row 1 is LV31, so the result carries LVID 31 and structure 2, the
                        ' structure picked in the filter.
                        grid.Row = 1
                        TestSetup.Find(Of Button)(dialog, "cmdOK").PerformClick()
                    Case "frmProjektfilter"
                        ' The structure filter, picked in the structure picker.
                        TestSetup.Find(Of Button)(dialog, "btnStrukturwahl").PerformClick()
                        listed.Add(TestSetup.Find(Of Label)(dialog, "lblStrukturAuswahl").Text)
                        TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                    Case "frmMain"
                        Dim view = TestSetup.Find(Of TreeView)(dialog, "TreeGruppen")
                        ' Node "S2" is Hochbau, which the filter dialog's label then shows.
                        view.SelectedNode = view.Nodes.Find("S2", True).Single
                        TestSetup.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Select
            End Sub)
        Assert.Equal({"PR12,LV31,LV32", "Hochbau", "PR12,LV31,LV32"}, listed)
        ' The number filter is kept for the next time.
        Assert.Contains("2024", Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "").Split(Chr(158)))
        Assert.Equal("#3200" & S & "STRUKTURID:2" & S & "PRJID:12" & S & "PRJ:2024-02" & S & "LVID:31" & S & "LVNR:01", tree.OutAufrufparameter)
    End Sub

    ''' <summary>
    ''' A new project from the start menu's call (clsProjTree.CreateProjekt): the user gives its number
    ''' and description in the create dialog; the project stands, open, in the structure given, and the
    ''' call parameters name it.
    ''' </summary>
    <Fact>
    Public Sub CreatesAProjectInAStructure()
        Dim tree As New clsProjTree
        Dim id As Integer
        Try
            ' CreateProjekt takes the structure ID 3 and returns the new project's ID.
            TestSetup.Run(Sub() id = tree.CreateProjekt(3),
                Sub(dialog)
                    ' The first text box found is the project number and the second its
                    ' description, in the order Alle gives.
                    Dim felder = Alle(dialog).OfType(Of TextBox)().ToList()
                    felder(0).Text = "2025-03"
                    felder(1).Text = "Neubau Sporthalle"
                    Alle(dialog).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                End Sub)
            Dim projekt = Assert.Single(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(TestSetup.ProjektDB, "SELECT ID, ProBez, StrukturId, Projektstatus FROM Projekt WHERE ProNr = '2025-03'"))
            Assert.Equal({id, 3}, {CInt(projekt("ID")), CInt(projekt("STRUKTURID"))})
            Assert.Equal("Neubau Sporthalle", CStr(projekt("PROBEZ")))
            ' Projektstatus True marks the project as open.
            Assert.True(CBool(projekt("PROJEKTSTATUS")))
            ' The call parameters of a creation start with "#0", followed by the structure and the
            ' new project.
            Assert.Equal("#0" & S & "STRUKTURID:3" & S & "PRJID:" & id & S & "PRJ:2025-03", tree.OutAufrufparameter)
        Finally
            ' The project is deleted even when an assertion fails, so that number 2025-03 can be
            ' created again on the next run.
            TestSetup.Execute(TestSetup.ProjektDB, "DELETE FROM Projekt WHERE ProNr = ?", "2025-03")
        End Try
    End Sub

    Private Shared Function Alle(parent As Control) As IEnumerable(Of Control)
        ' Walks all nested controls depth-first: each control, then everything inside it.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Alle(c)))
    End Function

    <Fact>
    Public Sub AddsAndDeletesAStructureLevel()
        Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", -1)
        Dim tree As New clsProjTree
        Dim listed As New List(Of String)
        ' Message boxes are answered Yes, so the deletion asked about is carried out.
        Dim messages = TestSetup.Run(Sub() tree.ShowTree(1100),
            Sub(dialog)
                Select Case dialog.Name
                    Case "frmProjTree"
                        Dim grid = TestSetup.Find(Of C1FlexGrid)(dialog, "C1FlexGrid1")
                        Dim rowOf = Function(userData As String) Enumerable.Range(0, grid.Rows.Count).Single(Function(i) CStr(grid.Rows(i).UserData) = userData)
                        ' A new level below Tiefbau, where the tree then stands; the same name again is refused.
                        grid.Row = rowOf("ST4")
                        ' The new-level button opens frmNeueHierarchie, where the name "Kanalbau"
                        ' is entered; the tree then stands on the new level.
                        Tool(dialog, "ToolStripButtonNeueUnterhierarchie").PerformClick()
                        Dim newLevel As String = Picked(grid)
                        ' Records the new key, its level (2, below ST4 at level 1) and its text.
                        listed.Add(newLevel & " " & grid.Rows(grid.Row).Node.Level & " " & CStr(grid(grid.Row, 0)))
                        grid.Row = rowOf("ST4")
                        ' The same name a second time under ST4 is refused with a message, and
                        ' nothing is added.
                        Tool(dialog, "ToolStripButtonNeueUnterhierarchie").PerformClick()
                        grid.Row = rowOf(newLevel)
                        ' After the deletion the cursor returns to ST4.
                        Tool(dialog, "ToolStripButtonLoescheHierarchie").PerformClick()
                        listed.Add(Picked(grid))
                        dialog.Close()
                    Case "frmNeueHierarchie"
                        TestSetup.Find(Of TextBox)(dialog, "txtHierarchieBez").Text = "Kanalbau"
                        TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                End Select
            End Sub, reply:=DialogResult.Yes)
        ' After the deletion no structure row named Kanalbau remains in the project database.
        Dim levels = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(TestSetup.ProjektDB, "SELECT StrukturBez FROM Projektverwaltung")
        Assert.DoesNotContain("Kanalbau", levels.Select(Function(r) CStr(r("STRUKTURBEZ"))))
        Assert.Matches("^ST\d+ 2 Kanalbau$", listed(0))
        Assert.Equal("ST4", listed(1))
        Assert.Contains(messages, Function(m) m.StartsWith("Hiererchiebezeichnung schon vorhanden in dieser Stufe."))
        Assert.Contains("Soll die Hiererchie gelöscht werden: 'Kanalbau'", messages)
    End Sub
End Class
