' Stand-in for the C1 ribbon library (C1.Win.C1Ribbon): tabs, groups, the application menu, the
' quick access toolbar and the other toolbars that the ribbon holds.
Imports System.Windows.Forms

Namespace C1.Win.C1Ribbon

    Public Enum SupportedGroupSizing
        None = 0
        TextAlwaysVisible = 1
    End Enum

    Public Enum VisualStyle
        Custom = 0
        Office2007Blue = 1
        Office2007Black = 2
        Office2007Silver = 3
        Office2010Blue = 4
        Office2010Black = 5
        Office2010Silver = 6
    End Enum

    ''' <summary>A group of a tab: a titled row of elements.</summary>
    Public Class RibbonGroup
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>The group shows a button that raises DialogLauncherClick.</summary>
        Public Property HasLauncherButton As Boolean
        Public Property Image As System.Drawing.Image

        Public Event DialogLauncherClick As EventHandler

        Friend Sub OnDialogLauncherClick()
            RaiseEvent DialogLauncherClick(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A tab of the ribbon; the selected tab's groups are shown.</summary>
    Public Class RibbonTab
        Inherits RibbonItem

        Private ReadOnly _groups As RibbonGroupCollection

        Public Sub New()
            _groups = New RibbonGroupCollection(Me)
        End Sub

        Public ReadOnly Property Groups As RibbonGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Dim r = Ribbon
                Return r IsNot Nothing AndAlso r.SelectedTab Is Me
            End Get
            Set(value As Boolean)
                Dim r = Ribbon
                If value AndAlso r IsNot Nothing Then r.SelectedTab = Me
            End Set
        End Property

        Friend Overrides Sub ViewClicked()
            Selected = True
        End Sub

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If TypeOf v Is ToolStripButton Then DirectCast(v, ToolStripButton).Checked = Selected
        End Sub
    End Class

    ''' <summary>The menu behind the ribbon's first button: left pane, right pane and bottom row.</summary>
    Public Class RibbonApplicationMenu
        Inherits RibbonItem

        Private ReadOnly _left As RibbonItemCollection
        Private ReadOnly _right As RibbonItemCollection
        Private ReadOnly _bottom As RibbonItemCollection

        Public Sub New()
            _left = New RibbonItemCollection(Me)
            _right = New RibbonItemCollection(Me)
            _bottom = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property LeftPaneItems As RibbonItemCollection
            Get
                Return _left
            End Get
        End Property

        Public ReadOnly Property RightPaneItems As RibbonItemCollection
            Get
                Return _right
            End Get
        End Property

        Public ReadOnly Property BottomPaneItems As RibbonItemCollection
            Get
                Return _bottom
            End Get
        End Property

        Public Property DropDownWidth As Integer
        ''' <summary>
        ''' DropDownWidth and Win7Look are only stored. The menu is always a plain drop-down of the
        ''' left, right and bottom panes in turn, with separators between them. In the library,
        ''' DropDownWidth sets the menu's width and Win7Look changes how the menu is drawn.
        ''' </summary>
        Public Property Win7Look As Boolean

        ''' <summary>The menu is about to open; its handlers may still change the panes.</summary>
        Public Event DropDown As EventHandler

        Private Iterator Function PaneItems() As IEnumerable(Of RibbonItem)
            For Each it As RibbonItem In _left
                Yield it
            Next
            If _right.Count > 0 Then
                Yield New RibbonSeparator()
                For Each it As RibbonItem In _right
                    Yield it
                Next
            End If
            If _bottom.Count > 0 Then
                Yield New RibbonSeparator()
                For Each it As RibbonItem In _bottom
                    Yield it
                Next
            End If
        End Function

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As New ToolStripDropDownButton() With {.ShowDropDownArrow = False}
            FillDropDown(v.DropDownItems, PaneItems())
            AddHandler v.DropDownOpening, Sub(s, e)
                                              RaiseEvent DropDown(Me, EventArgs.Empty)
                                              FillDropDown(v.DropDownItems, PaneItems())
                                          End Sub
            Return v
        End Function
    End Class

    ''' <summary>The quick access toolbar; its elements usually stand in a group as well.</summary>
    Public Class RibbonQat
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection
        Private ReadOnly _menuItems As RibbonItemCollection

        Public Sub New()
            _items = New RibbonItemCollection(Me, False)
            _menuItems = New RibbonItemCollection(Me, False)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>The elements offered in the toolbar's menu.</summary>
        Public ReadOnly Property MenuItems As RibbonItemCollection
            Get
                Return _menuItems
            End Get
        End Property

        ''' <summary>The designer's name for Items.</summary>
        Public ReadOnly Property ItemLinks As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>The designer's name for MenuItems.</summary>
        Public ReadOnly Property HotItemLinks As RibbonItemCollection
            Get
                Return _menuItems
            End Get
        End Property
    End Class

    Public Class RibbonConfigToolBar
        Inherits RibbonToolBar
    End Class

    Public Class RibbonTopToolBar
        Inherits RibbonToolBar
    End Class

    Public Class RibbonBottomToolBar
        Inherits RibbonToolBar
    End Class

End Namespace
