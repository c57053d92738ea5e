Imports System.IO
Imports Xunit

''' <summary>
''' The Excel cost-group import reads number, description and VAT from a worksheet into a catalogue:
''' a new one, or an existing one whose details are first deleted (Yes), updated by number (No) or
''' left alone (Cancel).
''' </summary>
Public Class ExcelImportTests

    ''' <summary>
    ''' Touches TestSetup.IniFolder before any test body runs; a Nothing there fails the test when
    ''' it is constructed.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    ''' <summary>The user confirms the prefilled dialog, reading the VAT from column C.</summary>
    Private Shared Sub Confirm(f As frmExcelKGImport)
        ' With chkMWSt unchecked the VAT of each row is taken from the named column, which gives
        ' the 0, 19 and 7 seen in ASheetBecomesANewCatalogue.
        Dialogs.Named(Of CheckBox)(f, "chkMWSt").Checked = False
        Dialogs.Named(Of TextBox)(f, "txtSpaltennameMWSt").Text = "C"
        Dialogs.ClickNamed(f, "btnOK")
    End Sub

    Private Shared Function Import(name As String, file As String) As clsBPKGImport
        ' KoStufe 2 becomes the head's StrukTiefe and KoBez its Bezeichnung, unless the user
        ' cancels.
        Return New clsBPKGImport With {.ExcelDatei = file, .ArbeitsblattName = "KG", .KoName = name, .KoBez = "Import " & name, .KoStufe = 2}
    End Function

    <Fact>
    Public Sub ASheetBecomesANewCatalogue()
        ' The empty row ends the reading: "900" after it is not imported, so the catalogue gets
        ' three details.
        Dim file As String = Workbook("Katalog.xlsx", "KG", "100|Grundstück|0", "200|Herrichten|19", "210|Abbruch|7", "", "900|nach der Lücke|19")
        Dim user As New Dialogs
        user.OnForm(Of frmExcelKGImport)(AddressOf Confirm).Run(AddressOf Import("NEU1", file).StartExcelKGImport)

        Dim head As New cKoKostenGrpHead With {.Name = "NEU1"}
        head.Laden()
        ' A catalogue that this import creates has VonKunde set.
        Assert.True(head.VonKunde)
        Assert.Equal(2, head.StrukTiefe)
        Assert.Equal("Import NEU1", head.Bezeichnung)
        Assert.Equal({"100|Grundstück|0", "200|Herrichten|19", "210|Abbruch|7"}, Details("NEU1"))
    End Sub

    <Fact>
    Public Sub AnExistingCatalogueIsEmptiedUpdatedOrLeftAsTheUserAnswers()
        ' An .xls file, so the older workbook format is read too; the same file feeds all three
        ' cases.
        Dim file As String = Workbook("Katalog.xls", "KG", "100|Grundstück neu|7", "300|Bauwerk|19")

        Catalogue("ALT_JA", True, "100|Grundstück", "200|Herrichten")
        Dim user As New Dialogs
        ' Yes to both questions deletes the old details first, so 200 disappears and only the
        ' sheet's two rows remain.
        user.OnForm(Of frmExcelKGImport)(AddressOf Confirm).Answer("Yes", "überschrieben").Answer("Yes", "gelöscht") _
            .Run(AddressOf Import("ALT_JA", file).StartExcelKGImport)
        Assert.Equal({"100|Grundstück neu|7", "300|Bauwerk|19"}, Details("ALT_JA"))

        Catalogue("ALT_NEIN", True, "100|Grundstück", "200|Herrichten")
        user = New Dialogs
        ' No to gelöscht updates by number: 100 takes the sheet's text and VAT 7, 200 stays as it
        ' was and 300 is added.
        user.OnForm(Of frmExcelKGImport)(AddressOf Confirm).Answer("Yes", "überschrieben").Answer("No", "gelöscht") _
            .Run(AddressOf Import("ALT_NEIN", file).StartExcelKGImport)
        Assert.Equal({"100|Grundstück neu|7", "200|Herrichten|19", "300|Bauwerk|19"}, Details("ALT_NEIN"))

        Catalogue("ALT_ABBR", True, "100|Grundstück", "200|Herrichten")
        user = New Dialogs
        ' Cancel on gelöscht stops the import: the details and the head's Bezeichnung keep what
        ' Catalogue wrote, not "Import ALT_ABBR".
        user.OnForm(Of frmExcelKGImport)(AddressOf Confirm).Answer("Yes", "überschrieben").Answer("Cancel", "gelöscht") _
            .Run(AddressOf Import("ALT_ABBR", file).StartExcelKGImport)
        Assert.Equal({"100|Grundstück|19", "200|Herrichten|19"}, Details("ALT_ABBR"))
        Dim head As New cKoKostenGrpHead With {.Name = "ALT_ABBR"}
        head.Laden()
        Assert.Equal("Katalog ALT_ABBR", head.Bezeichnung)
    End Sub

    <Fact>
    Public Sub ASystemCatalogueIsNotOverwritten()
        ' Written with False, this catalogue makes the import answer with a "reserviert" message
        ' instead of asking to overwrite.
        Catalogue("SYS1", False, "100|Grundstück")
        Dim user As New Dialogs
        ' After OK, frmExcelKGImport opens once more and btnAbbruch ends the import with SYS1
        ' unchanged.
        user.OnForm(Of frmExcelKGImport)(AddressOf Confirm).Answer("OK", "reserviert") _
            .OnForm(Of frmExcelKGImport)(Sub(f) Dialogs.ClickNamed(f, "btnAbbruch")) _
            .Run(AddressOf Import("SYS1", Workbook("Katalog.xlsx", "KG", "100|Anders|19")).StartExcelKGImport)
        Assert.Equal({"100|Grundstück|19"}, Details("SYS1"))
    End Sub

    <Fact>
    Public Sub PickedFilesLeaveTheUsersOwnExcelOpenAndAFileThatIsNoWorkbookGivesOneMessage()
        Dim sheets As String() = Nothing
        WhileTheUsersOwnExcelRuns(
            Sub(notAWorkbook)
                Dim user As New Dialogs
                ' The non-workbook gets exactly one "Excelobjektes" message, answered OK, before
                ' btnOpenFile is clicked again for a real workbook.
                user.OnForm(Of frmExcelKGImport)(Sub(f) Dialogs.ClickNamed(f, "btnOpenFile")).OnForm(Of Form)(Sub(f) Dialogs.PickFile(f, notAWorkbook)).Answer("OK", "Excelobjektes") _
                    .OnForm(Of frmExcelKGImport)(Sub(f) Dialogs.ClickNamed(f, "btnOpenFile")).OnForm(Of Form)(Sub(f) Dialogs.PickFile(f, Workbook("Blatt.xlsx", "KG", "100|Grundstück|19"))) _
                    .OnForm(Of frmExcelKGImport)(Sub(f)
                                                     ' The combo box holds the sheet names of the last
                                                     ' picked workbook.
                                                     sheets = Dialogs.Named(Of ComboBox)(f, "cobArbeitsblatt").Items.Cast(Of String)().ToArray()
                                                     Dialogs.ClickNamed(f, "btnAbbruch")
                                                 End Sub) _
                    .Run(AddressOf New clsBPKGImport().StartExcelKGImport)
            End Sub)
        ' Only "KG": the failed pick added nothing to the list.
        Assert.Equal({"KG"}, sheets)
    End Sub
End Class
