' Stand-in for the C1 command library (C1.Win.C1Command): commands held by a command holder and
' shown through command links on a toolbar (a WinForms ToolStrip inside the toolbar control) or in
' a command menu. A click on a link raises the command's Click.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1Command

    Public Enum VisualStyle
        Office2007Blue = 1
    End Enum

    Public Class ClickEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub ClickEventHandler(sender As Object, e As ClickEventArgs)

    ''' <summary>An action with its text, image and state; links show it.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class C1Command
        Inherits Component

        Private _text As String = ""
        Private _image As Image
        Private _enabled As Boolean = True
        Private _checked As Boolean
        Friend Event StateChanged As EventHandler

        Public Event Click As ClickEventHandler

        Public Property Name As String = ""
        ''' <summary>
        ''' ShortcutText is only stored and never reaches a ToolStrip item, so menus in this stub
        ''' show no shortcut beside the text, unlike C1 menus, which display it.
        ''' </summary>
        Public Property ShortcutText As String = ""
        ''' <summary>A click toggles Checked before Click is raised.</summary>
        Public Property CheckAutoToggle As Boolean

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                RaiseEvent StateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                RaiseEvent StateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                RaiseEvent StateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                RaiseEvent StateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub Invoke()
            If Not _enabled Then Return
            If CheckAutoToggle Then Checked = Not Checked
            RaiseEvent Click(Me, New ClickEventArgs())
        End Sub

        ''' <summary>The ToolStrip item that shows the command through a link.</summary>
        Friend Overridable Function CreateView(link As C1CommandLink) As ToolStripItem
            Dim v As New ToolStripButton()
            AddHandler v.Click, Sub(s, e) Invoke()
            Return v
        End Function

        Friend Overridable Sub SyncView(v As ToolStripItem, link As C1CommandLink)
            v.Text = If(String.IsNullOrEmpty(link.Text), _text, link.Text)
            v.Image = _image
            v.Enabled = _enabled
            v.DisplayStyle = If(_image IsNot Nothing AndAlso v.Text = "", ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText)
            If TypeOf v Is ToolStripButton Then DirectCast(v, ToolStripButton).Checked = _checked
            If TypeOf v Is ToolStripMenuItem Then DirectCast(v, ToolStripMenuItem).Checked = _checked
        End Sub
    End Class

    ''' <summary>A command that shows a control (a combo box, a text box ...) on the toolbar.</summary>
    Public Class C1CommandControl
        Inherits C1Command

        Public Property Control As Control

        Friend Overrides Function CreateView(link As C1CommandLink) As ToolStripItem
            If Control Is Nothing Then Return MyBase.CreateView(link)
            Return New ToolStripControlHost(Control)
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem, link As C1CommandLink)
            If TypeOf v Is ToolStripControlHost Then
                v.Enabled = Enabled
            Else
                MyBase.SyncView(v, link)
            End If
        End Sub
    End Class

    ''' <summary>A command that opens a menu of further links.</summary>
    Public Class C1CommandMenu
        Inherits C1Command

        Public Sub New()
            CommandLinks = New C1CommandLinks(Nothing)
        End Sub

        Public ReadOnly Property CommandLinks As C1CommandLinks
        Public Property HideNonRecentLinks As Boolean
        ''' <summary>
        ''' ShowToolTips is only stored; no item in this stub gets a tooltip, whereas C1 shows the
        ''' commands' tooltips when it is true.
        ''' </summary>
        Public Property ShowToolTips As Boolean

        Friend Overrides Function CreateView(link As C1CommandLink) As ToolStripItem
            Dim v As New ToolStripDropDownButton()
            AddHandler v.DropDownOpening, Sub(s, e)
                                              v.DropDownItems.Clear()
                                              For Each child In CommandLinks.Sorted()
                                                  If child.Command Is Nothing Then Continue For
                                                  Dim item As New ToolStripMenuItem()
                                                  Dim cmd = child.Command
                                                  AddHandler item.Click, Sub(s2, e2) cmd.Invoke()
                                                  cmd.SyncView(item, child)
                                                  v.DropDownItems.Add(item)
                                              Next
                                          End Sub
            v.DropDownItems.Add(New ToolStripMenuItem())
            Return v
        End Function
    End Class

    ''' <summary>Places a command on a toolbar or in a menu.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class C1CommandLink
        Inherits Component

        Private _command As C1Command

        Public Property Text As String = ""
        Public Property SortOrder As Integer
        ''' <summary>A separator stands before the link.</summary>
        Public Property Delimiter As Boolean

        Public Property Command As C1Command
            Get
                Return _command
            End Get
            Set(value As C1Command)
                _command = value
            End Set
        End Property
    End Class

    ''' <summary>The links of a toolbar or menu.</summary>
    Public Class C1CommandLinks
        Inherits Collection(Of C1CommandLink)

        Private ReadOnly _changed As Action

        Friend Sub New(changed As Action)
            _changed = changed
        End Sub

        Public Sub AddRange(links As C1CommandLink())
            For Each link In links
                Add(link)
            Next
        End Sub

        Friend Function Sorted() As IEnumerable(Of C1CommandLink)
            Return Me.OrderBy(Function(l) l.SortOrder).ToList()
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As C1CommandLink)
            MyBase.InsertItem(index, item)
            _changed?.Invoke()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _changed?.Invoke()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _changed?.Invoke()
        End Sub
    End Class

    ''' <summary>Holds the commands of a form.</summary>
    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Commands As New Collection(Of C1Command)
        Public Property Owner As Form

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A toolbar that shows its command links in order.</summary>
    Public Class C1ToolBar
        Inherits Control

        Private ReadOnly _strip As New ToolStrip() With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly _views As New List(Of Tuple(Of C1CommandLink, ToolStripItem))
        Private _layoutPending As Boolean

        Public Sub New()
            CommandLinks = New C1CommandLinks(AddressOf RequestLayout)
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property CommandLinks As C1CommandLinks
        Public Property CommandHolder As C1CommandHolder
        ''' <summary>
        ''' Movable is only stored here: the strip's grip is hidden and the toolbar cannot be
        ''' dragged, whereas the C1 toolbar lets the user move it when this is true.
        ''' </summary>
        Public Property Movable As Boolean = True
        ''' <summary>
        ''' The visual style is only stored, and the strip keeps the plain WinForms look; C1 paints
        ''' the toolbar in the chosen style.
        ''' </summary>
        Public Property VisualStyleBase As VisualStyle

        Private Sub RequestLayout()
            If _layoutPending OrElse Not IsHandleCreated Then Return
            _layoutPending = True
            BeginInvoke(New MethodInvoker(AddressOf BuildStrip))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            BuildStrip()
        End Sub

        Private Sub BuildStrip()
            _layoutPending = False
            For Each pair In _views
                RemoveHandler pair.Item1.Command.StateChanged, AddressOf CommandStateChanged
            Next
            _views.Clear()
            _strip.Items.Clear()
            For Each link In CommandLinks.Sorted()
                If link.Command Is Nothing Then Continue For
                If link.Delimiter AndAlso _strip.Items.Count > 0 Then _strip.Items.Add(New ToolStripSeparator())
                Dim v = link.Command.CreateView(link)
                link.Command.SyncView(v, link)
                _views.Add(Tuple.Create(link, v))
                AddHandler link.Command.StateChanged, AddressOf CommandStateChanged
                _strip.Items.Add(v)
            Next
            _strip.BringToFront()
        End Sub

        Private Sub CommandStateChanged(sender As Object, e As EventArgs)
            For Each pair In _views
                If pair.Item1.Command Is sender Then pair.Item1.Command.SyncView(pair.Item2, pair.Item1)
            Next
        End Sub
    End Class

End Namespace
