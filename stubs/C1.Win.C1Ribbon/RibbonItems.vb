' Stand-in for the C1 ribbon library (C1.Win.C1Ribbon): buttons, toggles, check boxes, menus, combo
' and text boxes, galleries and the other elements that the ribbon, its groups and its menus hold.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1Ribbon

    Public Enum RibbonComboBoxStyle
        DropDown = 0
        DropDownList = 1
    End Enum

    Public Class RibbonButton
        Inherits RibbonItem

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property AllowSelection As Boolean = True
    End Class

    ''' <summary>A button that stays pressed; in a RibbonToggleGroup only one is pressed.</summary>
    Public Class RibbonToggleButton
        Inherits RibbonButton

        Private _pressed As Boolean
        Private _smallPressedImage As Image
        Private _largePressedImage As Image

        Public Event PressedButtonChanged As EventHandler

        Public Property SmallPressedImage As Image
            Get
                Return _smallPressedImage
            End Get
            Set(value As Image)
                _smallPressedImage = value
                SyncViews()
            End Set
        End Property

        Public Property LargePressedImage As Image
            Get
                Return _largePressedImage
            End Get
            Set(value As Image)
                _largePressedImage = value
                SyncViews()
            End Set
        End Property

        ''' <summary>While pressed, the pressed image (if any) shows.</summary>
        Friend Overrides Function ViewImage() As Image
            If _pressed Then
                Dim pressedImage = If(_smallPressedImage, _largePressedImage)
                If pressedImage IsNot Nothing Then Return pressedImage
            End If
            Return MyBase.ViewImage()
        End Function

        Public Property Pressed As Boolean
            Get
                Return _pressed
            End Get
            Set(value As Boolean)
                If _pressed = value Then Return
                _pressed = value
                If value AndAlso TypeOf Owner Is RibbonToggleGroup Then
                    For Each other As RibbonItem In DirectCast(Owner, RibbonToggleGroup).Items
                        If other IsNot Me AndAlso TypeOf other Is RibbonToggleButton Then DirectCast(other, RibbonToggleButton).Pressed = False
                    Next
                End If
                RaiseEvent PressedButtonChanged(Me, EventArgs.Empty)
                SyncViews()
            End Set
        End Property

        Friend Overrides Sub ViewClicked()
            If Not Enabled Then Return
            If TypeOf Owner Is RibbonToggleGroup Then Pressed = True Else Pressed = Not Pressed
            MyBase.ViewClicked()
        End Sub

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If TypeOf v Is ToolStripButton Then DirectCast(v, ToolStripButton).Checked = _pressed
            If TypeOf v Is ToolStripMenuItem Then DirectCast(v, ToolStripMenuItem).Checked = _pressed
        End Sub
    End Class

    Public Class RibbonCheckBox
        Inherits RibbonButton

        Private _checked As Boolean

        Public Event CheckedChanged As EventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
                SyncViews()
            End Set
        End Property

        Friend Overrides Sub ViewClicked()
            If Not Enabled Then Return
            Checked = Not Checked
            MyBase.ViewClicked()
        End Sub

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If TypeOf v Is ToolStripButton Then DirectCast(v, ToolStripButton).Checked = _checked
            If TypeOf v Is ToolStripMenuItem Then DirectCast(v, ToolStripMenuItem).Checked = _checked
        End Sub
    End Class

    Public Class RibbonSeparator
        Inherits RibbonItem

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Return New ToolStripSeparator()
        End Function
    End Class

    Public Class RibbonLabel
        Inherits RibbonItem

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Return New ToolStripLabel()
        End Function
    End Class

    ''' <summary>An element that opens a drop-down of further elements.</summary>
    Public MustInherit Class RibbonDropDownBase
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Protected Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' This stub stores DropDownWidth but never reads it, so a drop-down's width is left to the
        ''' ToolStrip item. In the library, this property sets the width of the drop-down.
        ''' </summary>
        Public Property DropDownWidth As Integer

        ''' <summary>The drop-down is about to open; its handlers may still change the elements.</summary>
        Public Event DropDown As EventHandler

        Friend Sub OnDropDown()
            RaiseEvent DropDown(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The elements that the drop-down shows.</summary>
        Friend Overridable Function DropDownItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If inMenu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            FillDropDown(v.DropDownItems, DropDownItems())
            AddHandler v.DropDownOpening, Sub(s, e)
                                              OnDropDown()
                                              FillDropDown(v.DropDownItems, DropDownItems())
                                          End Sub
            Return v
        End Function
    End Class

    Public Class RibbonMenu
        Inherits RibbonDropDownBase
    End Class

    ''' <summary>A button with a drop-down beside it: the button part clicks, the arrow opens.</summary>
    Public Class RibbonSplitButton
        Inherits RibbonDropDownBase

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            If inMenu Then
                Dim m = DirectCast(MyBase.CreateView(True), ToolStripMenuItem)
                AddHandler m.Click, Sub(s, e) ViewClicked()
                Return m
            End If
            Dim v As New ToolStripSplitButton()
            FillDropDown(v.DropDownItems, Items)
            AddHandler v.DropDownOpening, Sub(s, e)
                                              OnDropDown()
                                              FillDropDown(v.DropDownItems, Items)
                                          End Sub
            AddHandler v.ButtonClick, Sub(s, e) ViewClicked()
            Return v
        End Function
    End Class

    ''' <summary>Elements shown in a row inside a group.</summary>
    Public Class RibbonToolBar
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
    End Class

    ''' <summary>Toggle buttons of which one at a time is pressed.</summary>
    Public Class RibbonToggleGroup
        Inherits RibbonToolBar
    End Class

    ''' <summary>A row of a list (the application menu's recent works): its elements side by side.</summary>
    Public Class RibbonListItem
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public Sub New(item As RibbonItem)
            Me.New()
            _items.Add(item)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property AllowSelection As Boolean = True

        Friend Overrides Sub ViewClicked()
            If AllowSelection Then MyBase.ViewClicked()
        End Sub

        ''' <summary>The row shows its first element's text; its other buttons open beside it.</summary>
        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            If _items.Count > 0 AndAlso TypeOf _items(0) Is RibbonSeparator Then Return New ToolStripSeparator()
            Dim v As New ToolStripMenuItem()
            AddHandler v.Click, Sub(s, e) ViewClicked()
            For i As Integer = 1 To _items.Count - 1
                v.DropDownItems.Add(_items(i).MakeView(True))
            Next
            Return v
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If _items.Count > 0 AndAlso Not TypeOf v Is ToolStripSeparator Then
                v.Text = _items(0).Text
                If v.Image Is Nothing Then v.Image = If(_items(0).SmallImage, _items(0).LargeImage)
                v.Enabled = Enabled AndAlso AllowSelection
            End If
        End Sub
    End Class

    ''' <summary>A box with a label, an edit field and a drop-down list of buttons.</summary>
    Public Class RibbonComboBox
        Inherits RibbonDropDownBase

        Private _selectedIndex As Integer = -1
        Private _syncing As Boolean

        Public Event SelectedIndexChanged As EventHandler
        Public Property DropDownStyle As RibbonComboBoxStyle
        Public Property Label As String = ""
        Public Property LabelWidth As Integer
        Public Property TextAreaWidth As Integer
        Public Property MaxDropDownItems As Integer = 8

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(value))
                If _selectedIndex = value Then Return
                _selectedIndex = value
                If value >= 0 Then Text = Items(value).Text
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                RaiseRibbonEvent(RibbonEventType.SelectedIndexChanged)
                SyncViews()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseRibbonEvent(RibbonEventType.TextChanged)
        End Sub

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim box As New ComboBox()
            box.DropDownStyle = If(DropDownStyle = RibbonComboBoxStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            box.Width = If(TextAreaWidth > 0, TextAreaWidth, 120)
            box.MaxDropDownItems = Math.Max(1, MaxDropDownItems)
            Dim host As New ToolStripControlHost(LabeledPanel(Label, LabelWidth, box))
            AddHandler box.DropDown, Sub(s, e) FillBox(box)
            AddHandler box.SelectionChangeCommitted, Sub(s, e) If box.SelectedIndex >= 0 AndAlso box.SelectedIndex < Items.Count Then SelectedIndex = box.SelectedIndex
            AddHandler box.TextChanged, Sub(s, e) If box.DropDownStyle = ComboBoxStyle.DropDown AndAlso Not _syncing Then Text = box.Text
            Return host
        End Function

        Private Sub FillBox(box As ComboBox)
            Dim wasSyncing = _syncing
            _syncing = True
            Try
                box.Items.Clear()
                For Each it As RibbonItem In Items
                    box.Items.Add(it.Text)
                Next
                If _selectedIndex < box.Items.Count Then box.SelectedIndex = _selectedIndex
                If box.DropDownStyle = ComboBoxStyle.DropDown AndAlso box.Text <> Text Then box.Text = Text
            Finally
                _syncing = wasSyncing
            End Try
        End Sub

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            Dim box = TryCast(FindEdit(v), ComboBox)
            If box IsNot Nothing Then FillBox(box)
        End Sub

        ''' <summary>A label before an edit control, as the ribbon's boxes show it.</summary>
        Friend Shared Function LabeledPanel(labelText As String, labelWidth As Integer, edit As Control) As Control
            Dim panel As New FlowLayoutPanel() With {.AutoSize = True, .WrapContents = False, .BackColor = Color.Transparent, .Margin = Padding.Empty}
            If Not String.IsNullOrEmpty(labelText) Then
                Dim lbl As New Label() With {.Text = labelText, .AutoSize = labelWidth <= 0, .TextAlign = ContentAlignment.MiddleLeft}
                If labelWidth > 0 Then lbl.Width = labelWidth
                panel.Controls.Add(lbl)
            End If
            panel.Controls.Add(edit)
            Return panel
        End Function

        Friend Shared Function FindEdit(v As ToolStripItem) As Control
            Dim host = TryCast(v, ToolStripControlHost)
            If host Is Nothing Then Return Nothing
            Return host.Control.Controls.Cast(Of Control)().LastOrDefault()
        End Function
    End Class

    ''' <summary>A combo box that lists the installed font families.</summary>
    Public Class RibbonFontComboBox
        Inherits RibbonComboBox

        Public Sub New()
            For Each family In FontFamily.Families
                Items.Add(New RibbonButton(family.Name))
            Next
        End Sub
    End Class

    ''' <summary>A labelled text box; Enter or leaving the box commits its value.</summary>
    Public Class RibbonTextBox
        Inherits RibbonItem

        Private _committed As String = ""
        Private _syncing As Boolean

        Public Property Label As String = ""
        Public Property LabelWidth As Integer
        Public Property TextAreaWidth As Integer
        Public Property MaxLength As Integer = 32767

        Public Event KeyDown As KeyEventHandler
        ''' <summary>The text was committed (Enter, or leaving the box after a change).</summary>
        Public Event ChangeCommitted As EventHandler

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseRibbonEvent(RibbonEventType.TextChanged)
        End Sub

        Private Sub Commit()
            If _committed = Text Then Return
            _committed = Text
            RaiseEvent ChangeCommitted(Me, EventArgs.Empty)
            RaiseRibbonEvent(RibbonEventType.ValueChanged)
        End Sub

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim box As New TextBox() With {.Width = If(TextAreaWidth > 0, TextAreaWidth, 100), .MaxLength = MaxLength}
            AddHandler box.TextChanged, Sub(s, e) If Not _syncing Then Text = box.Text
            AddHandler box.KeyDown, Sub(s, e)
                                        RaiseEvent KeyDown(Me, e)
                                        If e.KeyCode = Keys.Enter AndAlso Not e.Handled Then Commit() : e.SuppressKeyPress = True
                                    End Sub
            AddHandler box.Leave, Sub(s, e) Commit()
            Return New ToolStripControlHost(RibbonComboBox.LabeledPanel(Label, LabelWidth, box))
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            Dim box = TryCast(RibbonComboBox.FindEdit(v), TextBox)
            If box Is Nothing OrElse box.Text = Text Then Return
            _syncing = True
            Try
                box.Text = Text
            Finally
                _syncing = False
            End Try
        End Sub
    End Class

    Public Class RibbonTrackBar
        Inherits RibbonItem

        Private _value As Integer

        ''' <summary>The user moved the slider.</summary>
        Public Event Scroll As EventHandler
        Public Event MouseUp As MouseEventHandler
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
        Public Property StepFrequency As Integer = 1

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                value = Math.Max(Minimum, Math.Min(Maximum, value))
                If _value = value Then Return
                _value = value
                RaiseRibbonEvent(RibbonEventType.ValueChanged)
                SyncViews()
            End Set
        End Property

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim bar As New TrackBar() With {.AutoSize = False, .Height = 24, .Width = 100, .TickStyle = TickStyle.None}
            AddHandler bar.Scroll, Sub(s, e)
                                       Value = bar.Value
                                       RaiseEvent Scroll(Me, EventArgs.Empty)
                                   End Sub
            AddHandler bar.MouseUp, Sub(s, e) RaiseEvent MouseUp(Me, e)
            Return New ToolStripControlHost(bar)
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            Dim bar = TryCast(DirectCast(v, ToolStripControlHost).Control, TrackBar)
            If bar Is Nothing Then Return
            bar.Minimum = Minimum
            bar.Maximum = Math.Max(Minimum, Maximum)
            bar.TickFrequency = Math.Max(1, StepFrequency)
            bar.Value = _value
        End Sub
    End Class

    Public Class RibbonProgressBar
        Inherits RibbonItem

        Private _value As Integer

        Public Property Maximum As Integer = 100
        Public Property [Step] As Integer = 10

        ''' <summary>Advances the value by Step.</summary>
        Public Sub PerformStep()
            Value = _value + [Step]
        End Sub

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                _value = Math.Max(0, Math.Min(Maximum, value))
                SyncViews()
            End Set
        End Property

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Return New ToolStripProgressBar()
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            Dim bar = DirectCast(v, ToolStripProgressBar)
            bar.Maximum = Math.Max(0, Maximum)
            bar.Value = _value
        End Sub
    End Class

    ''' <summary>An entry of a gallery; a click selects it in its gallery.</summary>
    Public Class RibbonGalleryItem
        Inherits RibbonButton

        Friend Overrides Sub ViewClicked()
            If Not Enabled Then Return
            Dim gallery = TryCast(Owner, RibbonGallery)
            If gallery IsNot Nothing Then gallery.SelectedIndex = gallery.Items.IndexOf(Me)
            MyBase.ViewClicked()
        End Sub
    End Class

    ''' <summary>A drop-down of entries of which one is selected.</summary>
    Public Class RibbonGallery
        Inherits RibbonDropDownBase

        Private _selectedIndex As Integer = -1
        Private ReadOnly _menuItems As RibbonItemCollection

        Public Sub New()
            _menuItems = New RibbonItemCollection(Me)
        End Sub

        ''' <summary>
        ''' This stub stores ItemSize and VisibleItems but never reads them, because the gallery's
        ''' entries open as an ordinary drop-down menu. In the library, the entries appear as a grid
        ''' of tiles of this size.
        ''' </summary>
        Public Property ItemSize As Size
        Public Property VisibleItems As Integer

        ''' <summary>Elements below the entries of the drop-down.</summary>
        Public ReadOnly Property MenuItems As RibbonItemCollection
            Get
                Return _menuItems
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(value))
                If _selectedIndex = value Then Return
                _selectedIndex = value
                RaiseRibbonEvent(RibbonEventType.SelectedIndexChanged)
            End Set
        End Property

        Friend Overrides Function DropDownItems() As IEnumerable(Of RibbonItem)
            If _menuItems.Count = 0 Then Return Items
            Return Items.Concat({New RibbonSeparator()}).Concat(_menuItems)
        End Function
    End Class

    ''' <summary>A button that applies its colour; its drop-down offers colours to choose from.</summary>
    Public Class RibbonColorPicker
        Inherits RibbonDropDownBase

        Private _color As Color = Color.Black
        Private _palette As List(Of RibbonItem)

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                SyncViews()
            End Set
        End Property

        Friend Overrides Function DropDownItems() As IEnumerable(Of RibbonItem)
            If _palette Is Nothing Then
                _palette = New List(Of RibbonItem)()
                ' This stub's drop-down offers only these eight fixed colours and a "..." entry
                ' that opens the standard colour dialog. The library's picker instead shows grids
                ' of theme and standard colours.
                For Each c In {Color.Black, Color.White, Color.Red, Color.Green, Color.Blue, Color.Yellow, Color.Orange, Color.Gray}
                    _palette.Add(New ColorEntry(Me, c))
                Next
                _palette.Add(New ColorEntry(Me, Color.Empty))
            End If
            Return Items.Concat(_palette)
        End Function

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            If inMenu Then
                Dim m = DirectCast(MyBase.CreateView(True), ToolStripMenuItem)
                AddHandler m.Click, Sub(s, e) ViewClicked()
                Return m
            End If
            Dim v As New ToolStripSplitButton()
            FillDropDown(v.DropDownItems, DropDownItems())
            AddHandler v.ButtonClick, Sub(s, e) ViewClicked()
            Return v
        End Function

        ''' <summary>One colour of the drop-down; Color.Empty asks through the colour dialog.</summary>
        Private Class ColorEntry
            Inherits RibbonButton

            Private ReadOnly _entryColor As Color

            Public Sub New(picker As RibbonColorPicker, entryColor As Color)
                Owner = picker
                _entryColor = entryColor
                Name = picker.Name & "." & If(entryColor.IsEmpty, "More", entryColor.Name)
                Text = If(entryColor.IsEmpty, "...", entryColor.Name)
            End Sub

            Friend Overrides Sub ViewClicked()
                Dim picker = DirectCast(Owner, RibbonColorPicker)
                Dim chosen = _entryColor
                If chosen.IsEmpty Then
                    Using dlg As New ColorDialog() With {.Color = picker.Color}
                        If dlg.ShowDialog() <> DialogResult.OK Then Return
                        chosen = dlg.Color
                    End Using
                End If
                picker.Color = chosen
                RaiseRibbonEvent(RibbonEventType.SelectedIndexChanged)
            End Sub
        End Class
    End Class

End Namespace
