Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The estimates of a project: new ones after every catalogue, deleting, copying, renaming,
''' activating, phases and the estimates made from another one.
''' </summary>
Public Class EstimateTests

    ''' <summary>
    ''' The assertions compare these rows in the order Estimates returns them, for example the
    ''' catalogue order at the end of NewEstimateAfterEveryCatalogue.
    ''' </summary>
    Private Shared Function Estimates(projektID As Integer) As List(Of Hashtable)
        Return KplTestData.Estimates(projektID)
    End Function


    ''' <summary>Takes the offered settings of a new estimate.</summary>
    Private Shared Sub TakeSettings(dialog As frmNeuSchaetzung)
        ' The offered settings are accepted unchanged by clicking OK.
        MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
    End Sub

    ''' <summary>Takes the offered cost groups of the catalogue (all rows).</summary>
    Private Shared Sub TakeAll(dialog As frmAuswahl)
        Dim grid = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "FlexAuswahl")
        ' The loop runs from FixedRows, so the header rows are skipped and every data row up to
        ' Rows - 1 is selected.
        For row As Integer = grid.FixedRows To grid.Rows - 1
            grid.IsSelected(row) = True
        Next
        MainWindowUser.ClickTool(dialog, "TSBOk")
    End Sub

    ''' <summary>
    ''' Every menu and ribbon item of a new estimate makes one after its catalogue, with the cost
    ''' groups taken from the catalogue's list; own catalogues are chosen from a list first.
    ''' </summary>
    <Fact>
    Public Sub NewEstimateAfterEveryCatalogue()
        Using projekt As New KplTestData.Projekt(140, "2040-01")
            ' The order of these six items decides the order of the expected catalogues and grids
            ' at the end of the test.
            Dim items As String() = {"mnuNeuKostenschaetzungNachAKS", "mnuNeuKostenschaetzungNachLB", "mnuNeuKostenschaetzungNachDIN81",
                                     "mnuNeuKostenschaetzungNachDIN93", "mnuNeuKostenschaetzungNachDIN06", "RibbonButtonNachDIN27618ApplicationMenu"}
            Dim user As New MainWindowUser
            For Each item As String In items
                ' Each item opens the settings dialog and then the cost-group list. The handlers
                ' are registered per dialog in the order the dialogs are expected to open.
                user.OnForm(Of frmNeuSchaetzung)(AddressOf TakeSettings).OnForm(Of frmAuswahl)(AddressOf TakeAll)
            Next
            ' The estimate after ELEMENTE opens only the settings dialog. The estimate after the
            ' own catalogue opens a catalogue list first, then settings and cost groups. These
            ' handlers follow that sequence.
            user.OnForm(Of frmNeuSchaetzung)(AddressOf TakeSettings)
            user.OnForm(Of frmAuswahl)(Sub(dialog)
                                           ' The own catalogues: EIGEN1 is chosen (an import may have added others).
                                           Dim list = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "FlexAuswahl")
                                           list.Row = MainWindowUser.RowWith(list, "Eigene Gliederung")
                                           MainWindowUser.ClickTool(dialog, "TSBOk")
                                       End Sub).OnForm(Of frmNeuSchaetzung)(AddressOf TakeSettings).OnForm(Of frmAuswahl)(AddressOf TakeAll)
            Dim grids As New List(Of String)
            user.Run(Sub(form)
                         Dim tree = MainWindowUser.Named(Of TreeView)(form, "tvProjekte")
                         tree.SelectedNode = tree.Nodes("P140")
                         For Each item As String In items
                             MainWindowUser.Click(form, item)
                             ' After each new estimate, the numbers in its grid are recorded as
                             ' one comma-joined string, starting with the project number.
                             grids.Add(String.Join(",", MainWindowUser.Numbers(MainWindowUser.Grid(form))))
                         Next
                         MainWindowUser.Click(form, "mnuNeuKostenschaetzungNachELEMENTE")
                         grids.Add(String.Join(",", MainWindowUser.Numbers(MainWindowUser.Grid(form))))
                         MainWindowUser.Click(form, "RibbonButtonNeuNachEigeneKGStartBearbeiten")
                         grids.Add(String.Join(",", MainWindowUser.Numbers(MainWindowUser.Grid(form))))
                     End Sub)
            Assert.Equal({"AKS", "LB", "DIN81", "DIN93", "DIN06", "DIN18", Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.NachElemente, "EIGEN1"}, Estimates(140).Select(Function(h) CStr(h("NACHLBODERDIN"))))
            ' Each entry lists the project number followed by the cost groups taken:
            ' "2040-01,300,310,320,400" for DIN 276:2008. The estimate after ELEMENTE shows only
            ' the project number.
            Assert.Equal({"2040-01,1", "2040-01,002", "2040-01,3", "2040-01,300", "2040-01,300,310,320,400", "2040-01,300,310", "2040-01", "2040-01,E1"}, grids)
        End Using
    End Sub
    <Fact>
    Public Sub DeletingAnEstimate()
        Using projekt = KplTestData.StandardProject(141, "2041-01")
            Dim other = projekt.Schaetzung(1412, "DIN06", "Kostenberechnung")
            Dim user As New MainWindowUser
            ' The deletion's question is answered with Yes.
            user.Answer("Yes", "Kostenschätzung gelöscht")
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 141, "DIN06", 1411)
                         MainWindowUser.Click(form, "mnuKostenschaetzungLoeschen")
                     End Sub)
            ' Only the other estimate remains in the project list.
            Assert.Equal({1412}, Estimates(141).Select(Function(h) CInt(h("ID"))))
            ' The deleted estimate's rows are also gone from the estimate file, while the other
            ' estimate keeps its single row.
            Assert.Empty(New KplTestData.Schaetzung(1411, projekt.KsFile).Rows())
            Assert.Single(other.Rows())
        End Using
    End Sub

    ''' <summary>A copy within the project gets its own name and the items and values of the estimate.</summary>
    <Fact>
    Public Sub CopyingAnEstimateWithinTheProject()
        Using projekt = KplTestData.StandardProject(142, "2042-01")
            Dim grid As String = Nothing
            Dim user As New MainWindowUser
            ' The copy is named through the same settings dialog as a new estimate.
            user.OnForm(Of frmNeuSchaetzung)(Sub(dialog)
                                                  MainWindowUser.Named(Of TextBox)(dialog, "txtBezeichnung").Text = "Kopie"
                                                  TakeSettings(dialog)
                                              End Sub)
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 142, "DIN06", 1421)
                         MainWindowUser.Click(form, "mnuKopiereAktSchaetzung")
                         grid = String.Join(",", MainWindowUser.Numbers(MainWindowUser.Grid(form)))
                     End Sub)
            Dim copy As Hashtable = Estimates(142).Single(Function(h) CStr(h("BEZEICHNUNG")) = "Kopie")
            Dim items = New KplTestData.Schaetzung(CInt(copy("ID")), projekt.KsFile)
            ' The grid shows the copy with the items of the original, in tree order: 300, its
            ' child 310 with item 1, then 320.
            Assert.Equal("2042-01,300,310,1,320", grid)
            ' Values and quantities are carried over: the 300 group sums 110000, and item 1 keeps
            ' its quantity of 40.
            Assert.Equal(110000D, CDec(items.RowOf("300")("GPSCHAETZ")))
            Assert.Equal(40.0, CDbl(items.RowOf("1")("MENGE")))
        End Using
    End Sub

    ''' <summary>
    ''' "Speichern unter" copies the estimate into another project, which has an estimate already, and
    ''' shows it there with its items' tree.
    ''' </summary>
    <Fact>
    Public Sub SavingAnEstimateUnderAnotherProject()
        Using projekt = KplTestData.StandardProject(143, "2043-01"), ziel As New KplTestData.Projekt(144, "2043-02")
            ziel.Schaetzung(1441, "DIN06", "Kostenrahmen")
            Dim title As String = Nothing
            Dim user As New MainWindowUser
            user.OnForm(Of frmKostenschaeSpeichernUnter)(
                Sub(dialog)
                    Dim nr = MainWindowUser.Named(Of TextBox)(dialog, "txtZielProNr")
                    nr.Text = "2043-02"
                    ' Leaving the field triggers the dialog's handling of the number, as if the
                    ' user moved on to the next field.
                    MainWindowUser.LeaveField(nr)
                    MainWindowUser.Named(Of ComboBox)(dialog, "cboZielSchaetzArt").Text = "DIN 276:2008"
                    MainWindowUser.Named(Of TextBox)(dialog, "txtZielSchaetzBez").Text = "Übernommen"
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub)
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 143, "DIN06", 1431)
                         MainWindowUser.Click(form, "mnuKostenschaetzungSpeichernUnter")
                         title = form.Text
                     End Sub)
            ' The copy is the estimate of the target project that is not the one made beforehand.
            Dim copy As Hashtable = Estimates(144).Single(Function(h) CInt(h("ID")) <> 1441)
            Assert.Equal("Übernommen", copy("BEZEICHNUNG"))
            Dim items As New KplTestData.Schaetzung(CInt(copy("ID")), ziel.KsFile)
            Assert.Equal(10000D, CDec(items.RowOf("310")("GPSCHAETZ")))
            ' The parent links are rebuilt in the target file: item 1 lies below 310, which lies
            ' below 300.
            Assert.Equal(CInt(items.RowOf("300")("ID")), CInt(items.RowOf("310")("PARENTID")))
            Assert.Equal(CInt(items.RowOf("310")("ID")), CInt(items.RowOf("1")("PARENTID")))
            Assert.Contains("2043-02", title)
            ' The source project keeps its one estimate; "Speichern unter" copies rather than
            ' moves.
            Assert.Single(Estimates(143))
        End Using
    End Sub

    ''' <summary>All estimates of a project are copied into a new project of the number given.</summary>
    <Fact>
    Public Sub CopyingAllEstimatesIntoANewProject()
        Using projekt = KplTestData.StandardProject(145, "2045-01")
            projekt.Schaetzung(1452, "DIN18", "Kostenrahmen")
            ' The new project 2045-02 is not covered by the Using block, so Finally removes it
            ' even when an assertion fails.
            Try
                Dim user As New MainWindowUser
                user.OnForm(Of frmProKPLsKopieren)(
                    Sub(dialog)
                        MainWindowUser.Named(Of TextBox)(dialog, "txtZielProNr").Text = "2045-02"
                        MainWindowUser.Named(Of TextBox)(dialog, "txtZielProBez").Text = "Zweiter Bauabschnitt"
                        MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                    End Sub)
                user.Run(Sub(form)
                             MainWindowUser.OpenEstimate(form, 145, "DIN06", 1451)
                             MainWindowUser.Click(form, "RibbonButtonProjektKPLsKopierenStartProjekt")
                         End Sub)
                Dim neu As Hashtable = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT * FROM Projekt WHERE ProNr = '2045-02'").Single()
                Assert.Equal("Zweiter Bauabschnitt", neu("PROBEZ"))
                ' Sorting makes the check independent of the order in which the copies were made.
                Assert.Equal({"DIN06", "DIN18"}, Estimates(CInt(neu("ID"))).Select(Function(h) CStr(h("NACHLBODERDIN"))).OrderBy(Function(x) x))
            Finally
                KplTestData.RemoveProject("2045-02")
            End Try
        End Using
    End Sub

    ''' <summary>Renaming in the tree, setting active and assigning a phase are saved with the estimate.</summary>
    <Fact>
    Public Sub RenamingActivatingAndPhasingAnEstimate()
        Using projekt = KplTestData.StandardProject(146, "2046-01")
            Dim phases As String() = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 146, "DIN06", 1461)
                    Dim tree = MainWindowUser.Named(Of TreeView)(form, "tvProjekte")
                    MainWindowUser.Click(form, "mnuSchaetzungUmbenennen")
                    ' The user types the new name into the node and ends the edit.
                    MainWindowUser.Call(form, "tvProjekte_AfterLabelEdit", tree, New NodeLabelEditEventArgs(tree.SelectedNode, "Entwurf"))
                    MainWindowUser.Click(form, "popmnuSchaetzungAKTIVSetzen")
                    Dim phaseMenu = MainWindowUser.Member(Of ToolStripMenuItem)(form, "popmnuPhaseZuordnen")
                    ' The menu fills itself as it opens.
                    MainWindowUser.Call(form, "popmnuPhaseZuordnen_DropDownOpening", phaseMenu, EventArgs.Empty)
                    phases = phaseMenu.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Name).ToArray()
                    ' Choosing the second phase entry stores phase 2 with the estimate.
                    phaseMenu.DropDownItems("popmnuPhase_2").PerformClick()
                End Sub)
            Dim estimate As Hashtable = Estimates(146).Single()
            Assert.Equal("Entwurf", estimate("BEZEICHNUNG"))
            Assert.True(CBool(estimate("AKTIVESCHAETZUNG")))
            Assert.Equal({"popmnuPhase_1", "popmnuPhase_2", "popmnuPhase_3"}, phases)
            Assert.Equal(2, CInt(estimate("PHASE")))
        End Using
    End Sub

    ''' <summary>
    ''' From an estimate after DIN 276:2008 the tree's context menu makes the matching estimates: after
    ''' LB, after DIN 276:2018 and after the project's own catalogue (KGFrei_Name1) each position goes
    ''' below the cost group of its number, an entry
    ''' without one into the group "_???"; after DIN 276:1981 what no mapping reaches is summed in
    ''' one free entry.
    ''' </summary>
    <Fact>
    Public Sub MatchingEstimatesFromAnEstimate()
        Using projekt = KplTestData.StandardProject(147, "2047-01")
            ' The project gets its own catalogue, and the Aushub position gets the own number E1.
            ' The estimate after KGFrei_Name1 needs both to have a target group.
            TestSetup.Execute(KplTestData.ProjektDB, "UPDATE Projekt SET KGFrei_Name1 = ? WHERE ID = ?", "EIGEN1", 147)
            TestSetup.Execute(projekt.KsFile, "UPDATE BKBNetDetail SET DINFreiNr = ? WHERE Bezeichnung = ?", "E1", "Aushub")
            Call New MainWindowUser().Run(
                Sub(form)
                    For Each item As String In {"popmnuErstelleKorrespondingSchaetzungNachLB", "popmnuErstelleKorrespondingSchaetzungNachDIN27618", "popmnuErstelleSchaetzungNachDIN27681",
                                                "popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt"}
                        ' The source estimate is reopened before each item, so every new estimate
                        ' is made from it and not from the one just made.
                        MainWindowUser.OpenEstimate(form, 147, "DIN06", 1471)
                        MainWindowUser.Click(form, item)
                    Next
                End Sub)
            ' Skip(1) drops the source estimate, which comes first in the list. The rest are keyed
            ' by catalogue.
            Dim made = Estimates(147).Skip(1).ToDictionary(Function(h) CStr(h("NACHLBODERDIN")), Function(h) New KplTestData.Schaetzung(CInt(h("ID")), projekt.KsFile))
            Assert.Equal({"LB", "DIN18", "DIN81", "EIGEN1"}, made.Keys)
            ' In each target catalogue, Aushub must sit below the group of its number: 002 for LB,
            ' 310 for DIN 276:2018 and E1 for the own catalogue. The position without a number,
            ' with 100000, goes into "_???".
            For Each match In {("LB", "002"), ("DIN18", "310"), ("EIGEN1", "E1")}
                Dim rows = made(match.Item1).Rows()
                Dim aushub = rows.Single(Function(h) CStr(h("BEZEICHNUNG")) = "Aushub")
                Assert.Equal(match.Item2, rows.Single(Function(h) CInt(h("ID")) = CInt(aushub("PARENTID")))("NR"))
                Assert.Equal(10000D, CDec(aushub("GPSCHAETZ")))
                Assert.Equal(100000D, CDec(made(match.Item1).RowOf("_???")("GPSCHAETZ")))
            Next
            ' After DIN 276:1981 no mapping reaches either position. The free entry therefore
            ' holds their sum: 10000 + 100000 = 110000.
            Assert.Equal(110000D, CDec(made("DIN81").RowOf("_S_2047-01")("GPSCHAETZ")))
        End Using
    End Sub
End Class
