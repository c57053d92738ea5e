' Shows address filters as a tree control and reports the user's choice to the host through
' events. Setting InterfaceDB builds the tree: BuildTree puts the custom filters from the database
' first (from CreateCustomFiltersTreeNode), then fixed colour, category, AS and project groups,
' and each node carries its filter object or key in Tag. Left clicks and the context menu read
' that Tag and raise FilterApply, FilterApplyLangtext or DeactivateFilter. Right clicks first
' classify the node by its own Name and its parents' Names through IdentifyTreeNode, which picks
' both the menu and the delete branch. The add, edit and delete handlers change the tree and the
' filter table together, using the root IDs and the field-to-ID map cached during the last build.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports Qualevia.AldeTra.AdressManager.Common
Public Class FilterTree
    Inherits TreeView
    ''' <summary>
    ''' Raised with the filter object of an applied node; project nodes are first turned into an
    ''' AuftragnehmerFilter, see OnFilterApply.
    ''' </summary>
    Public Event FilterApply As EventHandler(Of FilterEventArgs)
    ''' <summary>
    ''' Raised for nodes whose string Tag marks a Langtext filter, with the node's display text as
    ''' search word, or with an empty word from the add menu item.
    ''' </summary>
    Public Event FilterApplyLangtext(ByVal SuchWort As String)
    ''' <summary>
    ''' Always raised with an empty string; the argument carries no data.
    ''' </summary>
    Public Event DeactivateFilter(ByVal sDum As String)

    ''' <summary>
    ''' One menu serves every node type: each Create_*_ContextMenu clears it and refills it from
    ''' menuItems before it is shown.
    ''' </summary>
    Private ctxMenu As ContextMenuStrip
    ''' <summary>
    ''' Menu items are built once by CreateMenuItems and keyed by name, so the same instances move
    ''' between menu layouts instead of being created again.
    ''' </summary>
    Private menuItems As Dictionary(Of String, ToolStripItem)
    ''' <summary>
    ''' Maps the upper-cased field name to the database ID of each field group entry directly under
    ''' the "Quick" root. The add and edit handlers read it to set ParentID, and add to it when they
    ''' insert a new group entry. It is rebuilt by every CreateCustomFiltersTreeNode.
    ''' </summary>
    Private dict_SFF_Parent_Nodes As Dictionary(Of String, Integer)
    ''' <summary>
    ''' IDs of the entries whose Key is "Quick", "Special" and "Suchwort", looked up on each build.
    ''' The build uses them to decide which nodes go into each group, and new entries get one of
    ''' them as ParentID.
    ''' </summary>
    Private iSFF_ROOT_ID As Integer
    Private iMFF_ROOT_ID As Integer
    Private iLFF_ROOT_ID As Integer
    ''' <summary>
    ''' Node kinds returned by IdentifyTreeNode; they choose the context menu on right click and the
    ''' branch taken by DeleteFilterNodes.
    ''' </summary>
    Private Enum NodeTypeEnum
        UNKNOWN = 0
        SFF_ROOT_NODE = 1
        SFF_PARENT_NODE = 2
        SFF_FILTER_NODE = 3
        MFF_ROOT_NODE = 4
        MFF_FILTER_NODE = 5
        FIX_FILTER_NODE = 6
        LT_FILTER_NODE = 7
        LT_PARENT_NODE = 8
    End Enum

    ''' <summary>
    ''' Setting a database fills the control: a non-null value rebuilds the whole tree from its
    ''' filter entries, and Nothing empties it. The constructor adds no nodes, so the tree stays
    ''' empty until this property is set.
    ''' </summary>
    Public Property InterfaceDB As Common.IDatabase
        Get
            Return cDbLogic.dbLogic.InterfaceDB
        End Get
        Set(value As Common.IDatabase)
            cDbLogic.dbLogic.InterfaceDB = value
            If value IsNot Nothing Then
                BuildTree(cDbLogic.dbLogic.DbGetFilterEntries)
            Else
                Me.Nodes.Clear()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets only colour and images. The keys added to the ImageList must match the ImageKey strings
    ''' used by the node builders below.
    ''' </summary>
    Public Sub New()
        Me.BeginUpdate()
        Me.BackColor = System.Drawing.Color.FromArgb(164, 195, 235)

        ctxMenu = New ContextMenuStrip
        menuItems = CreateMenuItems()

        Me.dict_SFF_Parent_Nodes = New Dictionary(Of String, Integer)

        ' Create ImageList and add images
        Me.ImageList = New ImageList
        Me.ImageList.TransparentColor = Color.Magenta
        Me.ImageList.Images.Add("FILTER", My.Resources.FILTER)
        Me.ImageList.Images.Add("COLORS", My.Resources.COLORS)
        Me.ImageList.Images.Add("FIELD", My.Resources.FIELD)
        Me.ImageList.Images.Add("YELLOW_BOOK", My.Resources.YELLOW_BOOK)
        Me.ImageList.Images.Add("BLUE_BOOK", My.Resources.BLUE_BOOK)
        Me.ImageList.Images.Add("BROWN_BOOK", My.Resources.BROWN_BOOK)
        Me.ImageList.Images.Add("RED", Common.ColorBitmap.Red)
        Me.ImageList.Images.Add("GREEN", Common.ColorBitmap.Green)
        Me.ImageList.Images.Add("BLUE", Common.ColorBitmap.Blue)
        Me.ImageList.Images.Add("YELLOW", Common.ColorBitmap.Yellow)
        Me.ImageList.Images.Add("ORANGE", Common.ColorBitmap.Orange)
        Me.ImageList.Images.Add("KAT_FILTERS", My.Resources.FilterGrau)
        Me.ImageList.Images.Add("HauptKategorie", My.Resources.BlitzOrange)
        Me.ImageList.Images.Add("UnterKategorie", My.Resources.Blitz)

        ' Keeps the selected node highlighted when focus leaves the tree, so the node the menu
        ' acts on stays visible.
        Me.HideSelection = False
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds every node in one pass inside BeginUpdate/EndUpdate: custom filters first, then
    ''' GENERAL_FILTERS holding the colour, category and AS groups. Each stopwatch pair only logs
    ''' how long a step took. Any previous expansion state is lost.
    ''' </summary>
    Private Sub BuildTree(ByVal dbEntries As IList(Of cDbFilterEntry))
        modDebugProg.StartStopWatch3()
        Me.BeginUpdate()
        Me.Nodes.Clear()
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  Me.Nodes.Clear(): " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        Me.Nodes.Add(CreateCustomFiltersTreeNode(dbEntries))
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  Me.Nodes.Add aus der Liste: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        ' The key GENERAL_FILTERS is what AS_Adressen_Filter_Update and KAT_Filter_Update search
        ' for when they replace one of its child groups.
        Dim GFnode As TreeNode = Me.Nodes.Add("GENERAL_FILTERS", Trt("Allgemeine Filter"), "FILTER", "FILTER")
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  General Filter nur Hauptknoten ADD: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        Dim CFnode As TreeNode = GFnode.Nodes.Add("COLOR_FILTERS", Trt("Filter nach Farbmarkierung"), "COLORS", "COLORS")
        ' Each colour node carries a cColorFilter in Tag, so a left click applies it through
        ' OnFilterApply.
        CFnode.Nodes.Add("COLOR_FILTER_RED", Trt("Rot"), "RED", "RED").Tag = New cColorFilter("COLOR_FILTER_RED", cColorFilter.ColorFilterEnum.RED)
        CFnode.Nodes.Add("COLOR_FILTER_GREEN", Trt("Grün"), "GREEN", "GREEN").Tag = New cColorFilter("COLOR_FILTER_GREEN", cColorFilter.ColorFilterEnum.GREEN)
        CFnode.Nodes.Add("COLOR_FILTER_BLUE", Trt("Blau"), "BLUE", "BLUE").Tag = New cColorFilter("COLOR_FILTER_BLUE", cColorFilter.ColorFilterEnum.BLUE)
        CFnode.Nodes.Add("COLOR_FILTER_YELLOW", Trt("Gelb"), "YELLOW", "YELLOW").Tag = New cColorFilter("COLOR_FILTER_YELLOW", cColorFilter.ColorFilterEnum.YELLOW)
        CFnode.Nodes.Add("COLOR_FILTER_ORANGE", Trt("Orange"), "ORANGE", "ORANGE").Tag = New cColorFilter("COLOR_FILTER_ORANGE", cColorFilter.ColorFilterEnum.ORANGE)
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  Color Filters ADD: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        GFnode.Nodes.Add(CreateKatFiltersTreeNode(cDbLogic.dbLogic.GetKategorien))
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  Kategorien Filter alle Unterknoten ADD: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        GFnode.Nodes.Add(Create_AS_FiltersTreeNode(cDbLogic.dbLogic.GetAS_GewerkNamen))
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  AS Filters ADD: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        modDebugProg.StartStopWatch3()
        ' Everything is expanded, then the AU_FILTERS node (one child per project) is collapsed
        ' again. Find searches the whole tree, and indexing its result needs that node to exist.
        Me.ExpandAll()
        Me.Nodes.Find("AU_FILTERS", True)(0).Collapse()
        modDebugProg.ProgDebugOut("__________________Sub BuildTree ->  Expand all und Collapse: " & modDebugProg.GetStringOfDuration(modDebugProg.EndStopWatch3, "msec"), False)
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds the CUSTOM_FILTERS subtree from the flat entry list in two passes: first one node per
    ''' entry keyed by ID, then each node linked under the node of its ParentID. The children of the
    ''' three root entries are then moved into the SINGLE_FIELD_FILTERS, MULTI_FIELD_FILTERS and
    ''' LANGTEXT_FILTERS group nodes, each sorted by text. Also refreshes the root IDs and
    ''' dict_SFF_Parent_Nodes, which the add and edit handlers depend on.
    ''' </summary>
    Private Function CreateCustomFiltersTreeNode(ByVal dbEntries As IList(Of cDbFilterEntry)) As TreeNode
        Me.dict_SFF_Parent_Nodes = New Dictionary(Of String, Integer)
        Me.iSFF_ROOT_ID = dbEntries.Where(Function(x) x.Key = "Quick").FirstOrDefault.ID
        Me.iMFF_ROOT_ID = dbEntries.Where(Function(x) x.Key = "Special").FirstOrDefault.ID
        Me.iLFF_ROOT_ID = dbEntries.Where(Function(x) x.Key = "Suchwort").FirstOrDefault.ID

        'CustomNode:
        Dim CustomNode As New TreeNode(Trt("Benutzerdefinierte Filter"))
        CustomNode.Name = "CUSTOM_FILTERS"

        Dim fieldNode As TreeNode
        ' Maps entry ID to its node. Key 0 is a placeholder parent for entries whose ParentID is
        ' 0, so root entries are also linked in the second pass.
        Dim nodeDict As New Dictionary(Of Integer, TreeNode)
        nodeDict.Add(0, New TreeNode("ROOT"))
        For Each entry As cDbFilterEntry In dbEntries
            Try
                fieldNode = New TreeNode(entry.Text)
                fieldNode.Name = entry.Text
                ' Direct children of the "Quick" root are field group entries: they get no Tag,
                ' and their upper-cased text is cached. Two groups whose text differs only in case
                ' throw on Add; the Catch absorbs this, and that entry's node is then not stored
                ' in nodeDict.
                If entry.ParentID = Me.iSFF_ROOT_ID Then
                    Me.dict_SFF_Parent_Nodes.Add(entry.Text.ToUpper, entry.ID)
                ElseIf entry.ParentID = Me.iLFF_ROOT_ID Then 'Langtext Filter muss ein String als Parameter übergeben werden.
                    ' Children of the "Suchwort" root keep their Key string as Tag; the click and
                    ' delete handlers recognise these string tags by their content.
                    fieldNode.Tag = entry.Key.ToString
                Else
                    ' All other entries get a filter object built from the entry.
                    fieldNode.Tag = cFeldFilterBase.TryCreateFilter(entry)
                End If
                nodeDict.Add(entry.ID, fieldNode)
            Catch ex As Exception
                ' A failing entry is skipped; execution stops here only in the design environment.
                If IsDesignNET() Then Stop
            End Try
        Next
        ' Second pass: an entry whose ParentID has no node, or whose own node was skipped, raises
        ' KeyNotFoundException and stays unlinked.
        For Each entry As cDbFilterEntry In dbEntries
            Try
                nodeDict(entry.ParentID).Nodes.Add(nodeDict(entry.ID))
            Catch ex As Exception
            End Try
        Next

        'SFFnode:
        fieldNode = New TreeNode(Trt("Filter nach Feld"))
        fieldNode.Name = "SINGLE_FIELD_FILTERS"
        fieldNode.ImageKey = "YELLOW_BOOK"
        fieldNode.SelectedImageKey = "YELLOW_BOOK"
        ' Only field groups holding at least one filter are shown. An empty group entry stays out
        ' of the tree but remains in dict_SFF_Parent_Nodes.
        For Each node As TreeNode In nodeDict(Me.iSFF_ROOT_ID).Nodes
            If node.Nodes.Count > 0 Then
                Try
                    fieldNode.Nodes.Add(node)
                    node.ImageKey = "FIELD"
                    node.SelectedImageKey = "FIELD"
                Catch ex As Exception
                End Try
            End If
        Next
        ' SortNodes recurses, so the filters inside each field group are sorted too.
        Me.SortNodes(fieldNode)
        CustomNode.Nodes.Add(fieldNode)

        'MFFnode:
        fieldNode = New TreeNode(Trt("Erweiterte Filter"))
        fieldNode.Name = "MULTI_FIELD_FILTERS"
        fieldNode.ImageKey = "BLUE_BOOK"
        fieldNode.SelectedImageKey = "BLUE_BOOK"
        For Each node As TreeNode In nodeDict(Me.iMFF_ROOT_ID).Nodes
            fieldNode.Nodes.Add(node)
        Next
        Me.SortNodes(fieldNode)
        CustomNode.Nodes.Add(fieldNode)

        'LFFnode:
        fieldNode = New TreeNode(Trt("Filtern im Langtext"))
        fieldNode.Name = "LANGTEXT_FILTERS"
        fieldNode.ImageKey = "YELLOW_BOOK"
        fieldNode.SelectedImageKey = "YELLOW_BOOK"
        For Each node As TreeNode In nodeDict(Me.iLFF_ROOT_ID).Nodes
            fieldNode.Nodes.Add(node)
        Next
        Me.SortNodes(fieldNode)
        CustomNode.Nodes.Add(fieldNode)

        Return CustomNode
    End Function

    ''' <summary>
    ''' Builds KAT_FILTERS with a "Kategorien" branch grouped by main category and a "Projekt"
    ''' branch holding the contractor, bidder and client nodes. Example: rows (A, x), (A, y), (B,
    ''' empty) give node A with children x and y, and node B with none. The Tags of A and B filter
    ''' on the main category alone; the Tag of x filters on A plus x.
    ''' </summary>
    Private Function CreateKatFiltersTreeNode(ByVal KatList As IList(Of cKAT)) As TreeNode
        Dim dict As New Dictionary(Of String, TreeNode)
        Dim tnParent As TreeNode
        Dim tnEntry As TreeNode
        Dim tnKategorien As TreeNode

        tnParent = New TreeNode(Trt("Filter nach Kategorien"))
        tnParent.Name = "KAT_FILTERS"
        tnParent.ImageKey = "KAT_FILTERS"
        tnParent.SelectedImageKey = "KAT_FILTERS"

        tnKategorien = tnParent.Nodes.Add("Kategorien", Trt("Kategorien"), "HauptKategorie", "HauptKategorie")

        StartStopWatch4()
        For Each kat As cKAT In KatList
            ' dict gives each main category exactly one node, however many rows share it, so the
            ' rows need not be ordered.
            If dict.ContainsKey(kat.HauptKategorie) Then
                tnEntry = dict(kat.HauptKategorie)
            Else
                tnEntry = tnKategorien.Nodes.Add(kat.HauptKategorie, kat.HauptKategorie, "HauptKategorie", "HauptKategorie")
                tnEntry.Tag = New KatFilter(kat.HauptKategorie)
                dict.Add(kat.HauptKategorie, tnEntry)
            End If
            ' A row with an empty subcategory only contributes its main category node.
            If Not String.IsNullOrEmpty(kat.UnterKategorie) Then
                tnEntry = tnEntry.Nodes.Add(kat.UnterKategorie, kat.UnterKategorie, "UnterKategorie", "UnterKategorie")
                tnEntry.Tag = New KatFilter(kat.HauptKategorie, kat.UnterKategorie)
            End If
        Next
        ProgDebugOut("_____________________AdrFilt FiterTree Function CreateKatFiltersTreeNode -> TreeNode schreiben: " & GetStringOfDuration(EndStopWatch4, "msec"), False)

        tnKategorien = tnParent.Nodes.Add("Projekt", Trt("Projekt"), "HauptKategorie", "HauptKategorie")
        StartStopWatch4()
        tnKategorien.Nodes.Add(Create_AuftragnehmerTreeNode(cDbLogic.dbLogic.GetAuftragnehmer))
        tnKategorien.Nodes.Add(Create_BieterTreeNode)
        tnKategorien.Nodes.Add(Create_BauherrTreeNode)
        ProgDebugOut("_____________________AdrFilt FiterTree Function CreateKatFiltersTreeNode -> alle Bauherren,Bieter,AN installieren: " & GetStringOfDuration(EndStopWatch4, "msec"), False)
        Return tnParent
    End Function

    ''' <summary>
    ''' One node per non-empty AS_GewerkName, keyed and labelled with the name and tagged with an
    ''' ASadrFilter. Names are not de-duplicated, so a repeated name yields a second node.
    ''' </summary>
    Private Function Create_AS_FiltersTreeNode(ByVal AS_ADRList As IList(Of cAS_ADR)) As TreeNode
        Dim dict As New Dictionary(Of String, TreeNode)
        Dim tn As TreeNode

        tn = New TreeNode(Trt("Filter") & " " & Trt("nach") & " AS-Adressen")
        tn.Name = "AS_FILTERS"
        tn.ImageKey = "KAT_FILTERS"
        tn.SelectedImageKey = "KAT_FILTERS"

        For Each AS_Adr As cAS_ADR In AS_ADRList
            If Not String.IsNullOrEmpty(AS_Adr.AS_GewerkName) Then
                tn.Nodes.Add(AS_Adr.AS_GewerkName, AS_Adr.AS_GewerkName, "UnterKategorie", "UnterKategorie").Tag = New ASadrFilter(AS_Adr.AS_GewerkName)
            End If
        Next
        Return tn
    End Function

    ''' <summary>
    ''' The root node's Tag selects addresses from LVAdr with a VergabeDatum above 0, or whose
    ''' ProjAdr type matches the translated "Auftrag" label followed by a colon. Each project child
    ''' selects the ProjAdr addresses of its project that have an LVID above 0. These SQL tags
    ''' become address IDs only when applied, in OnFilterApply.
    ''' </summary>
    Private Function Create_AuftragnehmerTreeNode(ByVal NrBezList As IList(Of cProNr_ProBez)) As TreeNode
        Dim sql_1 As String = ""
        Dim sql_2 As String = ""

        Dim tn_LV_Auftragnehmer As TreeNode = New TreeNode(Trt("Auftragnehmer"))
        tn_LV_Auftragnehmer.Name = "AU_FILTERS"
        tn_LV_Auftragnehmer.ImageKey = "HauptKategorie"
        tn_LV_Auftragnehmer.SelectedImageKey = "HauptKategorie"

        sql_1 = "SELECT DISTINCT LVADR.AdrID FROM LVAdr left join ProjAdr on LvAdr.AdrId = ProjAdr.AdrID WHERE LVADR.VergabeDatum > 0 OR ProjAdr.AdrTyp LIKE '" & Trt("Auftrag") & ":'"
        tn_LV_Auftragnehmer.Tag = New AuftragnehmerNewSQL(sql_1)

        For Each tupelProNr_ProBez As Common.cProNr_ProBez In NrBezList
            ' Projects without a number get no node. The node key is the project number, while the
            ' text comes from the tuple's ToString.
            If Not String.IsNullOrEmpty(tupelProNr_ProBez.ProjektNummer) Then
                Dim tn_Projekt As TreeNode = tn_LV_Auftragnehmer.Nodes.Add(tupelProNr_ProBez.ProjektNummer, tupelProNr_ProBez.ToString, "BROWN_BOOK", "BROWN_BOOK")
                sql_2 = "SELECT ADRID FROM PROJADR WHERE PROJID=" & tupelProNr_ProBez.ProjektID & " AND LVID > 0"
                tn_Projekt.Tag = New AuftragnehmerNewSQL(sql_2)
            End If
        Next
        Return tn_LV_Auftragnehmer
    End Function

    ''' <summary>
    ''' Bidder node: its SQL selects every distinct address listed in LVAdr.
    ''' </summary>
    Private Function Create_BieterTreeNode() As TreeNode
        Dim sql As String = ""
        Dim tn_Bieter As TreeNode = New TreeNode(Trt("Bieter"))
        tn_Bieter.Name = "BI_FILTERS"
        tn_Bieter.ImageKey = "HauptKategorie"
        tn_Bieter.SelectedImageKey = "HauptKategorie"

        sql = "SELECT DISTINCT LVAdr.AdrID FROM LVAdr"

        tn_Bieter.Tag = New AuftragnehmerNewSQL(sql)

        Return tn_Bieter
    End Function

    Private Function Create_BauherrTreeNode() As TreeNode
        Dim sql As String = ""
        Dim tn_Bauherr As TreeNode = New TreeNode(Trt("Bauherr"))
        tn_Bauherr.Name = "BA_FILTERS"
        tn_Bauherr.ImageKey = "HauptKategorie"
        tn_Bauherr.SelectedImageKey = "HauptKategorie"
        ' The column is aliased ADRID so that getAdrIdFromSQL, called with "ADRID" from
        ' OnFilterApply, finds it in each row.
        sql = "SELECT DISTINCT Projekt.AdrBauherr as ADRID FROM Projekt WHERE AdrBauherr > 0"
        tn_Bauherr.Tag = New AuftragnehmerNewSQL(sql)
        Return tn_Bauherr
    End Function

#Region "Eventhandling"
    ''' <summary>
    ''' The incoming string is ignored.
    ''' </summary>
    Private Sub OnDeactivateFilter(ByVal sDum As String)
        RaiseEvent DeactivateFilter("")
    End Sub

    Private Sub OnFilterApplyLangtext(ByVal SuchWort As String)
        RaiseEvent FilterApplyLangtext(SuchWort)
    End Sub

    Private Sub OnFilterApply(ByVal filter As cFilterBase)
        ' The project nodes hold SQL on the project database; it is resolved here into the
        ' addresses it names, so the host always gets a filter on ADR.
        If TypeOf filter Is AuftragnehmerNewSQL Then
            ' Example: result rows with ADRID 5 and 7 become the ID list "5,7"; a query with no
            ' rows gives "0".
            filter = New AuftragnehmerFilter(getAdrIdFromSQL(filter.SqlWhereExpression, "ADRID"))
        End If
        RaiseEvent FilterApply(Me, New FilterEventArgs(filter))
    End Sub
#End Region

#Region "Create context menu"
    ''' <summary>
    ''' Items are created once. Both delete items share ctxMenuItem_DeleteFilter, which decides from
    ''' the node type whether one filter or a whole group is removed.
    ''' </summary>
    Private Function CreateMenuItems() As Dictionary(Of String, ToolStripItem)
        Dim dict As New Dictionary(Of String, ToolStripItem)
        Dim filterText As String = Trt("Filter")

        ' A single separator instance can sit in only one layout at a time; this holds because
        ' ctxMenu is cleared before each fill.
        dict.Add("separator", New ToolStripSeparator)
        dict.Add("ApplyFilter", New ToolStripMenuItem(filterText & " " & Trt("aktivieren"), Nothing, New EventHandler(AddressOf ctxMenuItem_ApplyFilter)))
        dict.Add("DeactivateFilter", New ToolStripMenuItem(filterText & " " & Trt("deaktivieren"), Nothing, New EventHandler(AddressOf ctxMenuItem_DeactivateFilter)))
        dict.Add("SFF_AddFilter", New ToolStripMenuItem(filterText & " " & Trt("hinzufügen"), Nothing, New EventHandler(AddressOf ctxMenuItem_SFF_AddFilter)))
        dict.Add("SFF_EditFilter", New ToolStripMenuItem(filterText & " " & Trt("bearbeiten"), Nothing, New EventHandler(AddressOf ctxMenuItem_SFF_EditFilter)))
        dict.Add("MFF_AddFilter", New ToolStripMenuItem(filterText & " " & Trt("hinzufügen"), Nothing, New EventHandler(AddressOf ctxMenuItem_MFF_AddFilter)))
        dict.Add("MFF_EditFilter", New ToolStripMenuItem(filterText & " " & Trt("bearbeiten"), Nothing, New EventHandler(AddressOf ctxMenuItem_MFF_EditFilter)))
        dict.Add("DeleteFilter", New ToolStripMenuItem(filterText & " " & Trt("löschen"), Nothing, New EventHandler(AddressOf ctxMenuItem_DeleteFilter)))
        dict.Add("DeleteAllFilters", New ToolStripMenuItem(Trt("Alle Filter löschen"), Nothing, New EventHandler(AddressOf ctxMenuItem_DeleteFilter)))
        dict.Add("LT_AddFilter", New ToolStripMenuItem(filterText & " " & Trt("hinzufügen"), Nothing, New EventHandler(AddressOf ctxMenuItem_LT_AddFilter)))

        Return dict
    End Function

    ''' <summary>
    ''' Layout for fixed filter nodes and any other tagged node: apply and deactivate only, with no
    ''' editing.
    ''' </summary>
    Private Sub Create_FixFilter_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("ApplyFilter"))
        ctxMenu.Items.Add(menuItems("DeactivateFilter"))
    End Sub

    Private Sub Create_SFF_FilterNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("ApplyFilter"))
        ctxMenu.Items.Add(menuItems("DeactivateFilter"))
        ctxMenu.Items.Add(menuItems("separator"))
        ctxMenu.Items.Add(menuItems("SFF_AddFilter"))
        ctxMenu.Items.Add(menuItems("SFF_EditFilter"))
        ctxMenu.Items.Add(menuItems("DeleteFilter"))
    End Sub

    Private Sub Create_LT_FilterNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("ApplyFilter"))
        ctxMenu.Items.Add(menuItems("DeactivateFilter"))
        ctxMenu.Items.Add(menuItems("separator"))
        ctxMenu.Items.Add(menuItems("LT_AddFilter"))
        ctxMenu.Items.Add(menuItems("DeleteFilter"))
    End Sub


    ''' <summary>
    ''' Also used for the SINGLE_FIELD_FILTERS node itself. It offers only add and delete-all, since
    ''' a group holds no filter of its own.
    ''' </summary>
    Private Sub Create_SFF_ParentNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("SFF_AddFilter"))
        ctxMenu.Items.Add(menuItems("DeleteAllFilters"))
    End Sub
    Private Sub Create_LT_ParentNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("LT_AddFilter"))
        ctxMenu.Items.Add(menuItems("DeleteAllFilters"))
    End Sub
    Private Sub Create_MFF_RootNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("MFF_AddFilter"))
        ctxMenu.Items.Add(menuItems("DeleteAllFilters"))
    End Sub

    Private Sub Create_MFF_FilterNode_ContextMenu()
        ctxMenu.Items.Clear()
        ctxMenu.Items.Add(menuItems("ApplyFilter"))
        ctxMenu.Items.Add(menuItems("DeactivateFilter"))
        ctxMenu.Items.Add(menuItems("separator"))
        ctxMenu.Items.Add(menuItems("MFF_AddFilter"))
        ctxMenu.Items.Add(menuItems("MFF_EditFilter"))
        ctxMenu.Items.Add(menuItems("DeleteFilter"))
    End Sub
#End Region

#Region "treeView_Eventhandler"
    ''' <summary>
    ''' A left click applies the node's filter at once. A right click first selects the node,
    ''' because every menu handler acts on SelectedNode, then shows the layout for the node's kind.
    ''' Nodes without a Tag ignore left clicks, and UNKNOWN nodes get no menu.
    ''' </summary>
    Private Sub FilterControl_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Me.NodeMouseClick
        Dim NoMenuPlease As Boolean = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Node.Tag IsNot Nothing Then
                ' String tags are Langtext keys. Only those containing "tFilter_" raise
                ' FilterApplyLangtext, with the node's display text as search word; other string
                ' tags do nothing.
                If e.Node.Tag.GetType().Equals(GetType(System.String)) Then
                    If InStr(e.Node.Tag, "tFilter_") > 0 Then
                        OnFilterApplyLangtext(e.Node.Text.ToString)
                    End If
                Else
                    OnFilterApply(e.Node.Tag)
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            Me.SelectedNode = e.Node
            Select Case IdentifyTreeNode(e.Node)
                Case NodeTypeEnum.SFF_FILTER_NODE
                    Create_SFF_FilterNode_ContextMenu()
                Case NodeTypeEnum.SFF_PARENT_NODE
                    Create_SFF_ParentNode_ContextMenu()
                Case NodeTypeEnum.SFF_ROOT_NODE
                    Create_SFF_ParentNode_ContextMenu()
                Case NodeTypeEnum.MFF_FILTER_NODE
                    Create_MFF_FilterNode_ContextMenu()
                Case NodeTypeEnum.MFF_ROOT_NODE
                    Create_MFF_RootNode_ContextMenu()
                Case NodeTypeEnum.FIX_FILTER_NODE
                    Create_FixFilter_ContextMenu()
                Case NodeTypeEnum.LT_PARENT_NODE
                    Create_LT_ParentNode_ContextMenu()
                Case NodeTypeEnum.LT_FILTER_NODE
                    Create_LT_FilterNode_ContextMenu()
                Case Else
                    NoMenuPlease = True
            End Select
            If Not NoMenuPlease Then ctxMenu.Show(Me, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Classifies first by Name, then by the Name of the parent and the grandparent, so the order
    ''' of checks matters: a field group is a direct child of SINGLE_FIELD_FILTERS, and its filters
    ''' are grandchildren. Any other node with a Tag counts as a fixed filter (colour, category, AS
    ''' or project node); untagged nodes such as CUSTOM_FILTERS or GENERAL_FILTERS are UNKNOWN.
    ''' </summary>
    Private Function IdentifyTreeNode(ByVal node As TreeNode) As NodeTypeEnum
        If node.Name = "SINGLE_FIELD_FILTERS" Then
            Return NodeTypeEnum.SFF_ROOT_NODE
        ElseIf node.Name = "MULTI_FIELD_FILTERS" Then
            Return NodeTypeEnum.MFF_ROOT_NODE
        ElseIf node.Name = "AS_ADRESSEN" Then
            Return NodeTypeEnum.FIX_FILTER_NODE
        ElseIf node.Name = "LANGTEXT_FILTERS" Then
            Return NodeTypeEnum.LT_PARENT_NODE
        Else
            If node.Parent IsNot Nothing Then
                If node.Parent.Name = "SINGLE_FIELD_FILTERS" Then
                    Return NodeTypeEnum.SFF_PARENT_NODE
                ElseIf node.Parent.Name = "MULTI_FIELD_FILTERS" Then
                    Return NodeTypeEnum.MFF_FILTER_NODE
                ElseIf node.Parent.Name = "LANGTEXT_FILTERS" Then
                    Return NodeTypeEnum.LT_FILTER_NODE
                ElseIf node.Parent.Parent IsNot Nothing Then
                    If node.Parent.Parent.Name = "SINGLE_FIELD_FILTERS" Then
                        Return NodeTypeEnum.SFF_FILTER_NODE
                    End If
                End If
            End If
            If node.Tag IsNot Nothing Then
                Return NodeTypeEnum.FIX_FILTER_NODE
            Else
                Return NodeTypeEnum.UNKNOWN
            End If
        End If
    End Function
#End Region

#Region "Eventhandling_for_contextMenu"
    ''' <summary>
    ''' TryCast leaves sTag Nothing for filter objects, and InStr on Nothing returns 0, so those
    ''' tags fall through to OnFilterApply.
    ''' </summary>
    Private Sub ctxMenuItem_ApplyFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sTag As String = TryCast(SelectedNode.Tag, String)
        If InStr(sTag, "tFilter") > 0 Then
            OnFilterApplyLangtext(SelectedNode.Text.ToString)
        Else
            OnFilterApply(SelectedNode.Tag)
        End If
    End Sub

    Private Sub ctxMenuItem_DeactivateFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        OnDeactivateFilter("")
    End Sub

    ''' <summary>
    ''' Opens the edit dialog, prefilled with the field when invoked on a field group or one of its
    ''' filters. On OK, the filter node goes under the group named by the field without table
    ''' prefix, and that group is created if needed. The database then receives the group entry
    ''' (when new) and the filter entry.
    ''' </summary>
    Private Sub ctxMenuItem_SFF_AddFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim node As TreeNode = Nothing
        Dim dbEntry As cDbFilterEntry
        Using dlg As New frmSFFedit
            Select Case IdentifyTreeNode(Me.SelectedNode)
                Case NodeTypeEnum.SFF_PARENT_NODE
                    dlg.FilterFeld = SelectedNode.Text
                Case NodeTypeEnum.SFF_FILTER_NODE
                    dlg.FilterFeld = SelectedNode.Parent.Text
            End Select
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.BeginUpdate()
                ' The lookup goes by node keys, so the nodes named CUSTOM_FILTERS and
                ' SINGLE_FIELD_FILTERS must exist under those names.
                node = Me.Nodes("CUSTOM_FILTERS").Nodes("SINGLE_FIELD_FILTERS")
                Dim FilterFeld As String = dlg.Filter.FilterFeldOhneTblPrefix
                If Not node.Nodes.ContainsKey(FilterFeld) Then
                    node = node.Nodes.Add(FilterFeld, FilterFeld, "FIELD", "FIELD")
                Else
                    node = node.Nodes(FilterFeld)
                End If
                node.Nodes.Add(dlg.Filter.Name).Tag = dlg.Filter
                SortNodes(node)
                node.Expand()
                Me.SelectedNode = node
                Me.EndUpdate()
                ' The filter's ParentID must point at the database entry of its field group:
                ' either the cached ID is reused, or a new group entry is inserted under the
                ' "Quick" root with the field as text and its generated ID is cached. The cache
                ' key is upper-cased, so "Name" and "NAME" share one group entry.
                If dict_SFF_Parent_Nodes.ContainsKey(FilterFeld.ToUpper) Then
                    dlg.Filter.dbEntry.ParentID = dict_SFF_Parent_Nodes(FilterFeld.ToUpper)
                Else
                    dbEntry = New cDbFilterEntry(Nothing, iSFF_ROOT_ID, Nothing, FilterFeld, "-Field;10")
                    If Not cDbLogic.dbLogic.DbInsertFilterEntry(dbEntry) Then
                        MsgBox("SFF_AddFilter ERROR while creating parentEntry!", MsgBoxStyle.Critical)
                        Return
                    Else
                        dlg.Filter.dbEntry.ParentID = dbEntry.ID
                        dict_SFF_Parent_Nodes.Add(FilterFeld.ToUpper, dbEntry.ID)
                    End If
                End If
                If Not cDbLogic.dbLogic.DbInsertFilterEntry(dlg.Filter.dbEntry) Then
                    MsgBox(Trt("SFF_AddFilter ERROR!"), MsgBoxStyle.Critical)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Raises FilterApplyLangtext with an empty search word instead of opening a dialog here.
    ''' </summary>
    Private Sub ctxMenuItem_LT_AddFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NodeType As NodeTypeEnum = IdentifyTreeNode(Me.SelectedNode)
        OnFilterApplyLangtext("")
    End Sub

    ''' <summary>
    ''' Edits the selected filter in place. When the dialog changes its field, the node moves to the
    ''' group of the new field, and ParentID is set as in the add handler. That group is created if
    ''' needed, and the old group is removed when it held only this filter. The stored entry is
    ''' updated only when the dialog reports a change.
    ''' </summary>
    Private Sub ctxMenuItem_SFF_EditFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim node As TreeNode
        Dim FilterFeld As String
        Dim dbEntry As cDbFilterEntry
        ' The clone keeps the field from before the dialog, so a change of field can be detected
        ' afterwards.
        Dim oldFeldFilter As cSFF = CType(Me.SelectedNode.Tag, cSFF).Clone
        Using dlg As New frmSFFedit
            dlg.Filter = Me.SelectedNode.Tag
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                If dlg.FilterChanged Then
                    Me.SelectedNode.Tag = dlg.Filter
                    Me.SelectedNode.Text = dlg.Filter.Name
                    If Not dlg.Filter.FilterFeld = oldFeldFilter.FilterFeld Then
                        oldFeldFilter = dlg.Filter
                        ' Removing the group when this is its only filter keeps empty field groups
                        ' out of the tree, which matches what a rebuild shows.
                        If Me.SelectedNode.Parent.Nodes.Count = 1 Then
                            Me.SelectedNode.Parent.Remove()
                        Else
                            Me.SelectedNode.Remove()
                        End If
                        node = Me.Nodes("CUSTOM_FILTERS").Nodes("SINGLE_FIELD_FILTERS")
                        FilterFeld = dlg.Filter.FilterFeldOhneTblPrefix
                        If Not node.Nodes.ContainsKey(FilterFeld) Then
                            node = node.Nodes.Add(FilterFeld, FilterFeld, "FIELD", "FIELD")
                        Else
                            node = node.Nodes(FilterFeld)
                        End If
                        node.Nodes.Add(dlg.Filter.Name).Tag = dlg.Filter
                        node.Expand()
                        Me.SelectedNode = node
                        If dict_SFF_Parent_Nodes.ContainsKey(FilterFeld.ToUpper) Then
                            dlg.Filter.dbEntry.ParentID = dict_SFF_Parent_Nodes(FilterFeld.ToUpper)
                        Else
                            dbEntry = New cDbFilterEntry(Nothing, iSFF_ROOT_ID, Nothing, FilterFeld, "-Field;10")
                            If Not cDbLogic.dbLogic.DbInsertFilterEntry(dbEntry) Then
                                MsgBox("SFF_AddFilter ERROR while creating parentEntry!", MsgBoxStyle.Critical)
                                Return
                            Else
                                dlg.Filter.dbEntry.ParentID = dbEntry.ID
                                dict_SFF_Parent_Nodes.Add(FilterFeld.ToUpper, dbEntry.ID)
                            End If
                        End If
                    End If
                    ' Runs for every reported change, whether or not the field moved.
                    If Not cDbLogic.dbLogic.DbUpdateFilterEntry(dlg.Filter.dbEntry) Then
                        MsgBox(Trt("SFF_EditFilter ERROR!"), MsgBoxStyle.Critical)
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a confirmation text for the node's kind and, on Yes, passes the selected node to
    ''' DeleteFilterNodes. Fixed filter nodes and unknown nodes cannot be deleted and return without
    ''' asking.
    ''' </summary>
    Private Sub ctxMenuItem_DeleteFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NodeType As NodeTypeEnum = IdentifyTreeNode(Me.SelectedNode)
        Dim prompt As String
        Select Case NodeType
            Case NodeTypeEnum.SFF_FILTER_NODE
                prompt = Trt("Filter: ") & Me.SelectedNode.Text & Trt(" wirklich löschen?")
            Case NodeTypeEnum.SFF_PARENT_NODE, NodeTypeEnum.LT_PARENT_NODE
                prompt = Trt("Wirklich alle Filter löschen für:  ") & Me.SelectedNode.Text
            Case NodeTypeEnum.SFF_ROOT_NODE
                prompt = Trt("Wirklich alle Feld-Filter löschen?")
            Case NodeTypeEnum.MFF_FILTER_NODE, NodeTypeEnum.LT_FILTER_NODE
                prompt = Trt("Filter: ") & "'" & Me.SelectedNode.Text & "'" & Trt(" wirklich löschen?")
            Case NodeTypeEnum.MFF_ROOT_NODE
                prompt = Trt("Wirklich alle erweiterten Filter löschen?")
            Case NodeTypeEnum.FIX_FILTER_NODE
                Return
            Case Else
                Return
        End Select
        If MsgBox(prompt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Trt("Filter löschen")) = MsgBoxResult.Yes Then
            DeleteFilterNodes(Me.SelectedNode, NodeType)
        End If

    End Sub

    ''' <summary>
    ''' The new node goes under MULTI_FIELD_FILTERS, and its entry gets the "Special" root ID as
    ''' ParentID before the insert. The Tag is set after sorting, which moves the node but keeps the
    ''' same reference.
    ''' </summary>
    Private Sub ctxMenuItem_MFF_AddFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Using dlg As New frmMFFedit
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.BeginUpdate()
                Dim node As TreeNode = Me.Nodes("CUSTOM_FILTERS").Nodes("MULTI_FIELD_FILTERS").Nodes.Add(dlg.Filter.Name)
                SortNodes(node.Parent)
                Me.EndUpdate()
                node.Tag = dlg.Filter
                dlg.Filter.dbEntry.ParentID = iMFF_ROOT_ID
                If Not cDbLogic.dbLogic.DbInsertFilterEntry(dlg.Filter.dbEntry) Then
                    MsgBox(Trt("MFF_AddFilter ERROR!"), MsgBoxStyle.Critical)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only a change reported by the dialog is written to the database; the node is then renamed
    ''' and its siblings re-sorted to keep alphabetical order.
    ''' </summary>
    Private Sub ctxMenuItem_MFF_EditFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Using dlg As New frmMFFedit
            dlg.Filter = Me.SelectedNode.Tag
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                If dlg.FilterChanged Then
                    Me.BeginUpdate()
                    If Not cDbLogic.dbLogic.DbUpdateFilterEntry(dlg.Filter.dbEntry) Then
                        MsgBox(Trt("MFF_EditFilter ERROR!"), MsgBoxStyle.Critical)
                    End If
                    Me.SelectedNode.Text = dlg.Filter.Name
                    SortNodes(Me.SelectedNode.Parent)
                    Me.EndUpdate()
                End If
            End If
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Removes nodes for the given kind and deletes the matching stored entries. Field filter kinds
    ''' collect each filter's dbEntry and delete them together in the final call; Langtext kinds
    ''' delete by Key through their own SQL and return early. Outside the design environment, On
    ''' Error Resume Next skips any statement that fails.
    ''' </summary>
    Private Sub DeleteFilterNodes(ByVal parentNode As TreeNode, ByVal nodeType As NodeTypeEnum)
        If Not IsDesignNET() Then On Error Resume Next
        Dim dbEntries As New List(Of cDbFilterEntry)
        If nodeType = NodeTypeEnum.SFF_FILTER_NODE Or _
           nodeType = NodeTypeEnum.MFF_FILTER_NODE Then
            dbEntries.Add(CType(Me.SelectedNode.Tag, cFeldFilterBase).dbEntry)
            ' A lone filter takes its field group with it, so no empty group remains; otherwise
            ' only the filter node goes.
            If nodeType = NodeTypeEnum.SFF_FILTER_NODE And Me.SelectedNode.Parent.Nodes.Count = 1 Then
                parentNode.Parent.Remove()
            Else
                parentNode.Remove()
            End If
        ElseIf nodeType = NodeTypeEnum.SFF_PARENT_NODE Or _
        nodeType = NodeTypeEnum.MFF_ROOT_NODE Then
            For Each node As TreeNode In parentNode.Nodes
                If node.Tag IsNot Nothing Then
                    dbEntries.Add(CType(node.Tag, cFeldFilterBase).dbEntry)
                End If
            Next
            ' A field group is removed together with its filters, while the MULTI_FIELD_FILTERS
            ' root stays and is only emptied.
            If nodeType = NodeTypeEnum.SFF_PARENT_NODE Then
                parentNode.Remove()
            Else
                parentNode.Nodes.Clear()
            End If
        ElseIf nodeType = NodeTypeEnum.SFF_ROOT_NODE Then
            For Each node As TreeNode In parentNode.Nodes
                For Each subnode As TreeNode In node.Nodes
                    If subnode.Tag IsNot Nothing Then
                        dbEntries.Add(CType(subnode.Tag, cFeldFilterBase).dbEntry)
                    End If
                Next
            Next
            parentNode.Nodes.Clear()
        Else
            If nodeType = NodeTypeEnum.LT_FILTER_NODE Then
                If Not parentNode.Tag Is Nothing Then
                    Dim sDeleteSubKey As String = parentNode.Tag.ToString
                    parentNode.Remove()
                    ' The key is placed in the SQL literal with single quotes doubled, so a'b
                    ' becomes a''b; dbEntries is empty here.
                    cDbLogic.dbLogic.DbDeleteFilterEntries(dbEntries, "delete * from Tree_Filter where [Key] = '" & sDeleteSubKey.Replace("'", "''") & "'") '[Subkey] in Datenbank heißt jetzt [Key]
                    Exit Sub
                End If
            ElseIf nodeType = NodeTypeEnum.LT_PARENT_NODE Then
                ' Deletes the stored entry of each child by its "tFilter_" key, then empties the
                ' group node but keeps it.
                For Each node As TreeNode In parentNode.Nodes
                    If node IsNot Nothing Then
                        If node.Tag.GetType().Equals(GetType(System.String)) Then
                            If InStr(node.Tag.ToString, "tFilter_") > 0 Then
                                cDbLogic.dbLogic.DbDeleteFilterEntries(dbEntries, "delete * from Tree_Filter where [Key] = '" & node.Tag.ToString.Replace("'", "''") & "'")
                            End If
                        End If
                    End If
                Next
                parentNode.Nodes.Clear()
                Exit Sub
            End If
        End If
        ' Field filter kinds end here, with the collected entries and no SQL text.
        cDbLogic.dbLogic.DbDeleteFilterEntries(dbEntries, "")
    End Sub

    ''' <summary>
    ''' Sorts children by upper-cased text, recursing depth-first so every level is ordered.
    ''' Example: "beta", "Alpha", "ALPHA2" become "Alpha", "ALPHA2", "beta". OrderBy is stable, so
    ''' equal texts keep their order, and clearing then re-adding keeps the same node objects and
    ''' their Tags.
    ''' </summary>
    Private Sub SortNodes(ByVal parentNode As TreeNode)
        Dim nodeList As New List(Of TreeNode)
        For Each node As TreeNode In parentNode.Nodes
            If node.Nodes.Count > 0 Then
                SortNodes(node)
            End If
            nodeList.Add(node)
        Next
        Dim nodes() As TreeNode = nodeList.OrderBy(Function(x) x.Text.ToUpper).ToArray
        parentNode.Nodes.Clear()
        parentNode.Nodes.AddRange(nodes)
    End Sub

    ''' <summary>
    ''' F2 shows the stored ID and ParentID of a filter whose type derives directly from
    ''' cFeldFilterBase. F4 opens a wide window showing the SELECT statement the selected filter
    ''' generates for ADR.ID and ADR.Suchname.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            If Me.SelectedNode IsNot Nothing AndAlso _
               Me.SelectedNode.Tag IsNot Nothing AndAlso _
               Me.SelectedNode.Tag.GetType.BaseType.Equals(GetType(cFeldFilterBase)) Then
                Dim Filter As cFeldFilterBase = CType(Me.SelectedNode.Tag, cFeldFilterBase)
                MsgBox(Trt("ID: ") & Filter.dbEntry.ID.ToString & Trt("   ParentID: ") & Filter.dbEntry.ParentID.ToString)
            End If
        ElseIf e.KeyCode = Keys.F4 Then
            If Me.SelectedNode IsNot Nothing Then
                If TypeOf Me.SelectedNode.Tag Is cFilterBase Then
                    Dim aFilter As cFilterBase = CType(Me.SelectedNode.Tag, cFilterBase)
                    Using fm As New Form
                        fm.Size = New System.Drawing.Size(1500, 100)
                        Dim tb As New TextBox
                        tb.Multiline = True
                        tb.Font = New System.Drawing.Font("Courier New", 10.0F, System.Drawing.FontStyle.Regular)
                        tb.Dock = DockStyle.Fill
                        fm.Controls.Add(tb)
                        tb.Text = aFilter.CreateSelectSQL(New String() {"ADR.ID", "ADR.Suchname"})
                        ' Puts the caret at the end without selecting any text.
                        tb.Select(tb.TextLength, 0)
                        fm.ShowDialog()
                    End Using
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Records only nodes that have children, as "FullPath%True" or "FullPath%False", in
    ''' depth-first order; leaf nodes have nothing to expand and are skipped.
    ''' </summary>
    Private Sub SaveNodeState(ByVal node As TreeNode, ByVal listNodeStates As List(Of String))
        If node.Nodes.Count > 0 Then
            listNodeStates.Add(node.FullPath & "%" & node.IsExpanded.ToString)
            For Each subnode As TreeNode In node.Nodes
                SaveNodeState(subnode, listNodeStates)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Serialises the recorded list to XML text, the format RestoreTreeState reads back.
    ''' </summary>
    Private Function SaveTreeState() As String
        Dim listNodeStates As New List(Of String)
        Dim xmlSer As New XmlSerializer(GetType(List(Of String)))
        Dim mstream As New MemoryStream
        For Each node As TreeNode In Me.Nodes
            SaveNodeState(node, listNodeStates)
        Next
        xmlSer.Serialize(mstream, listNodeStates)
        mstream.Position = 0
        Return (New System.IO.StreamReader(mstream)).ReadToEnd
    End Function

    ''' <summary>
    ''' Matches entries by position, not by path: iPos advances once per node with children, in the
    ''' same depth-first order as SaveNodeState. The tree must therefore have the same shape as when
    ''' saved, or states land on the wrong nodes. Collapse(True) also collapses all descendants, and
    ''' the following entries re-expand them where recorded.
    ''' </summary>
    Private Sub RestoreNodeState(ByVal node As TreeNode, ByRef iPos As Integer, ByVal listNodeStates As List(Of String))
        If node.Nodes.Count > 0 Then
            If listNodeStates(iPos).Split("%")(1).Equals(Boolean.TrueString) Then
                node.Expand()
            Else
                node.Collapse(True)
            End If
            iPos = iPos + 1
            For Each subnode As TreeNode In node.Nodes
                RestoreNodeState(subnode, iPos, listNodeStates)
            Next
        End If
    End Sub

    Private Sub RestoreTreeState(ByVal sTreeState As String)
        Dim listNodeStates As List(Of String)
        Dim xmlSer As New XmlSerializer(GetType(List(Of String)))
        Dim mstrm As MemoryStream

        ' Encoding.Default turns the XML text back into bytes for the deserializer.
        mstrm = New MemoryStream(System.Text.Encoding.Default.GetBytes(sTreeState))
        listNodeStates = CType(xmlSer.Deserialize(mstrm), List(Of String))

        Dim position As Integer = 0
        Me.BeginUpdate()
        For Each node As TreeNode In Me.Nodes
            RestoreNodeState(node, position, listNodeStates)
        Next
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds only CUSTOM_FILTERS from the current entries and reinserts it at index 0, so it
    ''' stays above GENERAL_FILTERS. It then expands that node and LANGTEXT_FILTERS and selects the
    ''' Langtext node named by the part of parKnotenName after the first underscore. Example:
    ''' "tFilter_Miete" gives InStr 8, and Substring(8) is "Miete"; a name without an underscore
    ''' gives InStr 0 and is used whole.
    ''' </summary>
    Public Sub LangText_Filter_Update(ByVal parKnotenName As String)
        Dim CustomNodeArr() As TreeNode = Me.Nodes.Find("CUSTOM_FILTERS", True)
        If CustomNodeArr(0) IsNot Nothing Then
            CustomNodeArr(0).Remove()
            Me.Nodes.Insert(0, Me.CreateCustomFiltersTreeNode(cDbLogic.dbLogic.DbGetFilterEntries))
            Me.Nodes.Find("CUSTOM_FILTERS", True)(0).Expand()
            Dim LangTextFilterArr() As TreeNode = Me.Nodes.Find("LANGTEXT_FILTERS", True)
            LangTextFilterArr(0).Expand()
            Dim KnotenNameMalBeschnitten = parKnotenName.Substring(InStr(parKnotenName, "_"))

            ' If no node matches, the selection stays unchanged, because the exception from
            ' indexing an empty Find result is swallowed.
            Try
                Me.SelectedNode = LangTextFilterArr(0).Nodes.Find(KnotenNameMalBeschnitten, False)(0)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Replaces the AS group with one built from the current names, appends it as the last child of
    ''' GENERAL_FILTERS and expands it.
    ''' </summary>
    Public Sub AS_Adressen_Filter_Update()
        Dim GeneralFilterArr() As TreeNode = Me.Nodes.Find("GENERAL_FILTERS", True)
        Dim AS_FilterArr() As TreeNode = Me.Nodes.Find("AS_FILTERS", True)

        If AS_FilterArr(0) IsNot Nothing Then
            AS_FilterArr(0).Remove()
            GeneralFilterArr(0).Nodes.Add(Create_AS_FiltersTreeNode(cDbLogic.dbLogic.GetAS_GewerkNamen))
            Me.Nodes.Find("AS_FILTERS", True)(0).Expand()
        End If
    End Sub

    ''' <summary>
    ''' Walks all descendants of tn depth-first, showing each node's Name in a message box.
    ''' </summary>
    Public Sub myFindNode(ByVal tn As TreeNode, ByVal name As String)
        For Each findTn As TreeNode In tn.Nodes
            MsgBox(findTn.Name)
            myFindNode(findTn, name)
        Next
    End Sub


    ''' <summary>
    ''' Replaces KAT_FILTERS with a freshly built group, appended as the last child of
    ''' GENERAL_FILTERS. It then expands that group, its "Kategorien" branch and a node keyed "LB"
    ''' when one exists.
    ''' </summary>
    Public Sub KAT_Filter_Update()
        Dim GeneralFilterArr() As TreeNode = Me.Nodes.Find("GENERAL_FILTERS", True)
        Dim KatArr() As TreeNode = Me.Nodes.Find("KAT_FILTERS", True)

        If KatArr(0) IsNot Nothing Then
            KatArr(0).Remove()
            GeneralFilterArr(0).Nodes.Add(Me.CreateKatFiltersTreeNode(cDbLogic.dbLogic.GetKategorien))
            Me.Nodes.Find("KAT_FILTERS", True)(0).Expand()
            Me.Nodes.Find("Kategorien", True)(0).Expand()
            Dim LB() As TreeNode = Me.Nodes.Find("LB", True)
            If LB.Length > 0 Then
                LB(0).Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Full rebuild, which also resets the expansion of every node to the layout set by BuildTree.
    ''' </summary>
    Public Sub TreeNeuaufbauFilter()
        BuildTree(cDbLogic.dbLogic.DbGetFilterEntries)
    End Sub
    ''' <summary>
    ''' Runs parSQL against the project database and joins the parFeldName value of each row into a
    ''' comma list, the form AuftragnehmerFilter receives. A query with no rows yields "0" rather
    ''' than an empty list.
    ''' </summary>
    Private Function getAdrIdFromSQL(ByVal parSQL As String, ByVal parFeldName As String) As String
        Dim sRueckgabe As String = ""
        Dim o As List(Of Hashtable) = Me.InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_Projekt), parSQL)
        For Each hst As Hashtable In o
            sRueckgabe &= CStr(hst(parFeldName)) & ","
        Next
        ' Cuts off the trailing comma the loop leaves.
        If Not String.IsNullOrEmpty(sRueckgabe) Then
            If sRueckgabe.EndsWith(",") Then
                sRueckgabe = sRueckgabe.Substring(0, sRueckgabe.Length - 1)
            End If
        Else
            sRueckgabe = "0"
        End If
        Return sRueckgabe
    End Function

End Class
