Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The views of the main window (the list of recent works, the Datenfelder and the table views,
''' search and replace, navigation, colour markers, levels, panes, the estimates side by side), its
''' options and the choices offered in the grid's cells.
''' </summary>
Public Class ViewTests

    ''' <summary>The estimates opened last head the list of recent works (kept in the ini); choosing one opens it again.</summary>
    <Fact>
    Public Sub RecentWorksReopenAnEstimate()
        Using projekt = KplTestData.StandardProject(180, "2080-01")
            projekt.Schaetzung(1802, "DIN06", "Kostenberechnung")
            Dim items As String() = Nothing
            Dim reopened As String = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 180, "DIN06", 1801)
                    MainWindowUser.OpenEstimate(form, 180, "DIN06", 1802)
                    Dim menu = MainWindowUser.Member(Of ToolStripMenuItem)(form, "mnuLetzteArbeiten")
                    items = menu.DropDownItems.Cast(Of ToolStripItem).Take(2).Select(Function(i) CStr(i.Tag)).ToArray()
                    menu.DropDownItems(1).PerformClick()
                    reopened = MainWindowUser.Named(Of TreeView)(form, "tvProjekte").SelectedNode.Name
                End Sub)
            Assert.Equal({"1802", "1801"}, items)
            Assert.Equal("1801", Bechwin_Eintrag("Kostenplanung", "LASTFIVE_01", ""))
            Assert.Equal("K1801", reopened)
        End Using
    End Sub

    ''' <summary>
    ''' A column hidden in the Datenfelder dialog and saved there as view 2 is hidden again when the
    ''' user picks view 2 after showing it; resetting to the standard shows every column again.
    ''' </summary>
    <Fact>
    Public Sub DatenfelderSaveAViewThatIsChosenLater()
        Using projekt = KplTestData.StandardProject(181, "2081-01")
            Dim saved As String() = {Bechwin_Eintrag("Kostenplanung", "AktuelleAnsicht", ""), Bechwin_Eintrag("Kostenplanung", "C1FlexGridCDAnsicht2", ""),
                                     Calletra_Eintrag("Kostenplanung", "C1FlexGridClassicDetailSpalten", "")}
            Try
                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim hiddenAfterDialog, hiddenAfterView, hiddenAfterReset As Boolean
                Dim user As New MainWindowUser
                user.OnForm(Of frmDatenfelderEinstellen)(
                    Sub(dialog)
                        ' The user unticks the column EP.
                        Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(dialog, "FlexClassicMain")
                        Dim row As Integer = Enumerable.Range(list.FixedRows, list.Rows - list.FixedRows).Single(Function(r) CStr(list.RowData(r)) = "EP")
                        list.TextMatrix(row, list.ColIndex("SICHTBAR")) = "False"
                        GetType(C1.Win.C1FlexGrid.C1FlexGridBase).GetMethod("OnAfterEdit", flags).Invoke(list, New Object() {New C1.Win.C1FlexGrid.RowColEventArgs(row, list.ColIndex("SICHTBAR"))})
                        ' "Ansicht speichern unter" fills its items as it opens; then view 2.
                        dialog.GetType().GetMethod("TSMIAnsichtSpeichernUnter_DropDownOpening", flags).Invoke(dialog, New Object() {Nothing, EventArgs.Empty})
                        CType(dialog.GetType().GetProperty("TSMIsAnsicht2", flags).GetValue(dialog), ToolStripItem).PerformClick()
                        MainWindowUser.ClickTool(dialog, "TSBCloseApp")
                    End Sub)
                user.Answer("Yes", "auf Standard zurückgesetzt")
                user.Run(Sub(form)
                             MainWindowUser.OpenEstimate(form, 181, "DIN06", 1811)
                             Dim grid = MainWindowUser.Grid(form)
                             MainWindowUser.Click(form, "mnuOptDatenfelderEinstellen")
                             hiddenAfterDialog = grid.ColHidden(grid.ColIndex("EP"))
                             ' Shown again, the column is hidden by the view picked from the tool bar's menu.
                             grid.ColHidden(grid.ColIndex("EP")) = False
                             MainWindowUser.Call(form, "TSDDBAnsicht_DropDownOpening", Nothing, EventArgs.Empty)
                             MainWindowUser.Click(form, "TSMIAnsicht2")
                             hiddenAfterView = grid.ColHidden(grid.ColIndex("EP"))
                             MainWindowUser.Click(form, "mnuAufStandardZuruecksetzen")
                             hiddenAfterReset = grid.ColHidden(grid.ColIndex("EP"))
                         End Sub)
                Assert.True(hiddenAfterDialog)
                Assert.True(hiddenAfterView)
                Assert.False(hiddenAfterReset)
                Assert.Equal("", Bechwin_Eintrag("Kostenplanung", "AktuelleAnsicht", ""))
            Finally
                Bechwin_Schreiben("Kostenplanung", "AktuelleAnsicht", saved(0))
                Bechwin_Schreiben("Kostenplanung", "C1FlexGridCDAnsicht2", saved(1))
                Calletra_Schreiben("Kostenplanung", "C1FlexGridClassicDetailSpalten", saved(2))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Search and replace in the grid's current column (here the unit): every match is replaced and
    ''' saved, and the count is reported.
    ''' </summary>
    <Fact>
    Public Sub SearchAndReplaceInTheGrid()
        Using projekt = KplTestData.StandardProject(182, "2082-01")
            Dim user As New MainWindowUser
            user.Answer("OK", "Anzahl der Ersetzungen")
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 182, "DIN06", 1821)
                         Dim grid = MainWindowUser.Grid(form)
                         form.ActiveControl = grid
                         grid.Row = grid.FixedRows
                         grid.Col = grid.ColIndex("DIMENSION")
                         MainWindowUser.Click(form, "RibbonButtonSuchenKPLStartBearbeiten2")
                         ' The search window stays open beside the grid.
                         Dim search As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmSearch")
                         MainWindowUser.Named(Of ComboBox)(search, "cboSucheNach").Text = "m2"
                         MainWindowUser.Named(Of ComboBox)(search, "cboErsetzenMit").Text = "m3"
                         MainWindowUser.Named(Of Button)(search, "btnAlleErsetzen").PerformClick()
                         search.Close()
                     End Sub)
            Dim saved As New KplTestData.Schaetzung(1821, projekt.KsFile)
            Assert.Equal("m3", saved.RowOf("1")("DIMENSION"))
            Assert.Contains(user.Messages, Function(m) m.Contains("Anzahl der Ersetzungen in aktueller Spalte: 1"))
        End Using
    End Sub
    ''' <summary>The number of recent works set in the options is kept in the ini and sizes the menu.</summary>
    <Fact>
    Public Sub OptionsSetTheNumberOfRecentWorks()
        Using projekt = KplTestData.StandardProject(183, "2083-01")
            ' Fewer entries are removed from the ini, which the options look for in the Windows folder.
            Environment.SetEnvironmentVariable("windir", TestSetup.IniFolder)
            Dim before As String = Bechwin_Eintrag("Kostenplanung", "MaxLASTFIVEAnz", "10")
            Try
                Dim items As Integer
                Dim user As New MainWindowUser
                user.OnForm(Of frmOptionen)(
                    Sub(dialog)
                        MainWindowUser.Named(Of NumericUpDown)(dialog, "nudAnzLetzteArbeiten").Value = 3
                        MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                    End Sub)
                user.Run(Sub(form)
                             MainWindowUser.Click(form, "mnuOptAllgOpt")
                             items = MainWindowUser.Member(Of ToolStripMenuItem)(form, "mnuLetzteArbeiten").DropDownItems.Count
                         End Sub)
                Assert.Equal(3, items)
                Assert.Equal("3", Bechwin_Eintrag("Kostenplanung", "MaxLASTFIVEAnz", ""))
            Finally
                Bechwin_Schreiben("Kostenplanung", "MaxLASTFIVEAnz", If(before = "", "10", before))
            End Try
        End Using
    End Sub

    ''' <summary>Picks the row of the list that shows text and takes it.</summary>
    Private Shared Function Pick(text As String) As Action(Of frmAuswahl)
        Return Sub(dialog)
                   Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(dialog, "FlexAuswahl")
                   list.Row = MainWindowUser.RowWith(list, text)
                   MainWindowUser.ClickTool(dialog, "TSBOk")
               End Sub
    End Function

    ''' <summary>
    ''' In the row's unit and cost group columns the context menu offers the installation's units
    ''' and the catalogue's cost groups; the one picked is saved with the position.
    ''' </summary>
    <Fact>
    Public Sub UnitAndCostGroupArePickedForAPosition()
        Using projekt = KplTestData.StandardProject(184, "2084-01")
            Call New cKoDimensionen With {.Dimension = "m3"}.Speichern()
            Dim user As New MainWindowUser
            user.OnForm(Pick("m3")).OnForm(Pick("300"))
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 184, "DIN06", 1841)
                         Dim grid = MainWindowUser.Grid(form)
                         grid.Row = MainWindowUser.RowOf(grid, "1")
                         grid.Col = grid.ColIndex("DIMENSION")
                         MainWindowUser.Click(form, "popmnuDimensionEinfuegen")
                         grid.Col = grid.ColIndex("DIN18NR")
                         MainWindowUser.Click(form, "popmnuDINAuswahl")
                     End Sub)
            Dim position As Hashtable = New KplTestData.Schaetzung(1841, projekt.KsFile).RowOf("1")
            Assert.Equal("m3", position("DIMENSION"))
            Assert.Equal("300", position("DIN18NR"))
        End Using
    End Sub
    ''' <summary>
    ''' The quantity of a reference figure entered among the Kostenkennwerte is saved with the
    ''' estimate and taken as the project's; the Kennwert insert gives a position that figure as its
    ''' unit. A new figure whose Kürzel is changed again keeps its record under the new Kürzel.
    ''' </summary>
    <Fact>
    Public Sub KostenkennwerteAndTheKennwertOfAPosition()
        Using projekt = KplTestData.StandardProject(185, "2085-01")
            KplTestData.Kenngroesse("BGF", "Brutto-Grundfläche")
            Dim setQuantity As Action(Of frmBauparameter) =
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(dialog, "C1FlexGridClassicParameter")
                    MainWindowUser.ClickTool(dialog, "TSBNeu")
                    list.Editor.Text = "TKW"
                    list.FinishEditing()
                    list.StartEditing(list.Row, list.ColIndex("KUERZEL"))
                    list.Editor.Text = "TKW2"
                    list.FinishEditing()
                    list.Row = MainWindowUser.RowWith(list, "BGF")
                    list.TextMatrix(list.Row, list.ColIndex("MENGE")) = "1500"
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub
            Dim pick As Action(Of frmBauparameter) =
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(dialog, "C1FlexGridClassicParameter")
                    list.Row = MainWindowUser.RowWith(list, "BGF")
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub
            Dim user As New MainWindowUser
            user.OnForm(setQuantity).OnForm(pick)
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 185, "DIN06", 1851)
                         MainWindowUser.Click(form, "mnuSchaetzungsparameterEingeben")
                         Dim grid = MainWindowUser.Grid(form)
                         grid.Row = MainWindowUser.RowOf(grid, "1")
                         grid.Col = grid.ColIndex("DIMENSION")
                         MainWindowUser.Click(form, "popmnuSchaetzungsparameterEinfuegen")
                     End Sub)
            Dim figure = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(projekt.KsFile, "SELECT * FROM BKBNetKenngroessen WHERE KoID = 1851 AND KoKenngroessenKuerzel = 'BGF'").Single()
            Assert.Equal(1500.0, CDbl(figure("MENGE")))
            Assert.Equal(1500.0, CDbl(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT BGF FROM Projekt WHERE ID = 185").Single()("BGF")))
            Assert.Equal("BGF", New KplTestData.Schaetzung(1851, projekt.KsFile).RowOf("1")("DIMENSION"))
            Assert.Single(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(projekt.KsFile, "SELECT * FROM BKBNetKenngroessen WHERE KoID = 1851 AND KoKenngroessenKuerzel = 'TKW2'"))
        End Using
    End Sub
    ''' <summary>
    ''' The navigation goes to the first row of the kind chosen (here the first position) and,
    ''' row by row, to the last row.
    ''' </summary>
    <Fact>
    Public Sub NavigationGoesToTheRowsOfAKind()
        Using projekt = KplTestData.StandardProject(186, "2086-01")
            Dim first As String = Nothing, last As String = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 186, "DIN06", 1861)
                    Dim grid = MainWindowUser.Grid(form)
                    Dim kind = MainWindowUser.Member(Of ToolStripComboBox)(form, "TSCBMoveTo")
                    kind.SelectedIndex = kind.Items.IndexOf("Position")
                    MainWindowUser.Click(form, "TSBMoveFirst")
                    first = grid.TextMatrix(grid.Row, grid.ColIndex("NR"))
                    kind.SelectedIndex = 0
                    MainWindowUser.Click(form, "TSBMoveLast")
                    last = grid.TextMatrix(grid.Row, grid.ColIndex("NR"))
                End Sub)
            Assert.Equal("1", first)
            Assert.Equal("320", last)
        End Using
    End Sub

    ''' <summary>A colour marker is saved with the row it is set on and cleared again.</summary>
    <Fact>
    Public Sub ColourMarkerIsSavedWithTheRow()
        Using projekt = KplTestData.StandardProject(187, "2087-01")
            Dim items As New KplTestData.Schaetzung(1871, projekt.KsFile)
            Dim marked As String = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 187, "DIN06", 1871)
                    Dim grid = MainWindowUser.Grid(form)
                    grid.Row = MainWindowUser.RowOf(grid, "320")
                    MainWindowUser.Click(form, "RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab")
                    marked = Convert.ToString(items.RowOf("320")("FARBERGB"))
                    MainWindowUser.Click(form, "RibbonButtonFarbeLoeschenAnsichtSchaetzungstab")
                End Sub)
            Assert.Equal("255;0;0", marked)
            Assert.Equal("", Convert.ToString(items.RowOf("320")("FARBERGB")))
        End Using
    End Sub

    ''' <summary>The levels of the menu show the estimate down to the level chosen.</summary>
    <Fact>
    Public Sub LevelsShowTheEstimateDownToALevel()
        Using projekt = KplTestData.StandardProject(188, "2088-01")
            Dim collapsed As New List(Of Boolean)
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 188, "DIN06", 1881)
                    Dim grid = MainWindowUser.Grid(form)
                    Dim levels = MainWindowUser.Member(Of ToolStripMenuItem)(form, "TSMIKostengruppenebene")
                    For Each level As String In {"TSMIHierarchie1", "TSMIHierarchie2"}
                        levels.DropDownItems(level).PerformClick()
                        collapsed.Add(grid.IsCollapsed(MainWindowUser.RowOf(grid, "300")))
                        collapsed.Add(grid.IsCollapsed(MainWindowUser.RowOf(grid, "310")))
                    Next
                End Sub)
            Assert.Equal({True, True, False, True}, collapsed)
        End Using
    End Sub
    ''' <summary>
    ''' The summary pane above the grid (the sums by cost group) closes and opens again; the classic
    ''' view keeps the ribbon.
    ''' </summary>
    <Fact>
    Public Sub PanesOpenAndClose()
        Using projekt = KplTestData.StandardProject(189, "2089-01")
            Dim distances As New List(Of Integer)
            Dim ribbonShown As Boolean
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 189, "DIN06", 1891)
                    Dim split = MainWindowUser.Named(Of SplitContainer)(form, "SplitConHorzMain")
                    For i As Integer = 1 To 2
                        MainWindowUser.Click(form, "mnuZusfasGridEin")
                        distances.Add(split.SplitterDistance)
                    Next
                    MainWindowUser.Click(form, "RibbonButtonKlassischeAnsicht")
                    ribbonShown = MainWindowUser.Member(Of Control)(form, "C1Ribbon1").Visible
                End Sub)
            ' The pane is open at the start.
            Assert.Equal(1, distances(0))
            Assert.True(distances(1) > 1, "open: " & distances(1))
            Assert.True(ribbonShown)
        End Using
    End Sub
    ''' <summary>
    ''' On the node of a catalogue the estimates are compared side by side, with their budget and
    ''' estimate columns; the estimates chosen for it are kept.
    ''' </summary>
    <Fact>
    Public Sub EstimatesComparedSideBySide()
        Using projekt = KplTestData.StandardProject(190, "2090-01")
            projekt.Schaetzung(1902, "DIN06", "Kostenberechnung")
            Dim columns As String() = Nothing
            Dim user As New MainWindowUser
            user.OnForm(Of frmAuswahl)(
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(dialog, "FlexAuswahl")
                    For row As Integer = list.FixedRows To list.Rows - 1
                        list.IsSelected(row) = list.TextMatrix(row, list.ColIndex("BEZEICHNUNG")) = "Kostenberechnung"
                    Next
                    list.Row = MainWindowUser.RowWith(list, "Kostenberechnung")
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub)
            user.Run(Sub(form)
                         Dim tree = MainWindowUser.Named(Of TreeView)(form, "tvProjekte")
                         tree.SelectedNode = tree.Nodes("P190")
                         tree.SelectedNode.Expand()
                         tree.SelectedNode = tree.SelectedNode.Nodes("XDIN06")
                         MainWindowUser.Click(form, "popmnuVergleichSchaetzungsauswahl")
                         Dim vgl = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(form, "C1FlexGridClassicVgl")
                         columns = Enumerable.Range(0, vgl.Cols).Select(Function(c) vgl.ColKey(c)).Where(Function(k) k.StartsWith("GP")).ToArray()
                     End Sub)
            Assert.Equal({"GPBudget_190_1902", "GPSchaetz_190_1902"}, columns)
            Assert.Equal({False, True}, KplTestData.Estimates(190).Select(Function(h) CBool(h("SHOWINUEBERSICHT"))))
        End Using
    End Sub
End Class
