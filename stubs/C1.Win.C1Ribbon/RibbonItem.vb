' Stand-in for the C1 ribbon library (C1.Win.C1Ribbon): the base of every ribbon element, its
' collections and the ribbon event. Each element keeps what is set; the ToolStrip items that show it
' (its views) follow its state and hand their clicks back to it.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1Ribbon

    Public Enum RibbonEventType
        Click = 1
        TextChanged = 2
        SelectedIndexChanged = 3
        ValueChanged = 4
        DefaultAction = 17
    End Enum

    Public Enum TextImageRelation
        ImageBeforeText = 0
        ImageAboveText = 1
    End Enum

    Public Class RibbonEventArgs
        Inherits EventArgs

        Public Sub New(item As Object, eventType As RibbonEventType)
            Me.Item = item
            Me.EventType = eventType
        End Sub

        Public ReadOnly Property Item As Object
        Public ReadOnly Property EventType As RibbonEventType
    End Class

    Public Delegate Sub RibbonEventHandler(sender As Object, e As RibbonEventArgs)

    ''' <summary>Base of every ribbon element: tabs, groups, buttons, menus ...</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class RibbonItem
        Inherits Component

        Private _text As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _toolTip As String = ""
        Private _smallImage As Image
        Private _largeImage As Image
        Private _font As Font
        Friend ReadOnly Views As New List(Of ToolStripItem)
        Friend Owner As Object

        Public Property Name As String = ""

        ''' <summary>The element's identity in the ribbon events: its name.</summary>
        Public ReadOnly Property ID As String
            Get
                Return Name
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If _text = value Then Return
                _text = value
                OnTextChanged(EventArgs.Empty)
                SyncViews()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                SyncViews()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                SyncViews()
                LayoutChanged()
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
                SyncViews()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                SyncViews()
            End Set
        End Property

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                SyncViews()
            End Set
        End Property

        Public Property Tag As Object
        Public Property TextImageRelation As TextImageRelation
        ''' <summary>
        ''' KeyTip is only stored, and no key tips appear when Alt is pressed. The library's ribbon
        ''' shows each element's key tip then.
        ''' </summary>
        Public Property KeyTip As String
        Public Property Description As String
        Public Property SupportedGroupSizing As SupportedGroupSizing
        ''' <summary>
        ''' CanBeAddedToQat is only stored, because there is no context menu on the elements here.
        ''' The library's ribbon offers such elements in a menu that adds them to the quick access
        ''' toolbar.
        ''' </summary>
        Public Property CanBeAddedToQat As Boolean
        Public Property ShortcutKeys As Keys
        Public Property ShortcutKeyDisplayString As String

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                SyncViews()
            End Set
        End Property

        ''' <summary>The element whose collection holds this one (a group, a menu, a tab ...).</summary>
        Public ReadOnly Property Parent As RibbonItem
            Get
                Return TryCast(Owner, RibbonItem)
            End Get
        End Property

        ''' <summary>The ribbon (or status bar) that shows this element.</summary>
        Friend ReadOnly Property HostControl As Control
            Get
                Dim o As Object = Owner
                Dim depth As Integer = 0
                While o IsNot Nothing AndAlso depth < 64
                    If TypeOf o Is Control Then Return DirectCast(o, Control)
                    o = DirectCast(o, RibbonItem).Owner
                    depth += 1
                End While
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property Ribbon As C1Ribbon
            Get
                Return TryCast(HostControl, C1Ribbon)
            End Get
        End Property

        Public Event Click As EventHandler

        ''' <summary>The text has changed.</summary>
        Protected Overridable Sub OnTextChanged(e As EventArgs)
        End Sub

        ''' <summary>Raises Click, then the ribbon's RibbonEvent.</summary>
        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
            RaiseRibbonEvent(RibbonEventType.Click)
        End Sub

        Friend Sub RaiseRibbonEvent(eventType As RibbonEventType)
            Dim host = TryCast(HostControl, C1Ribbon)
            If host IsNot Nothing Then host.OnRibbonEvent(New RibbonEventArgs(Me, eventType))
        End Sub

        ''' <summary>What a click on one of the views does.</summary>
        Friend Overridable Sub ViewClicked()
            If Not Enabled Then Return
            OnClick(EventArgs.Empty)
            Dim host = TryCast(HostControl, C1Ribbon)
            If host IsNot Nothing Then host.OnRibbonEvent(New RibbonEventArgs(host, RibbonEventType.DefaultAction))
        End Sub

        ''' <summary>The ribbon has to lay its strips out again.</summary>
        Friend Sub LayoutChanged()
            Dim host = HostControl
            If TypeOf host Is C1Ribbon Then DirectCast(host, C1Ribbon).RequestRebuild()
            If TypeOf host Is C1StatusBar Then DirectCast(host, C1StatusBar).RequestRebuild()
        End Sub

        ''' <summary>Makes a ToolStrip item that shows this element; inMenu: inside a drop-down.</summary>
        Friend Overridable Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripItem
            If inMenu Then v = New ToolStripMenuItem() Else v = New ToolStripButton()
            AddHandler v.Click, Sub(s, e) ViewClicked()
            Return v
        End Function

        Friend Function MakeView(inMenu As Boolean) As ToolStripItem
            Dim v = CreateView(inMenu)
            v.Name = Name
            Views.Add(v)
            SyncView(v)
            Return v
        End Function

        Friend Sub SyncViews()
            Views.RemoveAll(Function(v) v.IsDisposed)
            For Each v In Views
                SyncView(v)
            Next
        End Sub

        ''' <summary>Brings one view up to the element's state.</summary>
        Friend Overridable Sub SyncView(v As ToolStripItem)
            If Not TypeOf v Is ToolStripControlHost Then v.Text = _text
            v.Enabled = _enabled
            v.Visible = _visible
            v.ToolTipText = _toolTip
            If _font IsNot Nothing Then v.Font = _font
            If Not TypeOf v Is ToolStripControlHost Then
                v.Image = If(ViewImage(), _largeImage)
                v.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                If TextImageRelation = TextImageRelation.ImageAboveText Then v.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            End If
        End Sub

        ''' <summary>The image the views show.</summary>
        Friend Overridable Function ViewImage() As Image
            Return _smallImage
        End Function

        ''' <summary>Views of the child elements, as a drop-down shows them; a toolbar's elements
        ''' stand in line.</summary>
        Friend Shared Sub FillDropDown(target As ToolStripItemCollection, items As IEnumerable(Of RibbonItem))
            For Each old As ToolStripItem In target.Cast(Of ToolStripItem).ToList()
                old.Dispose()
            Next
            target.Clear()
            AddMenuViews(target, items)
        End Sub

        Private Shared Sub AddMenuViews(target As ToolStripItemCollection, items As IEnumerable(Of RibbonItem))
            For Each it As RibbonItem In items
                If TypeOf it Is RibbonToolBar Then
                    If it.Visible Then AddMenuViews(target, DirectCast(it, RibbonToolBar).Items)
                Else
                    target.Add(it.MakeView(True))
                End If
            Next
        End Sub
    End Class

    ''' <summary>Elements held by an owner; adding one makes the owner its parent.</summary>
    Public MustInherit Class RibbonCollectionBase(Of T As RibbonItem)
        Inherits CollectionBase
        Implements IEnumerable(Of T)

        Private ReadOnly _owner As Object
        Private ReadOnly _setsOwner As Boolean

        Friend Sub New(owner As Object, setsOwner As Boolean)
            _owner = owner
            _setsOwner = setsOwner
        End Sub

        Default Public Property Item(index As Integer) As T
            Get
                Return DirectCast(List(index), T)
            End Get
            Set(value As T)
                List(index) = value
            End Set
        End Property

        Default Public ReadOnly Property Item(name As String) As T
            Get
                Dim index = IndexOf(name)
                Return If(index < 0, Nothing, Item(index))
            End Get
        End Property

        Public Function Add(item As T) As Integer
            Return List.Add(item)
        End Function

        Public Sub AddRange(newItems As IEnumerable(Of T))
            For Each it As T In newItems
                List.Add(it)
            Next
        End Sub

        Public Sub Insert(index As Integer, item As T)
            List.Insert(index, item)
        End Sub

        Public Sub Remove(item As T)
            If List.Contains(item) Then List.Remove(item)
        End Sub

        Public Function Contains(item As T) As Boolean
            Return List.Contains(item)
        End Function

        Public Function IndexOf(item As T) As Integer
            Return List.IndexOf(item)
        End Function

        ''' <summary>Whether an element of the name is held.</summary>
        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        ''' <summary>The position of the first element of the name, or -1.</summary>
        Public Function IndexOf(name As String) As Integer
            For i As Integer = 0 To List.Count - 1
                If String.Equals(Item(i).Name, name, StringComparison.Ordinal) Then Return i
            Next
            Return -1
        End Function

        Private Function GetTypedEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return InnerList.Cast(Of T)().GetEnumerator()
        End Function

        Protected Overrides Sub OnValidate(value As Object)
            If Not TypeOf value Is T Then Throw New ArgumentException("Not a " & GetType(T).Name, NameOf(value))
        End Sub

        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            Adopt(DirectCast(value, T))
            Changed()
        End Sub

        Protected Overrides Sub OnSetComplete(index As Integer, oldValue As Object, newValue As Object)
            Release(DirectCast(oldValue, T))
            Adopt(DirectCast(newValue, T))
            Changed()
        End Sub

        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            Release(DirectCast(value, T))
            Changed()
        End Sub

        Protected Overrides Sub OnClear()
            For Each it As T In InnerList
                Release(it)
            Next
        End Sub

        Protected Overrides Sub OnClearComplete()
            Changed()
        End Sub

        Private Sub Adopt(item As T)
            If _setsOwner OrElse item.Owner Is Nothing Then item.Owner = _owner
        End Sub

        Private Sub Release(item As T)
            If item.Owner Is _owner Then item.Owner = Nothing
        End Sub

        Private Sub Changed()
            If TypeOf _owner Is RibbonItem Then
                DirectCast(_owner, RibbonItem).LayoutChanged()
            ElseIf TypeOf _owner Is C1Ribbon Then
                DirectCast(_owner, C1Ribbon).RequestRebuild()
            ElseIf TypeOf _owner Is C1StatusBar Then
                DirectCast(_owner, C1StatusBar).RequestRebuild()
            End If
        End Sub
    End Class

    ''' <summary>The elements of a group, menu, toolbar ...</summary>
    Public Class RibbonItemCollectionBase
        Inherits RibbonCollectionBase(Of RibbonItem)

        Friend Sub New(owner As Object, setsOwner As Boolean)
            MyBase.New(owner, setsOwner)
        End Sub

        ''' <summary>Adds a button with the text (a combo box's entry).</summary>
        Public Overloads Function Add(text As String) As RibbonItem
            Dim button As New RibbonButton(text)
            Add(button)
            Return button
        End Function

        ''' <summary>Empties the collection and disposes of the elements it held.</summary>
        Public Sub ClearAndDisposeItems()
            Dim old = Me.ToList()
            Clear()
            For Each it As RibbonItem In old
                it.Dispose()
            Next
        End Sub
    End Class

    Public Class RibbonItemCollection
        Inherits RibbonItemCollectionBase

        Friend Sub New(owner As Object, Optional setsOwner As Boolean = True)
            MyBase.New(owner, setsOwner)
        End Sub
    End Class

    Public Class RibbonTabCollection
        Inherits RibbonCollectionBase(Of RibbonTab)

        Friend Sub New(owner As Object)
            MyBase.New(owner, True)
        End Sub
    End Class

    Public Class RibbonGroupCollection
        Inherits RibbonCollectionBase(Of RibbonGroup)

        Friend Sub New(owner As Object)
            MyBase.New(owner, True)
        End Sub
    End Class

End Namespace
