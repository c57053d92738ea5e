Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The values of an estimate: the price adjustment, the budget column (taken from the estimate
''' values, locked, set to 0, taken as estimate values, recalculated) and the sums through the
''' levels; the comparison projects, made from a project's cost state and shown beside an estimate.
''' </summary>
Public Class ValuesTests

    Private Shared Sub Open(form As frmStart, projekt As KplTestData.Projekt)
        MainWindowUser.OpenEstimate(form, projekt.ID, "DIN06", projekt.ID * 10 + 1)
    End Sub

    ''' <summary>
    ''' A surcharge of 10 % on the whole estimate raises the unit prices and the values of cost
    ''' groups without items; the sums follow through the levels. Its text, to be appended, follows
    ''' the remark a position had.
    ''' </summary>
    <Fact>
    Public Sub PriceAdjustmentRaisesThePricesAndTheSums()
        Using projekt = KplTestData.StandardProject(160, "2060-01")
            TestSetup.Execute(projekt.KsFile, "UPDATE BKBNetDetail SET Bemerkung = ? WHERE Nr = '1'", "geprüft")
            Dim user As New MainWindowUser
            user.OnForm(Of frmPreiseAendern)(
                Sub(dialog)
                    MainWindowUser.Named(Of RadioButton)(dialog, "radProzentual").Checked = True
                    MainWindowUser.Named(Of RadioButton)(dialog, "rabGesamteSchaetzung").Checked = True
                    MainWindowUser.Named(Of TextBox)(dialog, "txtPrzSatz").Text = "10"
                    MainWindowUser.Named(Of CheckBox)(dialog, "chkTextUebernehmen").Checked = True
                    MainWindowUser.Named(Of TextBox)(dialog, "txtBemerkung").Text = "Preisanpassung"
                    MainWindowUser.Named(Of RadioButton)(dialog, "rabNachBemerkung").Checked = True
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub)
            Dim sum300 As Object = Nothing
            user.Run(Sub(form)
                         Open(form, projekt)
                         MainWindowUser.Click(form, "mnuSchaetzpreisanpassung")
                         sum300 = MainWindowUser.Cell(MainWindowUser.Grid(form), "300", "GPSCHAETZ")
                     End Sub)
            Dim saved As New KplTestData.Schaetzung(1601, projekt.KsFile)
            Assert.Equal(275D, CDec(saved.RowOf("1")("EP")))
            Assert.Equal(11000D, CDec(saved.RowOf("1")("GPSCHAETZ")))
            Assert.Equal(11000D, CDec(saved.RowOf("310")("GPSCHAETZ")))
            Assert.Equal(110000D, CDec(saved.RowOf("320")("GPSCHAETZ")))
            Assert.Equal(121000D, CDec(saved.RowOf("300")("GPSCHAETZ")))
            Assert.Equal(121000D, CDec(sum300))
            Assert.Equal("geprüft; Preisanpassung", CStr(saved.RowOf("1")("BEMERKUNG")))
        End Using
    End Sub

    ''' <summary>
    ''' The estimate values become the budget; once the budget column is locked, setting it to 0
    ''' asks first and a No keeps it; unlocked, it is set to 0.
    ''' </summary>
    <Fact>
    Public Sub BudgetTakenLockedAndSetToZero()
        Using projekt = KplTestData.StandardProject(161, "2061-01")
            Dim saved As New KplTestData.Schaetzung(1611, projekt.KsFile)
            Dim locked As Decimal
            Dim user As New MainWindowUser
            user.Answer("Yes", "Budgetwerte werden überschrieben")
            user.Answer("Yes", "Aktuelles Budget in Projekt übernehmen")
            user.Answer("No", "Budgetspalte ist gesperrt")
            user.Answer("Yes", "Budgetwerte werden auf 0 gesetzt")
            user.Run(Sub(form)
                         Open(form, projekt)
                         MainWindowUser.Click(form, "popmnuSchaetzwertAlsBudgetUebernehmen")
                         MainWindowUser.Click(form, "mnuGesamtschaetzsummeSperren")
                         MainWindowUser.Click(form, "mnuBudgetspalteAuf0Setzen")
                         locked = CDec(saved.RowOf("310")("GPBUDGET"))
                         MainWindowUser.Click(form, "mnuGesamtschaetzsummeSperren")
                         MainWindowUser.Click(form, "mnuBudgetspalteAuf0Setzen")
                     End Sub)
            Assert.Equal(10000D, locked)
            ' Locking offered the budget as the project's total.
            Assert.Equal(110000D, CDec(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT GesSchaetzSumme FROM Projekt WHERE ID = 161").Single()("GESSCHAETZSUMME")))
            Assert.Equal(0D, CDec(saved.RowOf("310")("GPBUDGET")))
            Assert.Equal(0D, CDec(saved.RowOf("300")("GPBUDGET")))
        End Using
    End Sub

    ''' <summary>
    ''' The budget taken as estimate value for "only the zero values" fills the cost groups without
    ''' an estimate and keeps the others; the budget column recalculated sums the budgets of the
    ''' children up through the levels, and the total becomes the project's.
    ''' </summary>
    <Fact>
    Public Sub BudgetTakenAsEstimateAndRecalculated()
        Using projekt = KplTestData.StandardProject(162, "2062-01")
            Dim items As New KplTestData.Schaetzung(1621, projekt.KsFile)
            TestSetup.Execute(projekt.KsFile, "UPDATE BKBNetDetail SET GPBudget = 90000 WHERE KoID = 1621 AND Nr = '320'")
            Dim root As New cKoBKBNetDetail With {.ID = CInt(items.RowOf("2062-01")("ID")), .HierStufe = 0}
            items.Add(root, "DINNR", "400", "Bauwerk - Technische Anlagen", gpBudget:=50000D)
            Dim user As New MainWindowUser
            user.OnForm(Of Form)(Sub(box) MainWindowUser.ClickCaption(box, "Nur Nullwerte"))
            user.Run(Sub(form)
                         Open(form, projekt)
                         MainWindowUser.Click(form, "popmnuBudgetAlsSchaetzwertUebernehmen")
                         MainWindowUser.Click(form, "mnuBudgetspalteNeuBerechnen")
                     End Sub)
            Assert.Equal(50000D, CDec(items.RowOf("400")("GPSCHAETZ")))
            Assert.Equal(100000D, CDec(items.RowOf("320")("GPSCHAETZ")))
            Assert.Equal(90000D, CDec(items.RowOf("300")("GPBUDGET")))
            Assert.Equal(140000D, CDec(items.RowOf("2062-01")("GPBUDGET")))
            Assert.Equal(140000D, CDec(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT GesSchaetzSumme FROM Projekt WHERE ID = 162").Single()("GESSCHAETZSUMME")))
        End Using
    End Sub

    ''' <summary>
    ''' "Vergleichsprojekt erstellen" asks for the reference quantities and makes the project's
    ''' comparison estimate from the cost state of its LVs.
    ''' </summary>
    <Fact>
    Public Sub ComparisonProjectIsCreated()
        Using projekt = KplTestData.StandardProject(170, "2070-01")
            ImportTests.Kostenstand(170, "300", 2000D)
            KplTestData.Kenngroesse("BGF", "Brutto-Grundfläche")
            Dim user As New MainWindowUser
            user.OnForm(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmVglProjektErstellen)(
                Sub(dialog)
                    Dim grid = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "C1FlexGridClassicParameter")
                    grid.TextMatrix(MainWindowUser.RowWith(grid, "BGF"), grid.ColIndex("MENGE")) = "1000"
                    MainWindowUser.Named(Of RadioButton)(dialog, "rabMitLVMenge").Checked = True
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub)
            user.Answer("OK", "Vergleichsprojekt erfolgreich erstellt")
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 170, "DIN06", 1701)
                         MainWindowUser.Click(form, "mnuErstelleVergleichsprojekt")
                     End Sub)
            Dim vergleich As Hashtable = KplTestData.Estimates(170).Single(Function(h) CInt(h("BVERGL")) = -1)
            Assert.Equal("DIN06", vergleich("NACHLBODERDIN"))
            Assert.NotNull(New KplTestData.Schaetzung(CInt(vergleich("ID")), projekt.KsFile).RowOf("300"))
        End Using
    End Sub

    ''' <summary>
    ''' A comparison project is shown beside the estimate as a column of values per reference
    ''' quantity (whose amount the user gives when the estimate has none); a value of the column is
    ''' taken as a cost group's unit price; the column is hidden again.
    ''' </summary>
    <Fact>
    Public Sub ComparisonProjectIsShownAndHidden()
        Using projekt = KplTestData.StandardProject(171, "2071-01"), vergleich As New KplTestData.Projekt(172, "2071-02", "Schule Nord")
            KplTestData.Kenngroesse("BGF", "Brutto-Grundfläche")
            Dim werte = vergleich.Schaetzung(1721, "DIN06", "Vergleichsprojekt", bVergl:=-1)
            Dim kg300 = werte.Add(werte.Root, "DINNR", "300", "Bauwerk - Baukonstruktionen", gpSchaetz:=500000D)
            werte.Add(kg300, "DINNR", "320", "Gründung", gpSchaetz:=100000D)
            ' The comparison project's reference quantity, as its making stores it (its table class
            ' completes the table first).
            Call New cKoBKBNetKenngroessen With {.FullDatabaseName = vergleich.KsFile, .ID = -1}.Laden_NoMsg()
            Call New cKoBKBNetKenngroessen With {.FullDatabaseName = vergleich.KsFile, .KoID = 1721, .KoKenngroessenKuerzel = "BGF",
                                                 .Bezeichnung = "Brutto-Grundfläche", .Dimension = "m2", .Menge = 2000}.Speichern()
            Dim shown As String() = Nothing
            Dim hidden As String() = Nothing
            Dim user As New MainWindowUser
            user.OnForm(Of frmAuswahl)(
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "FlexAuswahl")
                    list.Row = MainWindowUser.RowWith(list, "2071-02")
                    list.IsSelected(list.Row) = True
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub)
            user.Answer("OK", "Bitte vergeben Sie")
            user.OnForm(Of frmBauparameter)(
                Sub(dialog)
                    Dim list = MainWindowUser.Named(Of C1FlexGridClassic)(dialog, "C1FlexGridClassicParameter")
                    list.Row = MainWindowUser.RowWith(list, "BGF")
                    list.TextMatrix(list.Row, list.ColIndex("MENGE")) = "1000"
                    MainWindowUser.ClickTool(dialog, "TSBOk")
                End Sub)
            user.Answer("Yes", "ausgeblendet")
            Dim comparisonColumns = Function(form As frmStart) Enumerable.Range(0, MainWindowUser.Grid(form).Cols).Select(Function(c) MainWindowUser.Grid(form).ColKey(c)).Where(Function(k) k IsNot Nothing AndAlso k.StartsWith("$GPSCHAETZVGL")).ToArray()
            user.Run(Sub(form)
                         Open(form, projekt)
                         MainWindowUser.Click(form, "mnuVergleichsprojekteHinzufuegen")
                         shown = comparisonColumns(form)
                         ' The comparison's value of cost group 320 per m2 BGF (100000 / 2000) becomes its unit price.
                         Dim grid = MainWindowUser.Grid(form)
                         grid.Row = MainWindowUser.RowOf(grid, "320")
                         grid.Col = grid.ColIndex(shown(0))
                         MainWindowUser.Click(form, "mnuSpalteAlsSchaetzwertUebernehmen")
                         MainWindowUser.Click(form, "mnuVergleichsprojekteEntfernen")
                         hidden = comparisonColumns(form)
                     End Sub)
            Assert.Contains("$GPSCHAETZVGL_PROID_172_BKBNETID_1721_KUERZEL_BGF", shown)
            Dim saved As New KplTestData.Schaetzung(1711, projekt.KsFile)
            Assert.Equal("BGF", saved.RowOf("320")("DIMENSION"))
            Assert.Equal(50000D, CDec(saved.RowOf("320")("GPSCHAETZ")))
            Assert.Equal(60000D, CDec(saved.RowOf("300")("GPSCHAETZ")))
            Assert.Empty(hidden)
            Assert.Equal("", Convert.ToString(KplTestData.Estimates(171).Single()("VGLSCHAETZSPALTEN")))
        End Using
    End Sub

    ''' <summary>Refresh recalculates the sums through the levels, here those that another user left stale.</summary>
    <Fact>
    Public Sub RefreshRecalculatesTheSums()
        Using projekt = KplTestData.StandardProject(163, "2063-01")
            TestSetup.Execute(projekt.KsFile, "UPDATE BKBNetDetail SET GPSchaetz = ? WHERE Nr IN ('300', '310')", 1)
            Dim sums As New List(Of Decimal)
            Call New MainWindowUser().Run(
                Sub(form)
                    Open(form, projekt)
                    sums.Add(CDec(MainWindowUser.Cell(MainWindowUser.Grid(form), "300", "GPSCHAETZ")))
                    MainWindowUser.Click(form, "mnuAktualisieren")
                    sums.Add(CDec(MainWindowUser.Cell(MainWindowUser.Grid(form), "300", "GPSCHAETZ")))
                    sums.Add(CDec(MainWindowUser.Cell(MainWindowUser.Grid(form), "310", "GPSCHAETZ")))
                End Sub)
            Assert.Equal({1D, 110000D, 10000D}, sums)
        End Using
    End Sub
End Class
