Imports C1.Win.C1FlexGrid
Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.AldeTra.AdressManager.Components.AdrFilt
Imports Xunit

''' <summary>The filter tree in a window as the address manager hosts it, on the sample databases.</summary>
Public Class FilterTreeTests
    Implements IDisposable

    ''' <summary>
    ''' The form that holds each test's tree. It is shown in the constructor, before any tree is
    ''' added, so every tree is created inside a visible window. Disposing it in Dispose also
    ''' disposes the tree it still contains.
    ''' </summary>
    Private ReadOnly host As New Form
    Private tree As FilterTree
    ''' <summary>
    ''' Every filter the tree hands out through FilterApply, in order, across all Starte calls of
    ''' one test. Adressen reads only the last one. The multi-field test compares the last two.
    ''' </summary>
    Private ReadOnly applied As New List(Of cFilterBase)
    ''' <summary>
    ''' Records DeactivateFilter as "deactivate" and FilterApplyLangtext as "langtext:" followed by
    ''' the word, so tests can check the order and number of these events, including an empty word.
    ''' </summary>
    Private ReadOnly events As New List(Of String)

    ''' <summary>
    ''' xUnit creates a new instance for each test, so NeueDatenbanken runs before every test and
    ''' applied and events start empty.
    ''' </summary>
    Public Sub New()
        NeueDatenbanken()
        host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    ''' <summary>A new tree read from Tree_Filter, as at the program's start.</summary>
    Private Sub Starte()
        ' A test calls Starte again to read back what an earlier edit wrote to Tree_Filter.
        ' Disposing the old tree takes it out of the host, so only the new tree fills the form and
        ' is searched by Knoten.
        If tree IsNot Nothing Then tree.Dispose()
        tree = New FilterTree With {.Dock = DockStyle.Fill}
        host.Controls.Add(tree)
        ' The handlers are attached before InterfaceDB is set, so anything the tree raises once it
        ' has its database is recorded.
        AddHandler tree.FilterApply, Sub(s, e) applied.Add(e.AppliedFilter)
        AddHandler tree.DeactivateFilter, Sub(d) events.Add("deactivate")
        AddHandler tree.FilterApplyLangtext, Sub(word) events.Add("langtext:" & word)
        tree.InterfaceDB = DatabaseWrapper.Instance
    End Sub

    Private Function Knoten(name As String) As TreeNode
        ' Nodes.Find matches TreeNode.Name on every level and the first match is taken. If no node
        ' has that name, Find returns an empty array and (0) throws, which fails the test.
        Return tree.Nodes.Find(name, True)(0)
    End Function

    Private Sub Klick(node As TreeNode)
        ' Passes the tree's protected OnNodeMouseClick a left click on the node. The tests expect
        ' this to raise FilterApply with the node's filter.
        Ereignis(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
    End Sub

    ''' <summary>Right-clicks the node and chooses the entry of its context menu.</summary>
    Private Sub Menue(node As TreeNode, entry As String)
        ' The right click comes before the menu lookup, so the context menu entries belong to this
        ' node.
        Ereignis(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Right, 1, 0, 0))
        ' ctxMenu is a private field, so it is read by reflection. First throws if no entry has
        ' exactly the given text.
        Dim menu As ContextMenuStrip = DirectCast(GetType(FilterTree).GetField("ctxMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tree), ContextMenuStrip)
        Dim item As ToolStripItem = menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = entry)
        ' The menu is closed first, as choosing an entry would close it, and only then is the
        ' entry clicked.
        menu.Close()
        item.PerformClick()
    End Sub

    ''' <summary>The addresses the host lists for the filter last applied.</summary>
    Private Function Adressen() As String()
        ' Runs the SQL that the last applied filter builds for the ID column against the address
        ' database. If nothing has been applied yet, Last throws. The IDs come back as strings, in
        ' the order they are returned.
        Return Werte(DbPath.DatabaseEnum.DB_ADRESSEN, applied.Last().CreateSelectSQL({"ID"}))
    End Function

    ''' <summary>
    ''' Reads Tree_Filter rows as hashtables. The tests look up columns in upper case, for example
    ''' TAG.
    ''' </summary>
    Private Shared Function TreeFilter(sql As String) As List(Of Hashtable)
        Return Zeilen(DbPath.DatabaseEnum.DB_ADRESSEN, sql)
    End Function

    ''' <summary>Colours, categories, trades, contractors (all, per project), bidders, clients.</summary>
    <Theory>
    <InlineData("COLOR_FILTER_RED", "1")>
    <InlineData("COLOR_FILTER_ORANGE", "5")>
    <InlineData("Handwerk", "1,2,5")>
    <InlineData("Maurer", "1")>
    <InlineData("012 - Mauerarbeiten", "1")>
    <InlineData("Elektroinstallation", "2")>
    <InlineData("AU_FILTERS", "1")>
    <InlineData("2024-02", "5")>
    <InlineData("BI_FILTERS", "1,2,5")>
    <InlineData("BA_FILTERS", "4")>
    Public Sub A_click_on_a_filter_node_applies_its_filter(node As String, addresses As String)
        Starte()
        Klick(Knoten(node))

        ' Split turns "1,2,5" into {"1","2","5"}, which must equal the listed IDs element by
        ' element and in the same order.
        Assert.Equal(addresses.Split(","c), Adressen())
    End Sub

    <Fact>
    Public Sub Context_menu_applies_and_deactivates()
        Starte()
        ' Activating and then deactivating the same node. The asserts expect a single deactivate
        ' event, and the last filter applied still yields address 2.
        Menue(Knoten("COLOR_FILTER_GREEN"), "Filter aktivieren")
        Menue(Knoten("COLOR_FILTER_GREEN"), "Filter deaktivieren")

        Assert.Equal({"2"}, Adressen())
        Assert.Equal({"deactivate"}, events)
    End Sub

    ''' <summary>A search word under the root Suchwort is applied by the host; "add" hands the host an empty word; delete removes it by its key.</summary>
    <Fact>
    Public Sub Long_text_filter_apply_add_and_delete()
        ' The search word is inserted with ParentID 3 and an empty Tag before Starte, so the new
        ' tree reads it in. The last assert of this test expects it under LANGTEXT_FILTERS.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(Datei(DbPath.DatabaseEnum.DB_ADRESSEN), "INSERT INTO Tree_Filter ([ParentID],[Key],[Text],[Tag]) VALUES (3,'tFilter_Beton','Beton','')")
        Starte()
        Klick(Knoten("Beton"))
        ' F4 on a search word, whose tag is its key, shows no SQL.
        tree.SelectedNode = Knoten("Beton")
        Ereignis(tree, "OnKeyDown", New KeyEventArgs(Keys.F4))
        ' "Filter hinzufügen" on this root adds no node. It raises FilterApplyLangtext with an
        ' empty word, which is recorded as "langtext:".
        Menue(Knoten("LANGTEXT_FILTERS"), "Filter hinzufügen")
        Dim unexpected = MitAntworten(Sub() Menue(Knoten("Beton"), "Filter löschen"), Ja())

        Assert.Empty(unexpected)
        ' Only the click and the add produce events. F4 and the delete add none.
        Assert.Equal({"langtext:Beton", "langtext:"}, events)
        ' The delete removes the row by its key and also the node, without a restart.
        Assert.Empty(TreeFilter("SELECT ID FROM Tree_Filter WHERE [Key]='tFilter_Beton'"))
        Assert.Empty(Knoten("LANGTEXT_FILTERS").Nodes.Cast(Of TreeNode))
    End Sub

    <Fact>
    Public Sub Single_field_filter_add_edit_delete_stays_in_Tree_Filter()
        Starte()
        Dim unexpected = MitAntworten(Sub() Menue(Knoten("SINGLE_FIELD_FILTERS"), "Filter hinzufügen"),
            Sub(dialog)
                Steuerelement(Of ComboBox)(dialog, "cmbFeld").SelectedItem = "Ort"
                Steuerelement(Of ComboBox)(dialog, "cmbBedingung").SelectedItem = "="
                Steuerelement(Of ComboBox)(dialog, "cmbWert").Text = "München"
                Steuerelement(Of TextBox)(dialog, "txtBox_FilterName").Text = "In München"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub)
        ' The saved Tag joins three parts with semicolons: "-Filter", 10 (the value the field-node
        ' tags in the SQL theory also carry), and the condition built from the dialog.
        Assert.Equal("-Filter;10;ADR.Ort = 'München'", TreeFilter("SELECT [Tag] FROM Tree_Filter WHERE [Text]='In München'")(0)("TAG"))

        ' The restart reads the filter back from Tree_Filter, and the new node is found under the
        ' Ort node.
        Starte()
        Klick(Knoten("Ort").Nodes("In München"))
        ' In the sample data, addresses 1 and 5 are in München.
        Assert.Equal({"1", "5"}, Adressen())
        ' Editing changes only the value. The name stays, so after the next start the node is
        ' still found as "In München" and now yields address 2.
        unexpected.AddRange(MitAntworten(Sub() Menue(Knoten("Ort").Nodes("In München"), "Filter bearbeiten"),
            Sub(dialog)
                Steuerelement(Of ComboBox)(dialog, "cmbWert").Text = "Nürnberg"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub))

        Starte()
        Klick(Knoten("Ort").Nodes("In München"))
        Assert.Equal({"2"}, Adressen())
        unexpected.AddRange(MitAntworten(Sub() Menue(Knoten("Ort").Nodes("In München"), "Filter löschen"), Ja()))

        Assert.Empty(unexpected)
        ' After the delete, neither the table nor a freshly read tree has the filter.
        Assert.Empty(TreeFilter("SELECT ID FROM Tree_Filter WHERE [Text]='In München'"))
        Starte()
        Assert.Empty(tree.Nodes.Find("In München", True))
    End Sub

    <Fact>
    Public Sub Multi_field_filter_add_edit_delete_stays_in_Tree_Filter()
        Starte()
        ' Set inside the dialog callback and checked after the dialog has closed.
        Dim count As String = Nothing
        Dim unexpected = MitAntworten(Sub() Menue(Knoten("MULTI_FIELD_FILTERS"), "Filter hinzufügen"),
            Sub(dialog)
                Steuerelement(Of ListBox)(dialog, "ListBoxFelder").SelectedItem = "Ort"
                Steuerelement(Of Button)(dialog, "btn_AddRow").PerformClick()
                Dim grid As C1FlexGrid = Steuerelement(Of C1FlexGrid)(dialog, "fg")
                ' Editing is ended before the cells are written directly. Row 1 is the row that
                ' btn_AddRow added below the header.
                grid.FinishEditing()
                grid(1, "Bedingung") = "="
                grid(1, "Wert") = "München"
                ' Testen counts the addresses of the filter being built.
                Steuerelement(Of Button)(dialog, "btn_Test").PerformClick()
                count = Steuerelement(Of TextBox)(dialog, "txtBox_Test").Text
                Steuerelement(Of TextBox)(dialog, "txtBox_FilterName").Text = "Münchner"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub)
        ' Testen counted 2 addresses, the same two (1 and 5) that the saved filter lists after the
        ' restart.
        Assert.Equal("2", count)
        ' A multi-field tag leaves the middle part empty and puts each condition in parentheses
        ' padded with spaces.
        Assert.Equal("-Filter;;( ADR.Ort = 'München' )", TreeFilter("SELECT [Tag] FROM Tree_Filter WHERE [Text]='Münchner'")(0)("TAG"))
        ' Applied once before the restart, so applied holds the filter as the tree built it.
        ' Single fails if the add created more than one node with this text.
        Klick(Knoten("MULTI_FIELD_FILTERS").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Münchner"))

        Starte()
        Klick(Knoten("MULTI_FIELD_FILTERS").Nodes("Münchner"))
        Assert.Equal({"1", "5"}, Adressen())
        ' The new filter, as the tree made it and as the next start reads it back, is the same filter to the host.
        Assert.True(applied(applied.Count - 2).Equals(applied.Last()))
        unexpected.AddRange(MitAntworten(Sub() Menue(Knoten("MULTI_FIELD_FILTERS").Nodes("Münchner"), "Filter bearbeiten"),
            Sub(dialog)
                Dim grid As C1FlexGrid = Steuerelement(Of C1FlexGrid)(dialog, "fg")
                ' Only the Wert cell of row 1 changes. The field and condition stay, so the filter
                ' now yields address 2.
                grid(1, "Wert") = "Nürnberg"
                Steuerelement(Of Button)(dialog, "btn_OK").PerformClick()
            End Sub))

        Starte()
        Klick(Knoten("MULTI_FIELD_FILTERS").Nodes("Münchner"))
        Assert.Equal({"2"}, Adressen())
        unexpected.AddRange(MitAntworten(Sub() Menue(Knoten("MULTI_FIELD_FILTERS").Nodes("Münchner"), "Filter löschen"), Ja()))

        Assert.Empty(unexpected)
        Assert.Empty(TreeFilter("SELECT ID FROM Tree_Filter WHERE [Text]='Münchner'"))
    End Sub

    ''' <summary>The FROM and DISTINCT that cFilterBase builds for fields of ADR, SB and KAT, in field and multi-field filters.</summary>
    <Theory>
    <InlineData(1, "-Filter;10;SB.SB_Name LIKE 'Eva*'", "2")>
    <InlineData(1, "-Filter;10;KAT.KAT_HauptKat = 'Handwerk'", "1,2,5")>
    <InlineData(2, "-Filter;;( KAT.KAT_HauptKat = 'Handwerk' ) AND ( ADR.PLZ LIKE '8*' )", "1,5")>
    <InlineData(2, "-Filter;;( KAT.KAT_HauptKat = 'Handwerk' ) AND ( SB.SB_Name NOT LIKE 'Eva*' )", "1")>
    <InlineData(2, "-Filter;;(( ADR.Ort = 'München' ) OR ( ADR.Ort = 'Augsburg' )) AND ( ADR.Farbkennung <> 'R' )", "3,5")>
    <InlineData(1, "-Filter;10;ADR.Ort <> 'Nürnberg; Fürth'", "1,2,3,4,5")>
    Public Sub Filter_sql_joins_the_tables_of_its_fields(root As Integer, tag As String, addresses As String)
        ' root 1 stands for a field filter and 2 for a multi-field filter, and rootID is the
        ' ParentID used for the inserts. In the last data row the condition itself contains a
        ' semicolon and all five addresses are expected, so the text after the second semicolon
        ' must reach the SQL whole.
        Dim rootID As Integer = If(root = 1, 1, 2)
        Dim parent As Integer = rootID
        If root = 1 Then
            ' A field filter needs a "-Field;10" parent. Its ID is read back as MAX(ID), which
            ' presumes that the insert just made has the highest ID.
            Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(Datei(DbPath.DatabaseEnum.DB_ADRESSEN), "INSERT INTO Tree_Filter ([ParentID],[Text],[Tag]) VALUES (1,'Feld','-Field;10')")
            parent = CInt(TreeFilter("SELECT MAX(ID) AS M FROM Tree_Filter")(0)("M"))
        End If
        ' Quotes in the tag are doubled for the SQL literal, so the stored Tag is exactly the
        ' InlineData text.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(Datei(DbPath.DatabaseEnum.DB_ADRESSEN), "INSERT INTO Tree_Filter ([ParentID],[Text],[Tag]) VALUES (" & parent & ",'Probe','" & tag.Replace("'", "''") & "')")
        Starte()
        Klick(Knoten("Probe"))

        Assert.Equal(addresses.Split(","c), Adressen())
    End Sub
End Class
