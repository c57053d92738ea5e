' Stand-in for the C1 ribbon library (C1.Win.C1Ribbon): the ribbon control. It shows a header strip
' (application menu, quick access toolbar, tabs, config toolbar) and a body strip with the selected
' tab's groups, and raises RibbonEvent for what its elements do.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1Ribbon

    Public Class C1Ribbon
        Inherits C1.Framework.XView
        Implements ISupportInitialize

        Private ReadOnly _tabs As RibbonTabCollection
        Private ReadOnly _header As New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly _body As New ToolStrip() With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .ImageScalingSize = New Size(32, 32)}
        Private _selectedTab As RibbonTab
        Private _minimized As Boolean
        Private _initializing As Boolean
        Private _rebuildPending As Boolean
        Private _qat As RibbonQat
        Private _applicationMenu As RibbonApplicationMenu
        Private _configToolBar As RibbonConfigToolBar
        Private _expandedHeight As Integer

        Public Sub New()
            _tabs = New RibbonTabCollection(Me)
            Dock = DockStyle.Top
            Height = 100
            Controls.Add(_body)
            Controls.Add(_header)
        End Sub

        Public Event RibbonEvent As RibbonEventHandler

        Public ReadOnly Property Tabs As RibbonTabCollection
            Get
                Return _tabs
            End Get
        End Property

        ''' <summary>The tab whose groups are shown (RibbonTab.Selected).</summary>
        Friend Property SelectedTab As RibbonTab
            Get
                If _selectedTab IsNot Nothing AndAlso _tabs.Contains(_selectedTab) AndAlso _selectedTab.Visible Then Return _selectedTab
                Return _tabs.FirstOrDefault(Function(t) t.Visible)
            End Get
            Set(value As RibbonTab)
                If value Is _selectedTab Then Return
                _selectedTab = value
                RequestRebuild()
            End Set
        End Property

        ''' <summary>Shows the tab headers only; the ribbon shrinks to them.</summary>
        Public Property Minimized As Boolean
            Get
                Return _minimized
            End Get
            Set(value As Boolean)
                If _minimized = value Then Return
                _minimized = value
                _body.Visible = Not value
                If value Then
                    _expandedHeight = Height
                    Height = _header.Height
                Else
                    Height = _expandedHeight
                End If
            End Set
        End Property

        ''' <summary>
        ''' AllowMinimize and AllowContextMenu are only stored, and nothing here reads them. In this
        ''' stub the user has no click or menu that minimizes the ribbon or opens a context menu on
        ''' it, and only code that sets Minimized changes it. The library's ribbon offers the user
        ''' both when these flags are True.
        ''' </summary>
        Public Property AllowMinimize As Boolean = True
        Public Property AllowContextMenu As Boolean = True
        Public ReadOnly Property ToolTipSettings As New RibbonToolTipSettings()

        ''' <summary>The names of the quick access toolbar's elements, separated by ";". Setting it
        ''' fills the toolbar with the ribbon's elements of those names; other entries are skipped.</summary>
        Public Property QatItemNames As String
            Get
                Return String.Join(";", Qat.Items.Cast(Of RibbonItem)().Select(Function(it) it.Name))
            End Get
            Set(value As String)
                Dim all = AllItems()
                Qat.Items.Clear()
                For Each itemName In If(value, "").Split(";"c)
                    Dim found = all.FirstOrDefault(Function(it) it.Name = itemName.Trim())
                    If found IsNot Nothing AndAlso Not Qat.Items.Contains(found) Then Qat.Items.Add(found)
                Next
            End Set
        End Property

        ''' <summary>
        ''' This is only stored, and the strips keep the default ToolStrip look in every style. The
        ''' library's ribbon paints itself in the chosen style.
        ''' </summary>
        Public Property VisualStyle As VisualStyle

        Public Property QatHolder As RibbonQat
            Get
                Return _qat
            End Get
            Set(value As RibbonQat)
                _qat = Hold(_qat, value)
            End Set
        End Property

        Public ReadOnly Property Qat As RibbonQat
            Get
                If _qat Is Nothing Then QatHolder = New RibbonQat()
                Return _qat
            End Get
        End Property

        Public Property ApplicationMenuHolder As RibbonApplicationMenu
            Get
                Return _applicationMenu
            End Get
            Set(value As RibbonApplicationMenu)
                _applicationMenu = Hold(_applicationMenu, value)
            End Set
        End Property

        Public ReadOnly Property ApplicationMenu As RibbonApplicationMenu
            Get
                If _applicationMenu Is Nothing Then ApplicationMenuHolder = New RibbonApplicationMenu()
                Return _applicationMenu
            End Get
        End Property

        Public Property ConfigToolBarHolder As RibbonConfigToolBar
            Get
                Return _configToolBar
            End Get
            Set(value As RibbonConfigToolBar)
                _configToolBar = Hold(_configToolBar, value)
            End Set
        End Property

        Public ReadOnly Property ConfigToolBar As RibbonConfigToolBar
            Get
                If _configToolBar Is Nothing Then ConfigToolBarHolder = New RibbonConfigToolBar()
                Return _configToolBar
            End Get
        End Property

        ''' <summary>Kept as set; these toolbars hold nothing to show.</summary>
        Public Property TopToolBarHolder As RibbonTopToolBar
        Public Property BottomToolBarHolder As RibbonBottomToolBar

        Private Function Hold(Of T As RibbonItem)(old As T, value As T) As T
            If old IsNot Nothing AndAlso old.Owner Is Me Then old.Owner = Nothing
            If value IsNot Nothing Then value.Owner = Me
            RequestRebuild()
            Return value
        End Function

        ''' <summary>Raises RibbonEvent; not while the designer initialises the ribbon.</summary>
        Friend Sub OnRibbonEvent(e As RibbonEventArgs)
            If _initializing Then Return
            RaiseEvent RibbonEvent(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            RequestRebuild()
        End Sub

        ''' <summary>Lays the strips out again once the current message is done.</summary>
        Friend Sub RequestRebuild()
            If _initializing OrElse _rebuildPending OrElse Not IsHandleCreated Then Return
            _rebuildPending = True
            BeginInvoke(New MethodInvoker(AddressOf Rebuild))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Rebuild()
        End Sub

        Private Sub Rebuild()
            _rebuildPending = False
            If IsDisposed Then Return
            Clear(_header)
            Clear(_body)
            If _applicationMenu IsNot Nothing AndAlso _applicationMenu.Visible Then
                _header.Items.Add(_applicationMenu.MakeView(False))
            End If
            If _qat IsNot Nothing AndAlso _qat.Visible Then
                For Each it As RibbonItem In _qat.Items
                    _header.Items.Add(it.MakeView(False))
                Next
                If _qat.Items.Count > 0 Then _header.Items.Add(New ToolStripSeparator())
            End If
            Dim selected = SelectedTab
            For Each ribbonTab As RibbonTab In _tabs
                _header.Items.Add(ribbonTab.MakeView(False))
            Next
            If _configToolBar IsNot Nothing AndAlso _configToolBar.Visible Then
                For Each it As RibbonItem In _configToolBar.Items.Reverse()
                    Dim v = it.MakeView(False)
                    v.Alignment = ToolStripItemAlignment.Right
                    _header.Items.Add(v)
                Next
            End If
            If selected Is Nothing Then Return
            For Each group As RibbonGroup In selected.Groups
                If Not group.Visible Then Continue For
                _body.Items.Add(New ToolStripLabel(group.Text) With {.Font = New Font(_body.Font, FontStyle.Bold), .Enabled = group.Enabled})
                AddInline(group.Items, group.Enabled)
                If group.HasLauncherButton Then
                    Dim launcher As New ToolStripButton("...") With {.Enabled = group.Enabled}
                    Dim owner = group
                    AddHandler launcher.Click, Sub(s, e) owner.OnDialogLauncherClick()
                    _body.Items.Add(launcher)
                End If
                _body.Items.Add(New ToolStripSeparator())
            Next
        End Sub

        ''' <summary>Adds the views of a group's elements; toolbars lay their own elements out in line.</summary>
        Private Sub AddInline(items As IEnumerable(Of RibbonItem), enabled As Boolean)
            For Each it As RibbonItem In items
                If TypeOf it Is RibbonToolBar Then
                    If it.Visible Then AddInline(DirectCast(it, RibbonToolBar).Items, enabled AndAlso it.Enabled)
                    Continue For
                End If
                Dim v = it.MakeView(False)
                If Not enabled Then v.Enabled = False
                _body.Items.Add(v)
            Next
        End Sub

        Private Shared Sub Clear(strip As ToolStrip)
            For Each v As ToolStripItem In strip.Items.Cast(Of ToolStripItem).ToList()
                v.Dispose()
            Next
            strip.Items.Clear()
        End Sub

        ''' <summary>Finds the enabled element whose shortcut the keys are.</summary>
        Friend Function FindShortcut(keys As Keys) As RibbonItem
            Return AllItems().FirstOrDefault(Function(b) b.ShortcutKeys = keys AndAlso b.Enabled AndAlso b.Visible)
        End Function

        ''' <summary>Every element of the tabs, the application menu and the quick access toolbar.</summary>
        Private Function AllItems() As List(Of RibbonItem)
            Dim all As New List(Of RibbonItem)
            For Each ribbonTab As RibbonTab In _tabs
                For Each group As RibbonGroup In ribbonTab.Groups
                    Collect(group.Items, all)
                Next
            Next
            If _applicationMenu IsNot Nothing Then
                Collect(_applicationMenu.LeftPaneItems, all)
                Collect(_applicationMenu.RightPaneItems, all)
            End If
            If _qat IsNot Nothing Then Collect(_qat.Items, all)
            Return all
        End Function

        Private Shared Sub Collect(items As IEnumerable(Of RibbonItem), all As List(Of RibbonItem))
            For Each it As RibbonItem In items
                all.Add(it)
                If TypeOf it Is RibbonDropDownBase Then Collect(DirectCast(it, RibbonDropDownBase).Items, all)
                If TypeOf it Is RibbonToolBar Then Collect(DirectCast(it, RibbonToolBar).Items, all)
            Next
        End Sub
    End Class

    Public Class RibbonToolTipSettings
        Public Property MaximumWidth As Integer
    End Class

    ''' <summary>The status bar of a ribbon form: elements on the left and on the right.</summary>
    Public Class C1StatusBar
        Inherits C1.Framework.XView
        Implements ISupportInitialize

        Private ReadOnly _left As RibbonItemCollection
        Private ReadOnly _right As RibbonItemCollection
        Private ReadOnly _strip As New StatusStrip() With {.Dock = DockStyle.Fill, .SizingGrip = False}
        Private _initializing As Boolean
        Private _rebuildPending As Boolean

        Public Sub New()
            _left = New RibbonItemCollection(Me)
            _right = New RibbonItemCollection(Me)
            Dock = DockStyle.Bottom
            Height = 22
            Controls.Add(_strip)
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

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            RequestRebuild()
        End Sub

        Friend Sub RequestRebuild()
            If _initializing OrElse _rebuildPending OrElse Not IsHandleCreated Then Return
            _rebuildPending = True
            BeginInvoke(New MethodInvoker(AddressOf Rebuild))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Rebuild()
        End Sub

        Private Sub Rebuild()
            _rebuildPending = False
            If IsDisposed Then Return
            For Each v As ToolStripItem In _strip.Items.Cast(Of ToolStripItem).ToList()
                v.Dispose()
            Next
            _strip.Items.Clear()
            For Each it As RibbonItem In _left
                _strip.Items.Add(it.MakeView(False))
            Next
            For Each it As RibbonItem In _right.Reverse()
                Dim v = it.MakeView(False)
                v.Alignment = ToolStripItemAlignment.Right
                _strip.Items.Add(v)
            Next
        End Sub
    End Class

    ''' <summary>A form that holds a ribbon; its ribbon buttons answer their shortcut keys.</summary>
    Public Class C1RibbonForm
        Inherits Form

        Private _visualStyle As VisualStyle

        ' Raised when VisualStyle takes another value.
        Public Event VisualStyleChanged As EventHandler

        ''' <summary>
        ''' Setting this only raises VisualStyleChanged, and the form keeps its look. In the
        ''' library, the ribbon form is drawn in the chosen style.
        ''' </summary>
        Public Property VisualStyle As VisualStyle
            Get
                Return _visualStyle
            End Get
            Set(value As VisualStyle)
                If value <> _visualStyle Then
                    _visualStyle = value
                    RaiseEvent VisualStyleChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property
        Public Property VisualStyleHolder As VisualStyle

        ''' <summary>The colour of the form's working area.</summary>
        Public Property BackgroundColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            For Each ribbon In Controls.OfType(Of C1Ribbon)()
                Dim button = ribbon.FindShortcut(keyData)
                If button IsNot Nothing Then
                    button.ViewClicked()
                    Return True
                End If
            Next
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

End Namespace
