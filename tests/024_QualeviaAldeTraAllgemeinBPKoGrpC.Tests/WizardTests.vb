Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The cost-group catalogue wizard as the cost planning starts it (clsBPKoGrpCrea.InKGToEdit and
''' Start): a catalogue is created, filled from another one or from Excel, edited in the grid and
''' saved, or deleted; the cost planning hears of new and deleted catalogues through bp_Post.
''' </summary>
Public Class WizardTests

    ''' <summary>The messages that reach the cost planning's receiver.</summary>
    Private ReadOnly received As New List(Of String)
    Private ReadOnly receiver As New bp_Runtime.bp_Post

    Public Sub New()
        ' Reading IniFolder runs the module's initializer, so the ini folder and databases exist
        ' before any wizard starts.
        Assert.NotNull(TestSetup.IniFolder)
        AddHandler receiver.PostReceive, AddressOf PostReceive
    End Sub

    Private Sub PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean)
        ' Only messages addressed to the cost planning are kept, as "sender:tag", for example
        ' "bpkogrpcrea:kgnew". The list lives per test instance, so each test starts empty.
        If sReceiverSubType = "kostenplanung" Then received.Add(sSenderSubType & ":" & CStr(vTag))
    End Sub

    Private Shared Function Wizard(name As String) As clsBPKoGrpCrea
        ' The tests pass an empty name to create a catalogue and an existing name to open it.
        Return New clsBPKoGrpCrea With {.InKGToEdit = name}
    End Function

    Private Shared Function Grid(f As frmMain) As C1FlexGrid
        Return Dialogs.Named(Of C1FlexGrid)(f, "C1FlexGridDetail")
    End Function

    Private Shared Function RowOf(grid As C1FlexGrid, number As String) As Integer
        ' Row 0 is the header. First throws when the number is absent, and Dialogs records that as
        ' a failed step.
        Return Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) CStr(grid(r, "DINNummer")) = number)
    End Function

    ''' <summary>The user types the text into the cell.</summary>
    Private Shared Sub Type(grid As C1FlexGrid, row As Integer, column As String, text As String)
        ' Editing goes through the grid's editor, so the grid's own checks run as they would for a
        ' user.
        Assert.True(grid.StartEditing(row, grid.Cols(column).Index))
        grid.Editor.Text = text
        Assert.True(grid.FinishEditing())
    End Sub

    Private Shared Sub Tool(f As Form, name As String)
        Dialogs.Named(Of ToolStrip)(f, "ToolStrip1").Items(name).PerformClick()
    End Sub

    ''' <summary>The details of a catalogue as "number|description|level|parent", by number.</summary>
    Private Shared Function Tree(name As String) As List(Of String)
        Dim head As New cKoKostenGrpHead With {.Name = name}
        head.Laden()
        ' Details made by Catalogue keep level 0 and no parent, while those saved by the wizard
        ' get both.
        Return head.KoKostenGrpDetailCol.Cast(Of cKoKostenGrpDetail)().Select(Function(d) d.DINNummer & "|" & d.Bezeichnung & "|" & d.Stufe & "|" & d.ParentDINNummer).ToList()
    End Function

    <Fact>
    Public Sub ANewCatalogueIsFilledFromAnotherEditedAndSaved()
        Catalogue("DIN06", False, "100|Grundstück", "110|Grundstückswert", "111|Verkehrswert", "120|Nebenkosten", "200|Herrichten")
        Dim crea As clsBPKoGrpCrea = Wizard("")
        Dim user As New Dialogs
        ' frmMain fits each of its steps, so the wizard's pages are driven one step per page. A
        ' step starts only once the previous one has returned, unless its window is the newest
        ' one.
        user.OnForm(Of frmMain)(
            Sub(f)
                ' Step 1: name, description and depth of the new catalogue.
                Dialogs.Named(Of ComboBox)(f, "cboKoGrpName").Text = "EIGEN1"
                Dialogs.Named(Of TextBox)(f, "txtKoGrpBez").Text = "Eigener Katalog"
                Dialogs.Named(Of NumericUpDown)(f, "nudKoStrukTiefe").Value = 3
                Dialogs.ClickNamed(f, "btnWeiter")
            End Sub) _
        .OnForm(Of frmMain)(
            Sub(f)
                ' Step 2: the source, of which the selection takes one group down to level 2.
                Dim source As ComboBox = Dialogs.Named(Of ComboBox)(f, "cboKoGrpQuelle")
                source.SelectedIndex = source.FindStringExact("DIN 276:2008")
                ' The selection form opens modally while this step still runs. Its step is taken
                ' because it is the newest window.
                Dialogs.ClickNamed(f, "btnErweiterteAuswahl")
            End Sub) _
        .OnForm(Of frmAuswahl)(
            Sub(f)
                Dim list As C1FlexGridClassic = Dialogs.Named(Of C1FlexGridClassic)(f, "FlexAuswahl")
                ' The list shows only level-1 groups, 100 and 200, in rows 1 and 2 under the
                ' header.
                Assert.Equal({"100", "200"}, Enumerable.Range(1, list.Rows - 1).Select(Function(r) list.TextMatrix(r, 1)))
                ' Enter in the last cell adds no row where the caller allows none.
                list.Row = list.Rows - 1
                list.Col = list.Cols - 1
                ' Enter is raised through the protected OnKeyUp because no key is really pressed.
                GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {New KeyEventArgs(Keys.Enter)})
                Assert.Equal(3, list.Rows)
                list.Row = 1
                ' With row 1 (100) selected and depth 2, groups 110 and 120 come along, but 111 on
                ' level 3 and group 200 do not.
                CType(Dialogs.Named(Of ToolStrip)(f, "ToolStrip1").Items("TSTextBoxHierarchie"), ToolStripTextBox).Text = "2"
                Tool(f, "TSBOk")
            End Sub) _
        .OnForm(Of frmMain)(
            Sub(f)
                ' The chosen group shows on the page before step 3.
                Assert.Equal("100", Dialogs.Named(Of Label)(f, "lblKGAuswahlHier1").Text)
                Dialogs.ClickNamed(f, "btnWeiter2")
            End Sub) _
        .OnForm(Of frmMain)(
            Sub(f)
                ' Step 3, the list: a new row, a changed description, a row marked for deletion.
                Dim list As C1FlexGrid = Grid(f)
                Assert.Equal({"100", "110", "120"}, Enumerable.Range(1, list.Rows.Count - 1).Select(Function(r) CStr(list(r, "DINNummer"))))
                Tool(f, "TSBZeileReinAmEnde")
                ' The appended row is row 4, after the three taken groups.
                Type(list, 4, "DINNummer", "130")
                Type(list, 4, "Bezeichnung", "Neue Gruppe")
                Type(list, RowOf(list, "110"), "Bezeichnung", "Wert des Grundstücks")
                ' A number that stands already is refused, and the cell keeps its own.
                Type(list, 3, "DINNummer", "110")
                ' The refusal also shows the "Nummer schon vorhanden" box. The Answer step queued
                ' after this one clicks it while this step waits on it.
                Assert.Equal("120", CStr(list(3, "DINNummer")))
                list.Rows(RowOf(list, "120")).Selected = True
                list.ContextMenuStrip.Items("MarkForDeleteToolStripMenuItem").PerformClick()
                ' Marking only colours the row; 120 disappears once the catalogue is finished.
                Assert.Equal(Drawing.Color.Red, list.GetCellStyle(RowOf(list, "120"), 0).BackColor)
                ' The tree, with the catalogue as its root.
                Tool(f, "TSBAnsichtBaumListe")
                ' In tree view row 1 is the catalogue itself.
                Assert.Equal("EIGEN1", CStr(list(1, "DINNummer")))
                ' 130 sits on level 2 below 100, which is level 1 under the root.
                Assert.Equal(2, list.Rows(RowOf(list, "130")).Node.Level)
                Type(list, RowOf(list, "100"), "Bezeichnung", "Grundstück eigen")
                Tool(f, "TSBLegende")
                ' The legend opens without blocking the step, and it is still open when the step
                ' goes on.
                Assert.Single(Application.OpenForms.OfType(Of frmLegende)())
                Dialogs.ClickNamed(f, "btnFertigstellen")
            End Sub) _
        .Answer("OK", "Nummer schon vorhanden") _
        .Run(AddressOf crea.Start)

        ' 111 was never taken and 120 was marked, so three groups remain. The top-level group has
        ' an empty parent.
        Assert.Equal({"100|Grundstück eigen|1|", "110|Wert des Grundstücks|2|100", "130|Neue Gruppe|2|100"}, Tree("EIGEN1"))
        Assert.Equal(1, crea.OutAnzCreatedKGs)
        Assert.Equal("EIGEN1", crea.OutNewCreatedKGsSepBySemikolon)
        Assert.Equal({"bpkogrpcrea:kgnew"}, received)
        ' The legend and any other window still open are closed so later tests start without them.
        Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Close())
    End Sub

    <Fact>
    Public Sub ACatalogueIsDeletedUnlessAnEstimateUsesIt()
        Catalogue("BELEGT", True, "100|Grundstück")
        ' The estimate refers to the catalogue by name through NachLBoderDIN.
        Dim estimate As New cBaseBKBNet With {.Bezeichnung = "Schätzung Rathaus", .NachLBoderDIN = "BELEGT", .Erstellungsdatum = Now}
        estimate.Speichern()
        Dim user As New Dialogs
        user.OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnLoeschen")) _
            .Answer("OK", "Schätzung Rathaus") _
            .OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnCancel")) _
            .Run(AddressOf Wizard("BELEGT").Start)
        ' The refused deletion leaves the catalogue as Catalogue made it, with level 0.
        Assert.Equal({"100|Grundstück|0|"}, Tree("BELEGT"))
        Assert.Contains("Löschen NICHT möglich", user.Messages.Single())

        Catalogue("WEG1", True, "100|Grundstück", "200|Herrichten")
        Dim weg As New cKoKostenGrpHead With {.Name = "WEG1"}
        ' Loading first keeps the ID and database name needed to check the details after deletion.
        weg.Laden()
        user = New Dialogs
        user.OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnLoeschen")) _
            .Answer("Yes", "WEG1") _
            .Answer("OK", "wurde gelöscht") _
            .Run(AddressOf Wizard("WEG1").Start)
        Assert.Equal(0, New cKoKostenGrpHead With {.Name = "WEG1"}.Exist())
        Assert.Empty(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(weg.FullDatabaseName, "SELECT * FROM KostenGrpDetail WHERE HeadID = " & weg.ID))
        ' One message only, so the refused deletion posted nothing.
        Assert.Equal({"bpkogrpcrea:kgdeleted"}, received)
    End Sub

    <Fact>
    Public Sub TheExcelButtonsFillTheCatalogue()
        Dim file As String = Workbook("Katalog.xlsx", "KG", "100|Grundstück|19", "200|Herrichten|7")
        ' The same filling is reused: each OnForm(fill) step takes it once for the import form.
        Dim fill As Action(Of Qualevia.AldeTra.BPKGImport.frmExcelKGImport) =
            Sub(f)
                Dialogs.Named(Of TextBox)(f, "txtQuellExcelDatei").Text = file
                Dialogs.Named(Of ComboBox)(f, "cobArbeitsblatt").Text = "KG"
                Dialogs.ClickNamed(f, "btnOK")
            End Sub

        ' Step 1 of an existing catalogue: its details are replaced.
        Catalogue("XL1", True, "900|Alt")
        Dim user As New Dialogs
        ' From step 1 of an existing catalogue the import asks twice, to overwrite and to delete
        ' the old details.
        user.OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnExcel1")) _
            .OnForm(fill).Answer("Yes", "überschrieben").Answer("Yes", "gelöscht") _
            .OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnCancel")) _
            .Run(AddressOf Wizard("XL1").Start)
        ' 900 is gone. Both details hold VAT 19, although the workbook gave 7 for 200.
        Assert.Equal({"100|Grundstück|19", "200|Herrichten|19"}, Details("XL1"))

        ' Step 2 of a new catalogue: the imported details are shown for editing and saved.
        Dim crea As clsBPKoGrpCrea = Wizard("")
        user = New Dialogs
        user.OnForm(Of frmMain)(
            Sub(f)
                Dialogs.Named(Of ComboBox)(f, "cboKoGrpName").Text = "XL2"
                Dialogs.Named(Of TextBox)(f, "txtKoGrpBez").Text = "Aus Excel"
                Dialogs.ClickNamed(f, "btnWeiter")
            End Sub) _
            .OnForm(Of frmMain)(Sub(f) Dialogs.ClickNamed(f, "btnExcel")) _
            .OnForm(fill).Answer("Yes", "überschrieben") _
            .OnForm(Of frmMain)(
                Sub(f)
                    Dim list As C1FlexGrid = Grid(f)
                    Assert.Equal({"100", "200"}, Enumerable.Range(1, list.Rows.Count - 1).Select(Function(r) CStr(list(r, "DINNummer"))))
                    Dialogs.ClickNamed(f, "btnFertigstellen")
                End Sub) _
            .Run(AddressOf crea.Start)
        ' Both imported groups are saved on level 1 with no parent.
        Assert.Equal({"100|Grundstück|1|", "200|Herrichten|1|"}, Tree("XL2"))
        Assert.Equal("XL2", crea.OutNewCreatedKGsSepBySemikolon)
    End Sub
End Class
