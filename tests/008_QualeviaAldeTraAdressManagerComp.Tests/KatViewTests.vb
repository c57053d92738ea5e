Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.AldeTra.AdressManager.Components.KatView
Imports Xunit

''' <summary>The category view of one address, in a window as the address manager hosts it, on the sample databases.</summary>
Public Class KatViewTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new form and view; the constructor shows the form and Dispose closes it
    ''' after the test.
    ''' </summary>
    Private ReadOnly host As New Form
    Private ReadOnly view As New Qualevia.AldeTra.AdressManager.Components.KatView.KatView With {.Dock = DockStyle.Fill}

    Public Sub New()
        ' The tests rely on these rows: address 1 with Handwerk/Maurer and LB/012 - Mauerarbeiten,
        ' address 2 with Handwerk/Elektriker and address 3 with Planer.
        NeueDatenbanken()
        host.Controls.Add(view)
        host.Show()
        ' The view is connected to the database only after it is shown; each test then sets
        ' AddressID, which fills the tree.
        view.InterfaceDB = DatabaseWrapper.Instance
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    Private ReadOnly Property Tree As KatTree
        Get
            Return view.KatTree
        End Get
    End Property

    ''' <summary>
    ''' The walk starts at the tree's top node and looks children up by key, so a node's Name must
    ''' be its category text. With no path, the top node itself is returned. For a missing name the
    ''' lookup returns Nothing, and the next step throws.
    ''' </summary>
    Private Function Knoten(ParamArray path() As String) As TreeNode
        Dim node As TreeNode = Tree.Nodes(0)
        For Each name As String In path
            node = node.Nodes(name)
        Next
        Return node
    End Function

    ''' <summary>
    ''' The categories are read straight from the KAT table as "main/sub" and sorted, so the order
    ''' in which they were saved does not matter. A main category on its own has an empty sub
    ''' category, which gives, for example, "Büro/".
    ''' </summary>
    Private Shared Function Kategorien(adresse As Integer) As String()
        Return Zeilen(DbPath.DatabaseEnum.DB_ADRESSEN, "SELECT KAT_HauptKat, KAT_UnterKat FROM KAT WHERE KAT_AdrID=" & adresse).
            Select(Function(r) r("KAT_HAUPTKAT").ToString() & "/" & r("KAT_UNTERKAT").ToString()).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>Types the name into the label editor of the node being edited and ends the edit, as Enter does.</summary>
    Private Sub Benenne(name As String)
        ' The editor is the non-public edit_text_box field of TreeView; if that field is absent,
        ' GetField returns Nothing and GetValue throws.
        Dim editor As TextBox = DirectCast(GetType(TreeView).GetField("edit_text_box", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Tree), TextBox)
        editor.Text = name
        ' EndEdit(False) keeps the typed name, and the view saves the category from it.
        Tree.SelectedNode.EndEdit(False)
    End Sub

    <Fact>
    Public Sub New_main_and_sub_category_are_saved_for_the_address_and_the_catalogue()
        view.AddressID = 3
        Dim saved As New List(Of String)
        AddHandler view.SavedNewCategory, Sub(h, u) saved.Add(h & "/" & u)

        ' The menu handlers are called directly with Nothing as both arguments, so no menu has to
        ' be open; the new node is then in label edit for Benenne.
        Tree.MenuItem_NewHauptKAT_Click(Nothing, Nothing)
        Benenne("Büro")
        ' The chosen main node becomes the parent of the new sub category.
        Tree.SelectedNode = Knoten("Büro")
        Tree.MenuItem_NewUnterKAT_Click(Nothing, Nothing)
        Benenne("Statik")

        ' The main category is saved alone with an empty sub, then the pair.
        Assert.Equal({"Büro/", "Büro/Statik"}, saved)
        Assert.Equal({"Büro/", "Büro/Statik", "Planer/"}, Kategorien(3))
        ' The shared catalogue gets a row for the main category with an empty sub as well as the
        ' Statik row.
        Assert.Equal({"", "Statik"}, Werte(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT UnterKat FROM Kategorien WHERE HauptKat='Büro'"))
        Assert.NotNull(Knoten("Büro", "Statik"))
        ' Removing the one sub category leaves the main category's own row, once.
        Tree.SelectedNode = Knoten("Büro", "Statik")
        Tree.MenuItem_RemoveKAT_Click(Nothing, Nothing)
        Assert.Equal({"Büro/", "Planer/"}, Kategorien(3))
    End Sub

    <Fact>
    Public Sub A_name_the_address_already_has_is_refused()
        view.AddressID = 1
        Tree.MenuItem_NewHauptKAT_Click(Nothing, Nothing)
        ' Handwerk is already one of address 1's main categories, so the name is refused with the
        ' one message returned here.
        Dim messages = MitAntworten(Sub() Benenne("Handwerk"))
        ' The edit is cancelled afterwards, and the address's categories stay as before.
        Tree.SelectedNode.EndEdit(True)

        Assert.Equal({"Kategorie bereits zugeordnet!"}, messages)
        Assert.Equal({"Handwerk/Maurer", "LB/012 - Mauerarbeiten"}, Kategorien(1))
    End Sub

    <Fact>
    Public Sub Assign_existing_main_and_sub_category_from_the_catalogue()
        view.AddressID = 3
        ' Message-box texts collect in unexpected and must stay empty; the dialog is filled with a
        ' name from the catalogue and confirmed.
        Dim unexpected = MitAntworten(Sub() Tree.MenuItem_AssignHauptKAT_Click(Nothing, Nothing),
            Sub(dialog)
                Steuerelement(Of TextBox)(dialog, "txtBox_Bez").Text = "Handwerk"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub)
        Tree.SelectedNode = Knoten("Handwerk")
        unexpected.AddRange(MitAntworten(Sub() Tree.MenuItem_AssignUnterKAT_Click(Nothing, Nothing),
            Sub(dialog)
                Steuerelement(Of TextBox)(dialog, "txtBox_Bez").Text = "Maler"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub))

        Assert.Empty(unexpected)
        ' Assigning the sub category also gives address 3 the main category's own row.
        Assert.Equal({"Handwerk/", "Handwerk/Maler", "Planer/"}, Kategorien(3))
        Assert.NotNull(Knoten("Handwerk", "Maler"))
    End Sub

    ''' <summary>The LB list of LBINHALT: the chosen performance area becomes a sub category of LB.</summary>
    <Fact>
    Public Sub Assign_LB_category_from_the_LB_list()
        view.AddressID = 2
        Dim unexpected = MitAntworten(Sub() Tree.MenuItem_AssignLB_Click(Nothing, Nothing),
            Sub(dialog)
                ' Page 1 of the dialog holds the LB fields; the number and the text join as "034 -
                ' Maler- und Lackierarbeiten".
                Steuerelement(Of TabControl)(dialog, "TabControl1").SelectedIndex = 1
                Steuerelement(Of TextBox)(dialog, "txtBox_LB_Nr").Text = "034"
                Steuerelement(Of TextBox)(dialog, "txtBox_Bez").Text = "Maler- und Lackierarbeiten"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub)

        Assert.Empty(unexpected)
        Assert.Equal({"Handwerk/Elektriker", "LB/034 - Maler- und Lackierarbeiten"}, Kategorien(2))
        Assert.NotNull(Knoten("LB", "034 - Maler- und Lackierarbeiten"))
        ' The catalogue keeps the 012 it had and gains 034.
        Assert.Equal({"012 - Mauerarbeiten", "034 - Maler- und Lackierarbeiten"}, Werte(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT UnterKat FROM Kategorien WHERE HauptKat='LB'"))
    End Sub

    <Fact>
    Public Sub Remove_the_last_sub_category_keeps_its_main_category()
        view.AddressID = 1
        Tree.SelectedNode = Knoten("Handwerk", "Maurer")
        Tree.MenuItem_RemoveKAT_Click(Nothing, Nothing)

        Assert.Equal({"Handwerk/", "LB/012 - Mauerarbeiten"}, Kategorien(1))
        ' The main node stays in the tree without children.
        Assert.Empty(Knoten("Handwerk").Nodes.Cast(Of TreeNode))
    End Sub

    ''' <summary>Planer is used by address 3 alone: removing it asks whether the catalogue entry goes too.</summary>
    <Theory>
    <InlineData(True, 0)>
    <InlineData(False, 2)>
    Public Sub Remove_a_main_category_used_by_no_other_address_asks_about_the_catalogue(yes As Boolean, catalogueRows As Integer)
        view.AddressID = 3
        Tree.SelectedNode = Knoten("Planer")
        ' Ja or Nein answers whether the catalogue entry is removed too. Either way address 3
        ' loses Planer; with Ja no catalogue rows for Planer remain, and with Nein its 2 rows
        ' stay.
        Dim unexpected = MitAntworten(Sub() Tree.MenuItem_RemoveKAT_Click(Nothing, Nothing), If(yes, Ja(), Nein()))

        Assert.Empty(unexpected)
        Assert.Empty(Kategorien(3))
        Assert.Equal(catalogueRows, Zeilen(DbPath.DatabaseEnum.DB_AdrVorgabe, "SELECT ID FROM Kategorien WHERE HauptKat='Planer'").Count)
    End Sub

    <Fact>
    Public Sub Remove_all_categories_of_the_address()
        view.AddressID = 1
        ' Ja confirms the removal of all of address 1's categories.
        Dim unexpected = MitAntworten(Sub() Tree.MenuItem_ROOT_RemoveKAT_Click(Nothing, Nothing), Ja())

        Assert.Empty(unexpected)
        Assert.Empty(Kategorien(1))
        ' Address 2's categories are untouched, so only address 1's rows were removed.
        Assert.Equal({"Handwerk/Elektriker"}, Kategorien(2))
        Assert.Empty(Tree.Nodes(0).Nodes.Cast(Of TreeNode))
    End Sub
End Class
