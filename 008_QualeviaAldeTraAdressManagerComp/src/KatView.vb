' Shows the categories assigned to one address as a three-level tree: a root node, main categories
' under it, and subcategories under those, rebuilt from the database whenever AddressID is set. A
' right-click picks a context menu by node level, with its own menu for the "LB" main node. Its
' items either add an empty node and start in-place label editing, or open a selection dialog;
' both paths end in a write through cDbLogic.dbLogic and an update of the tree. AfterLabelEdit
' validates and saves typed names, Escape cancels a new node through the bCancelCreateKAT flag,
' and saves raise SavedNewCategory. KatView wraps the tree in a plain control and forwards
' AddressID, BackColor, the database interface and the event.
Imports Qualevia.AldeTra.AdressManager.Common

Public Class KatTree
	Inherits TreeView

	''' <summary>
	''' Zero means no address; the tree is then cleared and the context menu disabled.
	''' </summary>
	Private _AddressID As Integer
	Private rootNode As TreeNode
	''' <summary>
	''' The main node whose text is "LB", set in BuildTree or InsertUnterKAT. It is compared by
	''' reference to choose the LB menu and to skip the template-delete prompt.
	''' </summary>
	Private nodeLB As TreeNode
	Private ctxMenu As ContextMenuStrip
	Private menuItems As Dictionary(Of String, ToolStripItem)
	''' <summary>
	''' Set by the Escape handler so that the next AfterLabelEdit is ignored once; AfterLabelEdit
	''' resets it.
	''' </summary>
	Private bCancelCreateKAT As Boolean
	''' <summary>
	''' True when there is no address or no category list, which suppresses the right-click menu.
	''' </summary>
	Private bNoCtxMenu As Boolean

	''' <summary>
	''' Raised after a category is saved; UnterKat is empty when a main category was added.
	''' </summary>
	Public Event SavedNewCategory(ByVal HauptKat As String, ByVal UnterKat As String)

	Public Property AddressID() As Integer
		Get
			Return _AddressID
		End Get
		Set(ByVal value As Integer)
			_AddressID = value
			' Every assignment reloads the tree from the database, even when the value is
			' unchanged.
			SetAddressID(value)
		End Set
	End Property

	Public Sub New()
		bCancelCreateKAT = False
		bNoCtxMenu = False
		ctxMenu = New ContextMenuStrip
		menuItems = CreateMenuItems()

		Me.ImageList = New ImageList
		Me.ImageList.TransparentColor = Color.Magenta
		Me.ImageList.Images.Add("ROOT", My.Resources.FilterGrau)
		Me.ImageList.Images.Add("HauptKategorie", My.Resources.BlitzOrange)
		Me.ImageList.Images.Add("UnterKategorie", My.Resources.Blitz)
	End Sub

	Private Sub SetAddressID(ByVal ID As Integer)
		If ID <> 0 Then
			Dim mKATList As IList(Of cKAT) = cDbLogic.dbLogic.GetKategorienForAdrID(ID)
			If mKATList IsNot Nothing Then
				BuildTree(mKATList)
				bNoCtxMenu = False
			Else
				Me.Nodes.Clear()
				bNoCtxMenu = True
			End If
		Else
			Me.Nodes.Clear()
			bNoCtxMenu = True
		End If
	End Sub

	''' <summary>
	''' Groups the flat list by HauptKategorie through nodesX, so each main category appears once.
	''' For example, rows (A,x), (A,y), (B,"") give root → A{x,y}, B with no children. Node Name is
	''' set to the text because later lookups (Find, ContainsKey) go by key.
	''' </summary>
	Private Sub BuildTree(ByVal KatList As IList(Of cKAT))
		Dim nodesX As Dictionary(Of String, TreeNode) = New Dictionary(Of String, TreeNode)
		Dim node As TreeNode
		Me.BeginUpdate()
		Me.Nodes.Clear()
		Me.rootNode = Me.Nodes.Add("Kategorien")
		Me.rootNode.ImageKey = "ROOT"
		Me.rootNode.SelectedImageKey = "ROOT"
		For Each kat As cKAT In KatList
			If nodesX.ContainsKey(kat.HauptKategorie) Then
				node = nodesX.Item(kat.HauptKategorie)
			Else
				node = Me.rootNode.Nodes.Add(kat.HauptKategorie)
				If kat.HauptKategorie = "LB" Then nodeLB = node
				node.Name = kat.HauptKategorie
				node.ImageKey = "HauptKategorie"
				node.SelectedImageKey = "HauptKategorie"
				nodesX.Add(kat.HauptKategorie, node)
			End If
			If Not String.IsNullOrEmpty(kat.UnterKategorie) Then
				node = node.Nodes.Add(kat.UnterKategorie)
				node.Name = kat.UnterKategorie
				node.ImageKey = "UnterKategorie"
				node.SelectedImageKey = "UnterKategorie"
			End If
		Next
		nodesX.Clear()
		Me.ExpandAll()
		Me.SelectedNode = Me.rootNode
		Me.EndUpdate()
	End Sub

	''' <summary>
	''' Acts only on the right button, with the menu enabled, and not while a label is being edited.
	''' The node under the cursor is selected first, because every menu handler works on
	''' SelectedNode. A click on empty space gives the root menu.
	''' </summary>
	Private Sub TreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
		Dim hitNode As TreeNode
		If e.Button = Windows.Forms.MouseButtons.Right And Not bNoCtxMenu Then
			If Me.SelectedNode Is Nothing OrElse Not Me.SelectedNode.IsEditing Then
				hitNode = Me.GetNodeAt(e.Location)
				If hitNode IsNot Nothing Then
					Me.SelectedNode = hitNode
					If Me.SelectedNode.Level = 0 Then
						CreateRootContextMenu()
					ElseIf Me.SelectedNode.Level = 1 Then
						If Me.SelectedNode Is nodeLB Then
							CreateHauptKat_LB_ContextMenu()
						Else
							CreateHauptKatContextMenu()
						End If
					ElseIf Me.SelectedNode.Level = 2 Then
						CreateUnterKatContextMenu()
					End If
				Else
					CreateRootContextMenu()
				End If
				ctxMenu.Show(Me, e.Location)
			End If
		End If
	End Sub

	''' <summary>
	''' Items are the shared instances from menuItems, so each menu is built by clearing the strip
	''' and re-adding them.
	''' </summary>
	Public Sub CreateRootContextMenu()
		ctxMenu.Items.Clear()
		ctxMenu.Items.Add(menuItems.Item("NewHauptKAT"))
		ctxMenu.Items.Add(menuItems.Item("AssignHauptKAT"))
		ctxMenu.Items.Add(menuItems.Item("AssignLB"))
		ctxMenu.Items.Add(menuItems.Item("ROOT_RemoveKAT"))
	End Sub

	Private Sub CreateHauptKatContextMenu()
		ctxMenu.Items.Clear()
		ctxMenu.Items.Add(menuItems.Item("NewUnterKAT"))
		ctxMenu.Items.Add(menuItems.Item("AssignUnterKAT"))
		ctxMenu.Items.Add(menuItems.Item("RemoveKAT"))
	End Sub

	Private Sub CreateHauptKat_LB_ContextMenu()
		ctxMenu.Items.Clear()
		ctxMenu.Items.Add(menuItems.Item("NewUnterKAT"))
		ctxMenu.Items.Add(menuItems.Item("AssignLB"))
		ctxMenu.Items.Add(menuItems.Item("RemoveKAT"))
	End Sub

	Private Sub CreateUnterKatContextMenu()
		ctxMenu.Items.Clear()
		ctxMenu.Items.Add(menuItems.Item("RemoveKAT"))
	End Sub

	''' <summary>
	''' Captions go through Trt. Each item is wired to its click handler and stored under the key
	''' that the Create*ContextMenu methods look up.
	''' </summary>
	Private Function CreateMenuItems() As Dictionary(Of String, ToolStripItem)
		Dim menuItems As Dictionary(Of String, ToolStripItem) = New Dictionary(Of String, ToolStripItem)

		menuItems.Add("NewHauptKAT", New ToolStripMenuItem(Trt("Neue Hauptkategorie"), Nothing, AddressOf Me.MenuItem_NewHauptKAT_Click))
		menuItems.Add("AssignHauptKAT", New ToolStripMenuItem(Trt("Vorhandene Hauptkategorie"), Nothing, AddressOf Me.MenuItem_AssignHauptKAT_Click))
		menuItems.Add("AssignLB", New ToolStripMenuItem(Trt("LB") + "-" + Trt("Kategorie"), Nothing, AddressOf Me.MenuItem_AssignLB_Click))
		menuItems.Add("ROOT_RemoveKAT", New ToolStripMenuItem(Trt("Alle zugeordneten Kategorien entfernen"), Nothing, AddressOf Me.MenuItem_ROOT_RemoveKAT_Click))
		menuItems.Add("NewUnterKAT", New ToolStripMenuItem(Trt("Neue Unterkategorie"), Nothing, AddressOf Me.MenuItem_NewUnterKAT_Click))
		menuItems.Add("AssignUnterKAT", New ToolStripMenuItem(Trt("Vorhandene Unterkategorie"), Nothing, AddressOf Me.MenuItem_AssignUnterKAT_Click))
		menuItems.Add("RemoveKAT", New ToolStripMenuItem(Trt("Kategorie löschen"), Nothing, AddressOf Me.MenuItem_RemoveKAT_Click))

		Return menuItems
	End Function

	''' <summary>
	''' Only adds an empty node and opens editing. The name is checked and saved in AfterLabelEdit,
	''' and LabelEdit stays on just for this edit.
	''' </summary>
	Public Sub MenuItem_NewHauptKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim newNode As TreeNode
		If Not Me.rootNode.IsExpanded Then Me.rootNode.Expand()
		newNode = Me.rootNode.Nodes.Add(String.Empty)
		newNode.ImageKey = "HauptKategorie"
		newNode.SelectedImageKey = "HauptKategorie"
		Me.SelectedNode = newNode
		Me.LabelEdit = True
		newNode.BeginEdit()
	End Sub

	''' <summary>
	''' Writes to the database first, then adds the node through InsertHauptKAT.
	''' </summary>
	Public Sub MenuItem_AssignHauptKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		Using dlg As frmKatSelect = New frmKatSelect
			dlg.AddressID = Me.AddressID
			dlg.KatSelectionMode = frmKatSelect.KatSelectionModeEnum.HAUPTKAT_SELECTION
			If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				cDbLogic.dbLogic.SetHauptKatForAdrID(Me.AddressID, dlg.SelectedKAT)
				Me.InsertHauptKAT(dlg.SelectedKAT)
			End If
		End Using
	End Sub

	''' <summary>
	''' LB entries are stored as subcategories of the main category "LB"; InsertUnterKAT creates the
	''' LB node if it is absent.
	''' </summary>
	Public Sub MenuItem_AssignLB_Click(ByVal sender As Object, ByVal e As EventArgs)
		Using dlg As frmKatSelect = New frmKatSelect
			dlg.AddressID = Me.AddressID
			dlg.KatSelectionMode = frmKatSelect.KatSelectionModeEnum.LB_SELECTION
			If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				cDbLogic.dbLogic.SetUnterKatForAdrID(Me.AddressID, "LB", dlg.SelectedKAT)
				Me.InsertUnterKAT("LB", dlg.SelectedKAT)
				RaiseEvent SavedNewCategory("LB", dlg.SelectedKAT)
			End If
		End Using
	End Sub

	''' <summary>
	''' Asks only when the root has children, then deletes in the database before clearing the tree.
	''' </summary>
	Public Sub MenuItem_ROOT_RemoveKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		If Me.rootNode.Nodes.Count > 0 Then
			If MsgBox(Trt("Alle zugeordneten Kategorien zu dieser Adresse wirklich entfernen?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Trt("Kategorien entfernen")) = MsgBoxResult.Yes Then
				cDbLogic.dbLogic.DeleteAllCategoriesForAdrID(Me.AddressID)
				Me.rootNode.Nodes.Clear()
			End If
		End If
	End Sub

	''' <summary>
	''' Relies on SelectedNode being the main-category node that MouseUp selected.
	''' </summary>
	Public Sub MenuItem_NewUnterKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim newNode As TreeNode
		newNode = Me.SelectedNode.Nodes.Add(String.Empty)
		newNode.ImageKey = "UnterKategorie"
		newNode.SelectedImageKey = "UnterKategorie"
		Me.SelectedNode = newNode
		Me.LabelEdit = True
		newNode.BeginEdit()
	End Sub

	Public Sub MenuItem_AssignUnterKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		Using dlg As frmKatSelect = New frmKatSelect
			dlg.AddressID = Me.AddressID
			dlg.KatSelectionMode = frmKatSelect.KatSelectionModeEnum.UNTERKAT_SELECTION
			' The parent main category is taken from the selected node's text.
			dlg.ParentKAT = Me.SelectedNode.Text
			If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				cDbLogic.dbLogic.SetUnterKatForAdrID(Me.AddressID, dlg.ParentKAT, dlg.SelectedKAT)
				Me.InsertUnterKAT(dlg.ParentKAT, dlg.SelectedKAT)
			End If
		End Using
	End Sub

	''' <summary>
	''' At level 1, a non-LB main category that only this address uses may also be deleted from the
	''' template database, after a prompt; the assignment is removed either way. Level 2 passes the
	''' parent's text. The root exits without change. The node leaves the tree only after the
	''' database call.
	''' </summary>
	Public Sub MenuItem_RemoveKAT_Click(ByVal sender As Object, ByVal e As EventArgs)
		If Me.SelectedNode IsNot Nothing Then
			If Me.SelectedNode.Level = 1 Then
				If Not Me.SelectedNode Is nodeLB Then
					If cDbLogic.dbLogic.HauptKatIsExclusivelyUsedByAdrID(Me.AddressID, Me.SelectedNode.Text) Then
						If MsgBox(Trt("Diese Hauptkategorie wird nicht weiter verwendet!") & vbNewLine + vbNewLine & Trt("Soll sie auch aus der Vorlagen-Datenbank gelöscht werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
							cDbLogic.dbLogic.DeleteHauptKatFromAdrVorgabe(Me.SelectedNode.Text)
						End If
					End If
				End If
				cDbLogic.dbLogic.RemoveHauptKatForAdrID(Me.AddressID, Me.SelectedNode.Text)
			ElseIf Me.SelectedNode.Level = 2 Then
				cDbLogic.dbLogic.RemoveUnterKatForAdrID(Me.AddressID, Me.SelectedNode.Parent.Text, Me.SelectedNode.Text)
			Else
				Exit Sub
			End If
			Me.SelectedNode.Remove()
		End If
	End Sub

	''' <summary>
	''' Existence is checked in the database against the parent: the root's direct children are main
	''' categories, all others are subcategories.
	''' </summary>
	Private Sub KatView_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles Me.AfterLabelEdit
		Dim bIsMainCat As Boolean
		Dim bExists As Boolean
		If bCancelCreateKAT Then
			bCancelCreateKAT = False
			Exit Sub
		End If
		If e.Node.Parent Is rootNode Then
			bIsMainCat = True
			bExists = cDbLogic.dbLogic.HauptKatExistiertForAdrID(Me.AddressID, e.Label)
		Else
			bIsMainCat = False
			bExists = cDbLogic.dbLogic.UnterKatExistiertForAdrID(Me.AddressID, e.Node.Parent.Text, e.Label)
		End If
		' An empty label reopens editing, so a new node gets a name or is dropped with Escape.
		If String.IsNullOrEmpty(e.Label) Then
			e.Node.BeginEdit()
			Exit Sub
		ElseIf bExists Then
			e.CancelEdit = True
			MsgBox(Trt("Kategorie bereits zugeordnet!"), MsgBoxStyle.Information, Trt("Kategorie-Zuordnung"))
			' CancelEdit would restore the old text; assigning the typed label keeps it visible so
			' the user can correct it.
			e.Node.Text = e.Label
			e.Node.BeginEdit()
			Exit Sub
		Else
			' The name becomes the node key, so CategoryExists and InsertUnterKAT can find it.
			e.Node.Name = e.Label
			Me.LabelEdit = False
			If bIsMainCat Then
				cDbLogic.dbLogic.SetHauptKatForAdrID(Me.AddressID, e.Label)
			Else
				cDbLogic.dbLogic.SetUnterKatForAdrID(Me.AddressID, e.Node.Parent.Text, e.Label)
			End If
		End If
		' For example, a new subcategory "x" under "A" raises ("A","x"), and a new main category
		' "B" raises ("B","").
		Dim HauptKat As String
		Dim UnterKat As String
		If bIsMainCat Then
			HauptKat = e.Label
			UnterKat = ""
		Else
			HauptKat = e.Node.Parent.Text
			UnterKat = e.Label
		End If
		RaiseEvent SavedNewCategory(HauptKat, UnterKat)
	End Sub

	''' <summary>
	''' Blocks selection, expanding and collapsing while a label is edited, so the edited node stays
	''' the SelectedNode that the handlers use.
	''' </summary>
	Private Sub KatView_BeforeAction(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeSelect, Me.BeforeExpand, Me.BeforeCollapse
		If Me.SelectedNode IsNot Nothing Then
			If Me.SelectedNode.IsEditing Then e.Cancel = True
		End If
	End Sub

	''' <summary>
	''' Looks up by Name keys. An empty parent, or "Kategorien" (the root text), searches the main
	''' categories. Otherwise the parent is found among main categories only, without recursion, and
	''' its children are searched. ("x","A") is True if A has a child keyed x; an unknown parent
	''' gives False.
	''' </summary>
	Public Function CategoryExists(ByVal KatName As String, ByVal ParentKAT As String) As Boolean
		Dim nodes As TreeNode()
		If String.IsNullOrEmpty(ParentKAT) Then
			Return Me.rootNode.Nodes.ContainsKey(KatName)
		Else
			If ParentKAT.Equals("Kategorien") Then
				Return Me.rootNode.Nodes.ContainsKey(KatName)
			Else
				nodes = Me.rootNode.Nodes.Find(ParentKAT, False)
				If nodes.Count = 0 Then
					Return False
				Else
					Return nodes(0).Nodes.ContainsKey(KatName)
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Delete on the root runs the remove-all handler, which asks for its own confirmation; other
	''' nodes are confirmed here first.
	''' </summary>
	Private Sub KatView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Delete AndAlso Me.SelectedNode IsNot Nothing Then
			If Me.SelectedNode.Level = 0 Then
				Me.MenuItem_ROOT_RemoveKAT_Click(Nothing, Nothing)
			Else
				If MsgBox(Trt("Ausgewählte Kategorie wirklich entfernen?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Trt("Kategorie entfernen")) = MsgBoxResult.Yes Then
					Me.MenuItem_RemoveKAT_Click(Nothing, Nothing)
				End If
			End If
		End If
	End Sub

	Private Sub KatView_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
		If e.KeyCode = Keys.Escape AndAlso Me.SelectedNode IsNot Nothing AndAlso Me.SelectedNode.IsEditing Then
			' The flag is set before EndEdit so that the AfterLabelEdit this raises does not
			' validate or save the cancelled name.
			bCancelCreateKAT = True
			Me.LabelEdit = False
			Me.SelectedNode.EndEdit(True)
			Me.Nodes.Remove(Me.SelectedNode)
			Me.SelectedNode = Me.rootNode
		End If
	End Sub

	''' <summary>
	''' An empty name is ignored. Nodes.Item(0) is the root, so the main categories are re-sorted
	''' before the new node is selected.
	''' </summary>
	Public Sub InsertHauptKAT(ByVal HauptKAT As String)
		If Not Me.rootNode.IsExpanded Then Me.rootNode.Expand()
		If Not String.IsNullOrEmpty(HauptKAT) Then
			Dim node As TreeNode = Me.rootNode.Nodes.Add(HauptKAT)
			node.Name = HauptKAT
			node.ImageKey = "HauptKategorie"
			node.SelectedImageKey = "HauptKategorie"
			Me.SortNodes(Me.Nodes.Item(0))
			Me.SelectedNode = node
		End If
	End Sub

	''' <summary>
	''' Both names are required. The parent is found by key among main categories, using the first
	''' match. A missing parent is created only for "LB"; for any other name nothing is added.
	''' </summary>
	Public Sub InsertUnterKAT(ByVal HauptKAT As String, ByVal UnterKAT As String)
		If String.IsNullOrEmpty(HauptKAT) Or String.IsNullOrEmpty(UnterKAT) Then Exit Sub
		Dim parentNode As TreeNode
		Dim parentNodes As TreeNode()
		Dim newNode As TreeNode
		parentNodes = Me.rootNode.Nodes.Find(HauptKAT, False)
		If parentNodes.Count = 0 Then
			If HauptKAT = "LB" Then
				parentNode = Me.rootNode.Nodes.Add("LB", "LB", "HauptKategorie", "HauptKategorie")
				nodeLB = parentNode
				parentNodes = {parentNode}
			Else
				Exit Sub
			End If
		End If
		If Not parentNodes(0).IsExpanded Then parentNodes(0).Expand()
		newNode = parentNodes(0).Nodes.Add(UnterKAT)
		newNode.Name = UnterKAT
		newNode.ImageKey = "UnterKategorie"
		newNode.SelectedImageKey = "UnterKategorie"
		Me.SortNodes(parentNodes(0))
		Me.SelectedNode = newNode
	End Sub

	''' <summary>
	''' Sorts case-insensitively by upper-cased text, for example "b", "A", "c" → A, b, c. The same
	''' node objects are cleared and re-added, so references such as nodeLB stay valid.
	''' </summary>
	Public Sub SortNodes(ByVal parentNode As TreeNode)
		Dim nodes As List(Of TreeNode)
		Dim TN As TreeNode
		If parentNode Is Nothing Then Exit Sub
		nodes = (From n As TreeNode In parentNode.Nodes Order By n.Text.ToUpper).ToList

		Me.BeginUpdate()
		parentNode.Nodes.Clear()
		For Each TN In nodes
			parentNode.Nodes.Add(TN)
		Next
		Me.EndUpdate()
	End Sub
End Class

''' <summary>
''' A plain control hosting one KatTree docked to fill it.
''' </summary>
Public Class KatView
	Inherits Control

	Private WithEvents _KatTree As KatTree
	Public Event SavedNewCategory(ByVal HauptKat As String, ByVal UnterKat As String)

	''' <summary>
	''' Stored on the shared cDbLogic.dbLogic, which KatTree uses for every query. Setting Nothing
	''' also clears the tree.
	''' </summary>
	Public Property InterfaceDB() As IDatabase
		Get
			Return cDbLogic.dbLogic.InterfaceDB
		End Get
		Set(ByVal value As IDatabase)
			cDbLogic.dbLogic.InterfaceDB = value
			If value Is Nothing Then
				Me.KatTree.Nodes.Clear()
			End If
		End Set
	End Property

	Public Property AddressID() As Integer
		Get
			Return Me.KatTree.AddressID
		End Get
		Set(ByVal value As Integer)
			Me.KatTree.AddressID = value
		End Set
	End Property

	Public ReadOnly Property KatTree() As KatTree
		Get
			Return Me._KatTree
		End Get
	End Property

	Public Sub New()
		_KatTree = New KatTree
		Me.KatTree.Dock = DockStyle.Fill
		Me.Controls.Add(Me.KatTree)
	End Sub

	''' <summary>
	''' Passed on to the tree, because the tree covers the whole control.
	''' </summary>
	Public Overrides Property BackColor() As System.Drawing.Color
		Get
			Return MyBase.BackColor
		End Get
		Set(ByVal value As Color)
			MyBase.BackColor = value
			Me.KatTree.BackColor = value
		End Set
	End Property

	''' <summary>
	''' Relays the tree's event so hosts only need to handle KatView.
	''' </summary>
	Private Sub _KatTree_SavedNewCategory(ByVal HauptKat As String, ByVal UnterKat As String) Handles _KatTree.SavedNewCategory
		RaiseEvent SavedNewCategory(HauptKat, UnterKat)
	End Sub
End Class
