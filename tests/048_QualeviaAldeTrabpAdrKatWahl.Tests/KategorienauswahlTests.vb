Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.AldeTra.bp_AdrKatWahl
Imports Xunit

''' <summary>The category chooser as its callers use it: clsKatTree.Show over the sample catalogue.</summary>
Public Class KategorienauswahlTests

    Private Shared Function Chooser() As clsKatTree
        ' Only the address database path is given to the chooser; the category rows checked below
        ' are read from DB_AdrVorgabe, and the address links from KAT in DB_ADRESSEN.
        Return New clsKatTree With {.IN_FulldatabaseName = Datei(DbPath.DatabaseEnum.DB_ADRESSEN)}
    End Function

    Private Shared Function Baum(f As Form) As TreeView
        ' Baum takes the first TreeView that Alle returns for the form; the tests expect the
        ' chooser to have that one tree.
        Return Alle(Of TreeView)(f)(0)
    End Function

    Private Shared Sub Klick(f As Form, button As String)
        ' Looks the button up by its item name in the first ToolStrip and clicks it in code, so no
        ' mouse or focus is needed.
        Alle(Of ToolStrip)(f)(0).Items(button).PerformClick()
    End Sub

    Private Shared Function Kinder(node As TreeNode) As String()
        ' Lists the texts of the node's direct children in tree order, so they can be compared
        ' with expected arrays.
        Return node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub Choose_gives_back_the_selected_sub_category()
        NeueDatenbanken()
        Dim k As clsKatTree = Chooser()
        Dim ok As Boolean
        ' The handlers are given in the order the windows open in this test: the chooser first,
        ' then each dialog it opens; the test requires the returned collection to be empty.
        Dim unexpected = MitAntworten(Sub() ok = k.Show(),
            Sub(f)
                ' Nodes(0) is the root; the lookups by key find the main category Handwerk, then
                ' its sub category Elektriker.
                Baum(f).SelectedNode = Baum(f).Nodes(0).Nodes("Handwerk").Nodes("Elektriker")
                Klick(f, "ToolStripButtonTakeOk")
            End Sub)

        Assert.Empty(unexpected)
        Assert.True(ok)
        Assert.Equal("Handwerk", k.Hauptkategorie)
        Assert.Equal("Elektriker", k.Unterkategorie)
        ' Choosing an existing category leaves KatTreeChanged False, unlike the test that adds
        ' categories.
        Assert.False(k.KatTreeChanged)
    End Sub

    <Fact>
    Public Sub New_main_and_sub_category_go_into_the_catalogue()
        NeueDatenbanken()
        Dim k As clsKatTree = Chooser()
        Dim unexpected = MitAntworten(Sub() k.Show(),
            Sub(f)
                ' Each New click opens one naming dialog, answered by the next handler in turn:
                ' first the main category Verband, then the sub category Innung under it, both
                ' typed into txtBezHauptKat.
                Klick(f, "ToolStripButtonNeueKategorie")
                Klick(f, "ToolStripButtonNeueUnterkategorie")
                Klick(f, "ToolStripButtonTakeOk")
            End Sub,
            Sub(neu)
                Steuerelement(Of TextBox)(neu, "txtBezHauptKat").Text = "Verband"
                Steuerelement(Of Button)(neu, "btnOk").PerformClick()
            End Sub,
            Sub(neu)
                Steuerelement(Of TextBox)(neu, "txtBezHauptKat").Text = "Innung"
                Steuerelement(Of Button)(neu, "btnOk").PerformClick()
            End Sub)

        Assert.Empty(unexpected)
        ' The new main category gets a row of its own with an empty UnterKat, so Verband has two
        ' rows: "" and "Innung".
        Assert.Equal({"", "Innung"}, Werte(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT UnterKat FROM Kategorien WHERE HauptKat='Verband'"))
        Assert.Equal("Verband", k.Hauptkategorie)
        Assert.Equal("Innung", k.Unterkategorie)
        Assert.True(k.KatTreeChanged)
    End Sub

    ''' <summary>Deleting Handwerk/Maler: only from the catalogue, or also from the address that has it.</summary>
    <Theory>
    <InlineData("btnNurKategorie", 1)>
    <InlineData("btnMitAdressbezuegen", 0)>
    Public Sub Delete_removes_the_category_and_with_links_its_address_rows(button As String, addressRows As Integer)
        NeueDatenbanken()
        Dim k As clsKatTree = Chooser()
        Dim unexpected = MitAntworten(Sub() k.Show(),
            Sub(f)
                Baum(f).SelectedNode = Baum(f).Nodes(0).Nodes("Handwerk").Nodes("Maler")
                Klick(f, "ToolStripButtonLoescheKategorie")
                ' Right after the delete click, Maler is gone from the tree and its siblings keep
                ' their order.
                Assert.Equal({"Elektriker", "Maurer"}, Kinder(Baum(f).Nodes(0).Nodes("Handwerk")))
                Klick(f, "ToolStripButtonClose")
            End Sub,
            Sub(dialog) Steuerelement(Of Button)(dialog, button).PerformClick())

        Assert.Empty(unexpected)
        ' With either answer Maler leaves the catalogue; the cases differ only in the number of
        ' KAT rows still holding it.
        Assert.Empty(Werte(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT ID FROM Kategorien WHERE UnterKat='Maler'"))
        Assert.Equal(addressRows, Zeilen(DbPath.DatabaseEnum.DB_ADRESSEN, "SELECT KAT_ID FROM KAT WHERE KAT_UnterKat='Maler'").Count)
        ' UnterKat<>'' excludes the main category's own row, leaving only the remaining sub
        ' categories.
        Assert.Equal({"Elektriker", "Maurer"}, Werte(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT UnterKat FROM Kategorien WHERE HauptKat='Handwerk' AND UnterKat<>''"))
    End Sub

    ''' <summary>A row that stands twice gives one node; a name under the next main category still gives its own.</summary>
    <Fact>
    Public Sub Tree_shows_each_sub_category_once_per_main_category()
        NeueDatenbanken()
        Dim vorgabe As String = Datei(DbPath.DatabaseEnum.DB_AdrVorgabe)
        ' The rows go into the catalogue database before the chooser opens, so the tree is built
        ' with them in place.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(vorgabe, "INSERT INTO Kategorien (HauptKat,UnterKat) VALUES ('Handwerk','Maler')")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(vorgabe, "INSERT INTO Kategorien (HauptKat,UnterKat) VALUES ('Kunde','Maurer')")
        Dim handwerk As String() = Nothing
        Dim kunde As String() = Nothing
        MitAntworten(Sub() Chooser().Show(),
            Sub(f)
                ' The child texts are captured inside the handler, while the chooser is still
                ' open.
                handwerk = Kinder(Baum(f).Nodes(0).Nodes("Handwerk"))
                kunde = Kinder(Baum(f).Nodes(0).Nodes("Kunde"))
                Klick(f, "ToolStripButtonClose")
            End Sub)

        ' The duplicated Maler shows up once under Handwerk, while the Maurer added under Kunde
        ' still gets its own node there.
        Assert.Equal({"Elektriker", "Maler", "Maurer"}, handwerk)
        Assert.Equal({"Maurer"}, kunde)
    End Sub
End Class
