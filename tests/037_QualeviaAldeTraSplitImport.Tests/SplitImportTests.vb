Imports Qualevia.Allgemein.DB
Imports System.IO
Imports Xunit

''' <summary>
''' The split import reads a cost-group catalogue from a worksheet and builds a project's split
''' hierarchy (TabSplit, up to four levels) from the catalogue's tree.
''' </summary>
Public Class SplitImportTests

    ''' <summary>
    ''' Touches TestSetup.IniFolder before any test body runs; a Nothing there fails the test when
    ''' it is constructed.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    ''' <summary>
    ''' Saves a project under number nr and returns its database ID, which Splits filters on; the
    ''' imports are given the same number as ProNr, so both must match for the splits to land on
    ''' this project.
    ''' </summary>
    Private Shared Function NewProject(nr As String) As Integer
        Dim projekt As New cBaseProjekt With {.ProNr = nr, .ProBez = "Projekt " & nr}
        projekt.Speichern()
        Return projekt.ID
    End Function

    ''' <summary>The split rows of a project as "HierNrGes|level|KatSchl|KatName|Bezeichnung", in the order written.</summary>
    Private Shared Function Splits(projektID As Integer) As List(Of String)
        ' The instance is needed only for its FullDatabaseName; ordering by Id gives the rows in
        ' the order written, and only rows with SplitKZ '1' are read, matching the imports'
        ' SplitKZ = "1".
        Dim table As New cBaseTabSplit
        Return BPDBEngine.GetObjectResultColl(table.FullDatabaseName, GetType(cBaseTabSplit), "ProjektId = " & projektID & " AND SplitKZ = '1'", "Id").Cast(Of cBaseTabSplit)() _
            .Select(Function(s) s.HierNrGes & "|" & s.StrukHKZ & "|" & s.KatSchl & "|" & s.KatName & "|" & s.Bezeichnung).ToList()
    End Function

    ''' <summary>
    ''' Names the catalogue in the dialog and confirms it; the details then appear under the
    ''' import's KoName.
    ''' </summary>
    Private Shared Sub Confirm(f As frmImport)
        Dialogs.Named(Of TextBox)(f, "txtKostengruppenBez").Text = "Aus Excel"
        Dialogs.ClickNamed(f, "btnOK")
    End Sub

    <Fact>
    Public Sub ASheetBecomesACatalogueAndTheProjectsSplits()
        Dim projektID As Integer = NewProject("S-1")
        ' Rows are "number|description|VAT"; 110 lies below 100 and 111 below 110, so they become
        ' levels 2 and 3, traced as 100 → "1", 110 → "1.1", 111 → "1.1.1", while 200 opens a
        ' second top level "2".
        Dim file As String = Workbook("Splits.xlsx", "KG", "100|Grundstück|19", "110|Wert|19", "111|Verkehrswert|19", "200|Herrichten|19")
        Dim import As New clsSplitImport With {.ExcelDatei = file, .ArbeitsblattName = "KG", .KoName = "SPL1", .ProNr = "S-1", .SplitKZ = "1"}

        Dim user As New Dialogs
        ' StartImport opens frmImport, which Confirm fills and confirms.
        user.OnForm(Of frmImport)(AddressOf Confirm).Run(AddressOf import.StartImport)

        Assert.Equal({"100|Grundstück|19", "110|Wert|19", "111|Verkehrswert|19", "200|Herrichten|19"}, Details("SPL1"))
        ' Each split keeps its catalogue key in KatSchl and the catalogue's name in KatName;
        ' StrukHKZ, the level, equals the number of parts in HierNrGes.
        Assert.Equal({"1|1|100|SPL1|Grundstück", "1.1|2|110|SPL1|Wert", "1.1.1|3|111|SPL1|Verkehrswert", "2|1|200|SPL1|Herrichten"}, Splits(projektID))
    End Sub

    <Fact>
    Public Sub ACatalogueInTheDatabaseGivesTheSplitsAndOldSplitsGoOnlyOnYes()
        Dim projektID As Integer = NewProject("S-2")
        ' The 1981 catalogue is written under its standard's name, its key as the hierarchy number.
        Catalogue("DIN81", False, "1|Baugrundstück", "11|Wert")
        ' No ExcelDatei or sheet: StartImportKGOnly builds the splits from a catalogue already in
        ' the database.
        Dim import As New clsSplitImport With {.KoName = "DIN81", .ProNr = "S-2", .SplitKZ = "1"}
        Dim user As New Dialogs
        user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Run(AddressOf import.StartImportKGOnly)
        Dim built As List(Of String) = Splits(projektID)
        ' Key 11 comes out as "1.1" in both HierNrGes and KatSchl, at level 2.
        Assert.Equal({"1|1|1|DIN27681|Baugrundstück", "1.1|2|1.1|DIN27681|Wert"}, built)

        ' The same object again (the dialog keeps the last entries): No keeps the splits as they are.
        Catalogue("DIN81", False, "1|Baugrundstück", "11|Wert", "2|Erschliessung")
        user = New Dialogs
        ' The project already has splits, so the run asks before replacing them; answered No,
        ' every row stays as it was, in the same order.
        user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Answer("No", "Splittigs").Run(AddressOf import.StartImportKGOnly)
        Assert.Equal(built, Splits(projektID))

        user = New Dialogs
        ' Answered Yes, the splits are built anew from the three entries, so "2" appears as a
        ' second top level.
        user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Answer("Yes", "Splittigs").Run(AddressOf import.StartImportKGOnly)
        Assert.Equal({"1|1|1|DIN27681|Baugrundstück", "1.1|2|1.1|DIN27681|Wert", "2|1|2|DIN27681|Erschliessung"}, Splits(projektID))

        ' And for another project of the host: its own splits, the first project's stay.
        Dim other As Integer = NewProject("S-3")
        ' The same import object is reused with only ProNr changed; no Answer is given, since S-3
        ' starts without splits.
        import.ProNr = "S-3"
        user = New Dialogs
        user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Run(AddressOf import.StartImportKGOnly)
        ' Both counts are three: the new project gets all three entries and the first project's
        ' rows are untouched.
        Assert.Equal(3, Splits(other).Count)
        Assert.Equal(3, Splits(projektID).Count)
    End Sub

    <Fact>
    Public Sub PickedFilesLeaveTheUsersOwnExcelOpenAndAFileThatIsNoWorkbookGivesOneMessage()
        ' Filled inside the last dialog step and checked once WhileTheUsersOwnExcelRuns has
        ' returned.
        Dim sheets As String() = Nothing
        WhileTheUsersOwnExcelRuns(
            Sub(notAWorkbook)
                Dim user As New Dialogs
                ' The first pick is notAWorkbook, answered once with OK; btnOpenFile is then
                ' clicked again to pick a real workbook, whose sheet names fill cobArbeitsblatt.
                user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOpenFile")).OnForm(Of Form)(Sub(f) Dialogs.PickFile(f, notAWorkbook)).Answer("OK", "Excelobjektes") _
                    .OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOpenFile")).OnForm(Of Form)(Sub(f) Dialogs.PickFile(f, Workbook("Blatt.xlsx", "KG", "100|Grundstück|19"))) _
                    .OnForm(Of frmImport)(Sub(f)
                                              sheets = Dialogs.Named(Of ComboBox)(f, "cobArbeitsblatt").Items.Cast(Of String)().ToArray()
                                              ' btnAbbruch closes the dialog once the sheet list
                                              ' has been read.
                                              Dialogs.ClickNamed(f, "btnAbbruch")
                                          End Sub) _
                    .Run(AddressOf New clsSplitImport().StartImport)
            End Sub)
        ' Only the one sheet of Blatt.xlsx is listed, so nothing from the failed pick remains in
        ' the combo box.
        Assert.Equal({"KG"}, sheets)
    End Sub

    <Fact>
    Public Sub ASheetThatIsNotThereKeepsTheSplits()
        Dim projektID As Integer = NewProject("S-5")
        ' One split "1|Alt", the state that the failing imports below must keep.
        Catalogue("SPL5", True, "1|Alt")
        Dim import As New clsSplitImport With {.KoName = "SPL5", .ProNr = "S-5", .SplitKZ = "1"}
        Dim user As New Dialogs
        user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Run(AddressOf import.StartImportKGOnly)
        Dim built As List(Of String) = Splits(projektID)
        Assert.Equal({"1|1|1|SPL5|Alt"}, built)

        ' The sheet's name mistyped, in either dialog: the import says so and builds no splitting.
        import.ExcelDatei = Workbook("Falsch.xlsx", "KG", "100|Grundstück|19")
        ' "GK" names no sheet of the workbook, which has only "KG".
        import.ArbeitsblattName = "GK"
        ' Both entry points are tried with the same wrong sheet, each with a fresh Dialogs.
        For Each job As Action In New Action() {AddressOf import.StartImport, AddressOf import.StartImportKGOnly}
            user = New Dialogs
            ' The run asks about overwriting and is answered Yes, then reports the missing sheet;
            ' the splits still equal built afterwards, so that Yes removes nothing before the
            ' sheet fails.
            user.OnForm(Of frmImport)(Sub(f) Dialogs.ClickNamed(f, "btnOK")).Answer("Yes", "überschrieben").Answer("OK", "Excelobjektes").Run(job)
            Assert.Equal(built, Splits(projektID))
        Next
    End Sub
End Class
