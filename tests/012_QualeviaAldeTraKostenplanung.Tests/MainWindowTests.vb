Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Microsoft.VisualBasic.ApplicationServices
Imports Xunit

''' <summary>
''' The start of Kostenplanung and its main window frmStart, on the data of TestSetup.
''' </summary>
Public Class MainWindowTests
    Private Const LicenceRefused As String = "Lizenzdatei nicht gefunden!"

    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    ''' <summary>A control or menu item of the form that is not a child control.</summary>
    Private Shared Function Member(form As frmStart, name As String) As Object
        Return GetType(frmStart).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>The program's own start handler, as the application framework calls it.</summary>
    <Fact>
    Public Sub StartEndsAtTheLicenceRefusal()
        Dim appType As Type = GetType(frmStart).Assembly.GetType("Qualevia.AldeTra.Kostenplanung.My.MyApplication")
        Dim app As Object = Activator.CreateInstance(appType, True)
        Dim args As New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {}))
        Dim startup As MethodInfo = appType.GetMethod("MyApplication_Startup", BindingFlags.NonPublic Or BindingFlags.Instance)

        Dim messages = TestSetup.Run(Sub() startup.Invoke(app, New Object() {app, args}))
        ' The program ends here. Its failure handler (Application.ThreadException, added with the
        ' application object) goes with it, so it closes no window of a later test.
        appType.GetEvent("UnhandledException").RemoveEventHandler(app, [Delegate].CreateDelegate(GetType(UnhandledExceptionEventHandler), app, "MyApplication_UnhandledException"))

        ' The theme that ships beside the program is registered first.
        Assert.Equal("QualeviaKPL", C1.Win.C1Themes.C1ThemeController.ApplicationTheme)
        ' Then the licence server refuses: the program says so and does not start.
        Assert.Single(messages)
        Assert.Contains(LicenceRefused, messages(0))
        Assert.True(args.Cancel)
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithTreeRibbonMenusAndGrids()
        Dim messages = TestSetup.ShowMainWindow(
            Sub(form)
                Dim tree = TestSetup.Find(Of TreeView)(form, "tvProjekte")
                Assert.Contains("P11", tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name))
                Assert.StartsWith("2024-01", tree.Nodes("P11").Text)
                ' The first project is selected and shown.
                Assert.Same(tree.Nodes(0), tree.SelectedNode)

                Dim ribbon = TestSetup.Find(Of C1.Win.C1Ribbon.C1Ribbon)(form, "C1Ribbon1")
                Assert.Contains("KOSTENPLANUNG", ribbon.Tabs.Cast(Of C1.Win.C1Ribbon.RibbonTab).Select(Function(t) t.Text.ToUpper()))
                Assert.NotEmpty(ribbon.Qat.Items)

                ' The menu of new estimates after the customer's own catalogues.
                Assert.NotEmpty(TestSetup.Find(Of MenuStrip)(form, "MainMenu").Items)
                Dim eigene = DirectCast(Member(form, "mnuKostenschaetzungEigene"), ToolStripMenuItem)
                Assert.Contains("mnuNeuKostenschaetzungNachEIGEN1", eigene.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Name))
                ' The grid's context menu holds the items that the code looks up by name.
                Dim context = DirectCast(Member(form, "ContextMenuFlexDetail"), ContextMenuStrip)
                For Each name As String In {"popmnuFarbmerkerSetzen", "popmnuKG700ProzentualZuKG300KG400", "popmnuPreisWahl"}
                    Assert.NotNull(context.Items(name))
                Next

                Dim grid = TestSetup.Find(Of C1FlexGridClassic)(form, "C1FlexGridClassicDetail")
                Assert.True(grid.ColIndex("NR") > 0 AndAlso grid.ColIndex("BEZEICHNUNG") > 0 AndAlso grid.ColIndex("GPSCHAETZ") > 0)
            End Sub)
        ' The project tree asks the licence server, which refuses (the first time it is asked); the
        ' window opens all the same.
        Assert.All(messages, Sub(m) Assert.Contains(LicenceRefused, m))
    End Sub

    <Fact>
    Public Sub SelectingProjectAndEstimateFillsTheGrid()
        TestSetup.ShowMainWindow(
            Sub(form)
                Dim tree = TestSetup.Find(Of TreeView)(form, "tvProjekte")
                tree.SelectedNode = tree.Nodes("P11")
                tree.Nodes("P11").Expand()
                Dim katalog As TreeNode = tree.Nodes("P11").Nodes("XDIN06")
                katalog.Expand()
                tree.SelectedNode = katalog.Nodes("K21")

                Dim grid = TestSetup.Find(Of C1FlexGridClassic)(form, "C1FlexGridClassicDetail")
                Dim rows = Enumerable.Range(grid.FixedRows, grid.Rows - grid.FixedRows).ToList()
                Dim row300 As Integer = rows.Single(Function(r) grid.TextMatrix(r, grid.ColIndex("NR")) = "300")
                Assert.Equal("Bauwerk - Baukonstruktionen", grid.TextMatrix(row300, grid.ColIndex("BEZEICHNUNG")))
                Assert.Equal(1250000D, CDec(grid(row300, grid.ColIndex("GPSCHAETZ"))))
                Assert.Contains(rows, Function(r) grid.TextMatrix(r, grid.ColIndex("NR")) = "2024-01")
                Assert.Contains("Kostenschätzung", form.Text)
            End Sub)
    End Sub

    ''' <summary>
    ''' The estimate as the window shows it: each grid's header row stands below its caption, and a
    ''' cost group row is dark text on the lock colour where it may not be edited.
    ''' </summary>
    <Fact>
    Public Sub TheEstimateShowsHeaderRowsBelowTheCaptionsAndLockedCellsInTheLockColour()
        JobSetup.MitSchaetzung(11, 21,
            Sub(form, grid)
                For Each gridAndCaption In {(grid, "lblUeberschriftGridDetail"), (TestSetup.Find(Of C1FlexGridClassic)(form, "C1FlexGridClassicNachDINNR"), "lblUeberschriftGridNachDINNR")}
                    Assert.Equal(TestSetup.Find(Of Label)(form, gridAndCaption.Item2).Bottom, gridAndCaption.Item1.Top)
                Next
                Dim row300 As Integer = MainWindowUser.RowOf(grid, "300")
                Assert.Equal(Color.Black, grid.Cell(CellPropertySettings.flexcpForeColor, row300, grid.ColIndex("BEZEICHNUNG")))
                Assert.Equal(BPNetKPL.ModC1FlexNetC.sperrFarbeFlex, grid.Cell(CellPropertySettings.flexcpBackColor, row300, grid.ColIndex("BEZEICHNUNG")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheWindowPosition()
        TestSetup.ShowMainWindow(Sub(form) form.SetBounds(60, 40, 900, 640))
        Assert.Equal("60;40;900;640", Calletra_Eintrag("Kostenplanung", "FRMStartLocationSize", ""))

        Dim reopened As Rectangle
        TestSetup.ShowMainWindow(Sub(form) reopened = form.Bounds)
        Assert.Equal(New Rectangle(60, 40, 900, 640), reopened)
    End Sub

    ''' <summary>
    ''' A call from the start menu (frmStart's command line) is split into its action and ids; the
    ''' blanks of every item but the estimate's name are dropped. A start without arguments (an empty
    ''' command line) is no call and sets nothing.
    ''' </summary>
    <Fact>
    Public Sub StartMenuCallIsSplitIntoItsIds()
        Dim parse As MethodInfo = GetType(frmStart).GetMethod("fill_StartmenueDirectaufrufParams", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim S As String = Chr(158)
        Dim values As Object() = {"#1400" & S & "PRJID: 11" & S & "PRJ: 2024-01" & S & "BKBNETID: 21" & S & "BKBNETBEZ:Kosten schätzung", 0, 0, 0, "", 0, ""}
        Dim form As frmStart = Nothing
        TestSetup.Run(Sub() form = New frmStart)
        parse.Invoke(form, values)
        Dim ohne As Object() = {"", 0, 0, 0, "", 0, ""}
        parse.Invoke(form, ohne)
        form.Dispose()
        Assert.Equal({1400, 0, 11, "2024-01", 21, "Kosten schätzung"}, values.Skip(1))
        Assert.Equal({0, 0, 0, "", 0, ""}, ohne.Skip(1))
    End Sub

    ''' <summary>The rate typed in the dialog of a new estimate is the one it gets.</summary>
    <Fact>
    Public Sub NewEstimateKeepsTheTypedVat()
        Dim dialog As New frmNeuSchaetzung With {.InProNr = "2024-01"}
        Dim offered As String = Nothing
        AddHandler dialog.Shown, Sub()
                                     Dim vat = TestSetup.Find(Of TextBox)(dialog, "txtMWSt")
                                     offered = vat.Text
                                     vat.Text = "7"
                                     TestSetup.Find(Of TextBox)(dialog, "txtWaehrung").Text = "EUR"
                                     TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                                 End Sub
        TestSetup.Run(Sub() dialog.ShowDialog())
        ' The rate of the settings (19) is offered.
        Assert.Equal(19.0, CDbl(offered))
        Assert.True(dialog.bOK)
        Assert.Equal(7.0, dialog.MWStLosBauFre)
    End Sub
End Class
