' Stand-in for TX Text Control: the selection, the input format, paragraph formats and formatting
' styles, read from and applied to the RichTextBox that holds the text. Font sizes are in twips
' (twentieths of a point), as the callers count them.
Imports System.Collections
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

''' <summary>A range of the text. Read from a control it stands on the control's selection; its setters act on the text.</summary>
Public Class Selection
    Friend Body As TextBody
    Private _Start As Integer
    Private _Length As Integer
    Private _Culture As CultureInfo = CultureInfo.CurrentCulture

    Friend Sub New(ByVal body As TextBody)
        Me.Body = body
        _Start = body.Box.SelectionStart
        ' The selected text's length: Mono's SelectionLength counts a selected line end twice.
        _Length = body.Box.SelectedText.Length
    End Sub

    Public Sub New(ByVal start As Integer, ByVal length As Integer)
        _Start = start
        _Length = length
    End Sub

    ''' <summary>A fresh view of the body's current selection.</summary>
    Friend Shared Function Current(ByVal body As TextBody) As Selection
        Return New Selection(body)
    End Function

    Private ReadOnly Property Box As RichTextBox
        Get
            Return Body.Box
        End Get
    End Property

    ''' <summary>Selects this range in the text before a format is read or applied.</summary>
    Private Sub Apply()
        If Body IsNot Nothing Then Box.Select(Math.Min(_Start, Box.TextLength), _Length)
    End Sub

    ''' <summary>The first selected character, counted from 0; -1 sets the end of the text.</summary>
    Public Property Start As Integer
        Get
            Return _Start
        End Get
        Set(value As Integer)
            If Body IsNot Nothing AndAlso (value < 0 OrElse value > Box.TextLength) Then value = Box.TextLength
            _Start = Math.Max(0, value)
            _Length = 0
            Apply()
        End Set
    End Property

    Public Property Length As Integer
        Get
            Return _Length
        End Get
        Set(value As Integer)
            If Body IsNot Nothing Then
                If value < 0 Then value = Box.TextLength - _Start
                value = Math.Min(value, Box.TextLength - _Start)
            End If
            _Length = Math.Max(0, value)
            Apply()
        End Set
    End Property

    Public Property Text As String
        Get
            If Body Is Nothing Then Return ""
            Apply()
            Return Box.SelectedText.Replace(vbLf, vbCrLf)
        End Get
        Set(value As String)
            If Body Is Nothing Then Return
            Apply()
            Box.SelectedText = If(value, "").Replace(vbCrLf, vbLf)
            _Start = Box.SelectionStart
            _Length = 0
        End Set
    End Property

    Public Property FontName As String
        Get
            Apply()
            Return If(Box.SelectionFont Is Nothing, Box.Font.Name, Box.SelectionFont.Name)
        End Get
        Set(value As String)
            Apply()
            Formats.SetFont(Box, value, Nothing, Nothing)
        End Set
    End Property

    Public Property FontSize As Integer
        Get
            Apply()
            Return CInt(If(Box.SelectionFont Is Nothing, Box.Font.SizeInPoints, Box.SelectionFont.SizeInPoints) * 20)
        End Get
        Set(value As Integer)
            Apply()
            Formats.SetFont(Box, Nothing, Math.Max(1, value / 20.0F), Nothing)
        End Set
    End Property

    Public Property TextBackColor As Color
        Get
            Apply()
            Return Box.SelectionBackColor
        End Get
        Set(value As Color)
            Apply()
            Box.SelectionBackColor = If(value.A = 0, Box.BackColor, value)
        End Set
    End Property

    Public Property Culture As CultureInfo
        Get
            Return _Culture
        End Get
        Set(value As CultureInfo)
            ' The culture is only kept on this object and is never given to the selected text,
            ' while TX Text Control applies it to that text.
            _Culture = value
        End Set
    End Property

    Public ReadOnly Property ParagraphFormat As ParagraphFormat
        Get
            Return New ParagraphFormat(Body, Me)
        End Get
    End Property

    Public ReadOnly Property SectionFormat As SectionFormat
        Get
            Return Body.Document.SectionFormat
        End Get
    End Property

    Public Sub IncreaseIndent()
        Apply()
        Box.SelectionIndent += Units.TwipsToPixels(Formats.IndentStep)
    End Sub

    Public Sub DecreaseIndent()
        Apply()
        Box.SelectionIndent = Math.Max(0, Box.SelectionIndent - Units.TwipsToPixels(Formats.IndentStep))
    End Sub

    ''' <summary>Puts the data in place of the selected text.</summary>
    Public Sub Load(ByVal text As String, ByVal stringStreamType As StringStreamType)
        Apply()
        Body.LoadString(text, stringStreamType, True)
    End Sub

    Public Sub Load(ByVal data As Byte(), ByVal binaryStreamType As BinaryStreamType)
        Apply()
        Body.LoadBytes(data, Formats.ToStreamType(binaryStreamType), True)
    End Sub

    Public Sub Save(ByRef text As String, ByVal stringStreamType As StringStreamType)
        Apply()
        text = Body.SaveString(stringStreamType, True)
    End Sub

    Public Sub Save(ByRef data As Byte(), ByVal binaryStreamType As BinaryStreamType)
        Apply()
        data = Body.SaveBytes(Formats.ToStreamType(binaryStreamType), True)
    End Sub
End Class

''' <summary>The format of a paragraph, or of the paragraphs of a selection.</summary>
Public Class ParagraphFormat
    Private ReadOnly _Body As TextBody
    Private ReadOnly _Select As Action

    Friend Sub New(ByVal body As TextBody, ByVal selection As Selection)
        _Body = body
        _Select = Sub()
                      If selection IsNot Nothing Then body.Box.Select(selection.Start, selection.Length)
                  End Sub
    End Sub

    Friend Sub New(ByVal body As TextBody, ByVal start As Integer, ByVal length As Integer)
        _Body = body
        _Select = Sub() body.Box.Select(start, length)
    End Sub

    Private Function Box() As RichTextBox
        _Select()
        Return _Body.Box
    End Function

    ''' <summary>Tab positions in twips.</summary>
    Public Property TabPositions As Integer()
        Get
            Return Box().SelectionTabs.Select(Function(p) Units.PixelsToTwips(p)).ToArray()
        End Get
        Set(value As Integer())
            Box().SelectionTabs = If(value, New Integer() {}).Where(Function(p) p > 0).Select(Function(p) Units.TwipsToPixels(p)).ToArray()
        End Set
    End Property

    ''' <summary>
    ''' Tab types that are set here are dropped, and every tab reads back as a standard tab, whereas
    ''' TX Text Control keeps the type given for each tab.
    ''' </summary>
    Public Property TabTypes As TabType()
        Get
            Return Enumerable.Repeat(TabType.StandardTab, Box().SelectionTabs.Length).ToArray()
        End Get
        Set(value As TabType())
        End Set
    End Property

    ''' <summary>Space above the paragraph in twips; a RichTextBox has none, it is kept beside the text.</summary>
    Public Property TopDistance As Integer
        Get
            Return _Body.Distance(Box().SelectionStart, True)
        End Get
        Set(value As Integer)
            _Body.SetDistance(Box().SelectionStart, True, value)
        End Set
    End Property

    Public Property BottomDistance As Integer
        Get
            Return _Body.Distance(Box().SelectionStart, False)
        End Get
        Set(value As Integer)
            _Body.SetDistance(Box().SelectionStart, False, value)
        End Set
    End Property
End Class

''' <summary>The format at the input position, with change notifications for a ribbon.</summary>
Public Class InputFormat
    Private ReadOnly _Owner As Func(Of TextBody)
    Private _StyleName As String = "[Normal]"
    Private _Snapshot As Object()

    Public Event BoldChanged As EventHandler
    Public Event FontFamilyChanged As EventHandler
    Public Event FontSizeChanged As EventHandler
    Public Event ItalicChanged As EventHandler
    Public Event StrikeoutChanged As EventHandler
    Public Event SubscriptChanged As EventHandler
    Public Event SuperscriptChanged As EventHandler
    Public Event TextBackColorChanged As EventHandler
    Public Event TextColorChanged As EventHandler
    Public Event UnderlineChanged As EventHandler
    Public Event JustifiedChanged As EventHandler
    Public Event LeftAlignedChanged As EventHandler
    Public Event LeftFrameLineChanged As EventHandler
    Public Event LineSpacingChanged As EventHandler
    Public Event NumberedListChanged As EventHandler
    Public Event NumberedListFormatChanged As EventHandler
    Public Event RightAlignedChanged As EventHandler
    Public Event StyleNameChanged As EventHandler

    Friend Styles As Func(Of IEnumerable(Of FormattingStyle))

    Friend Sub New(ByVal owner As Func(Of TextBody))
        _Owner = owner
    End Sub

    Private Function Box() As RichTextBox
        Return _Owner().Box
    End Function

    Private Function Font() As Font
        Return If(Box().SelectionFont, Box().Font)
    End Function

    ''' <summary>Compares the format with the last one seen and raises the events of what changed.</summary>
    Friend Sub Refresh()
        Dim now As Object()
        Try
            now = Snapshot()
        Catch ex As NullReferenceException
            ' The box can be read only once it has finished an edit.
            Return
        End Try
        Dim events As EventHandler() = {BoldChangedEvent, FontFamilyChangedEvent, FontSizeChangedEvent, ItalicChangedEvent, StrikeoutChangedEvent,
            SubscriptChangedEvent, SuperscriptChangedEvent, TextBackColorChangedEvent, TextColorChangedEvent, UnderlineChangedEvent, JustifiedChangedEvent,
            LeftAlignedChangedEvent, LeftFrameLineChangedEvent, LineSpacingChangedEvent, NumberedListChangedEvent, NumberedListFormatChangedEvent,
            RightAlignedChangedEvent, StyleNameChangedEvent}
        Dim before As Object() = _Snapshot
        _Snapshot = now
        If before Is Nothing Then Return
        For i As Integer = 0 To now.Length - 1
            If Not Object.Equals(before(i), now(i)) AndAlso events(i) IsNot Nothing Then events(i).Invoke(Me, EventArgs.Empty)
        Next
    End Sub

    Private Function Snapshot() As Object()
        Return {Bold, FontFamily, FontSize, Italic, Strikeout, Subscript, Superscript, TextBackColor, TextColor, Underline,
                Justified, LeftAligned, LeftAligned, LineSpacing, NumberedList, NumberedList, RightAligned, StyleName}
    End Function

    Public Property Bold As Boolean?
        Get
            Return Font().Bold
        End Get
        Set(value As Boolean?)
            Formats.SetStyle(Box(), FontStyle.Bold, value.GetValueOrDefault())
        End Set
    End Property

    Public Property Italic As Boolean?
        Get
            Return Font().Italic
        End Get
        Set(value As Boolean?)
            Formats.SetStyle(Box(), FontStyle.Italic, value.GetValueOrDefault())
        End Set
    End Property

    Public Property Underline As Boolean?
        Get
            Return Font().Underline
        End Get
        Set(value As Boolean?)
            Formats.SetStyle(Box(), FontStyle.Underline, value.GetValueOrDefault())
        End Set
    End Property

    Public Property Strikeout As Boolean?
        Get
            Return Font().Strikeout
        End Get
        Set(value As Boolean?)
            Formats.SetStyle(Box(), FontStyle.Strikeout, value.GetValueOrDefault())
        End Set
    End Property

    Public Property Subscript As Boolean?
        Get
            Return Box().SelectionCharOffset < 0
        End Get
        Set(value As Boolean?)
            Box().SelectionCharOffset = If(value.GetValueOrDefault(), -3, 0)
        End Set
    End Property

    Public Property Superscript As Boolean?
        Get
            Return Box().SelectionCharOffset > 0
        End Get
        Set(value As Boolean?)
            Box().SelectionCharOffset = If(value.GetValueOrDefault(), 3, 0)
        End Set
    End Property

    Public Property FontFamily As String
        Get
            Return Font().Name
        End Get
        Set(value As String)
            Formats.SetFont(Box(), value, Nothing, Nothing)
        End Set
    End Property

    ''' <summary>The font size in twips.</summary>
    Public Property FontSize As Integer?
        Get
            Return CInt(Font().SizeInPoints * 20)
        End Get
        Set(value As Integer?)
            If value.HasValue Then Formats.SetFont(Box(), Nothing, Math.Max(1, value.Value / 20.0F), Nothing)
        End Set
    End Property

    Public Property TextColor As Color?
        Get
            Return Box().SelectionColor
        End Get
        Set(value As Color?)
            If value.HasValue Then Box().SelectionColor = value.Value
        End Set
    End Property

    Public Property TextBackColor As Color?
        Get
            Return Box().SelectionBackColor
        End Get
        Set(value As Color?)
            If value.HasValue Then Box().SelectionBackColor = If(value.Value.A = 0, Box().BackColor, value.Value)
        End Set
    End Property

    Public Property LeftAligned As Boolean?
        Get
            Return Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Left
        End Get
        Set(value As Boolean?)
            If value.GetValueOrDefault() Then Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Left
        End Set
    End Property

    Public Property RightAligned As Boolean?
        Get
            Return Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Right
        End Get
        Set(value As Boolean?)
            If value.GetValueOrDefault() Then Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Right
        End Set
    End Property

    Public Property Centered As Boolean?
        Get
            Return Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Center
        End Get
        Set(value As Boolean?)
            If value.GetValueOrDefault() Then Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Center
        End Set
    End Property

    ''' <summary>A RichTextBox has no justified text; it stands left aligned.</summary>
    Public Property Justified As Boolean?
        Get
            ' This reads False even right after Justified is set to True, while TX Text Control
            ' reads back the justified alignment it applied.
            Return False
        End Get
        Set(value As Boolean?)
            If value.GetValueOrDefault() Then Box().SelectionAlignment = Windows.Forms.HorizontalAlignment.Left
        End Set
    End Property

    Public Property BulletedList As Boolean?
        Get
            Return Box().SelectionBullet
        End Get
        Set(value As Boolean?)
            Box().SelectionBullet = value.GetValueOrDefault()
        End Set
    End Property

    ''' <summary>Numbered lists are shown as bulleted ones.</summary>
    Public Property NumberedList As Boolean?
        Get
            ' This reads False even over text just set as a numbered list, while TX Text Control
            ' reads the numbered list back.
            Return False
        End Get
        Set(value As Boolean?)
            Box().SelectionBullet = value.GetValueOrDefault()
        End Set
    End Property

    ''' <summary>
    ''' Structured lists become plain bullets here and always read False, unlike TX Text Control,
    ''' which keeps structured lists as their own kind of list.
    ''' </summary>
    Public Property StructuredList As Boolean?
        Get
            Return False
        End Get
        Set(value As Boolean?)
            Box().SelectionBullet = value.GetValueOrDefault()
        End Set
    End Property

    ''' <summary>Line spacing in percent; a RichTextBox keeps single spacing.</summary>
    Public Property LineSpacing As Integer?
        Get
            ' Setting a value changes nothing, so this reads 100 after any assignment, whereas TX
            ' Text Control applies the spacing and reports it.
            Return 100
        End Get
        Set(value As Integer?)
        End Set
    End Property

    ''' <summary>The style at the input position; setting it applies the style's font.</summary>
    Public Property StyleName As String
        Get
            Return _StyleName
        End Get
        Set(value As String)
            _StyleName = value
            Dim style As FormattingStyle = Styles?.Invoke().FirstOrDefault(Function(s) s.Name = value)
            If style IsNot Nothing Then style.ApplyTo(Box())
        End Set
    End Property

    Public ReadOnly Property StyleNames As String()
        Get
            Dim names As New List(Of String) From {"[Normal]"}
            If Styles IsNot Nothing Then names.AddRange(Styles().Select(Function(s) s.Name))
            Return names.Distinct().ToArray()
        End Get
    End Property

    ''' <summary>The font sizes offered, in points, ascending.</summary>
    Public Function GetFontSizes() As String()
        Return {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"}
    End Function
End Class

''' <summary>A named set of character formats.</summary>
Public MustInherit Class FormattingStyle
    Friend Owner As FormattingStyleCollection

    Public Property Name As String
    Public Property FontName As String = "Arial"
    ''' <summary>The font size in twips.</summary>
    Public Property FontSize As Integer = 200
    Public Property Bold As Boolean
    Public Property Italic As Boolean
    Public Property Underline As FontUnderlineStyle = FontUnderlineStyle.None
    Public Property Strikeout As Boolean
    Public Property ForeColor As Color = Color.Black
    ''' <summary>The baseline alignment in twips; positive raises the text.</summary>
    Public Property Baseline As Integer

    Protected Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Protected Sub New(ByVal style As FormattingStyle)
        Me.New(style.Name)
        FontName = style.FontName
        FontSize = style.FontSize
        Bold = style.Bold
        Italic = style.Italic
        Underline = style.Underline
        Strikeout = style.Strikeout
        ForeColor = style.ForeColor
        Baseline = style.Baseline
    End Sub

    ''' <summary>Applies changed properties to the text that uses the style: here, to the selection.</summary>
    Public Sub Apply()
        If Owner IsNot Nothing Then ApplyTo(Owner.Owner().Box)
    End Sub

    Friend Sub ApplyTo(ByVal box As RichTextBox)
        Dim style As FontStyle = If(Bold, FontStyle.Bold, FontStyle.Regular) Or If(Italic, FontStyle.Italic, FontStyle.Regular) Or
            If(Underline <> FontUnderlineStyle.None, FontStyle.Underline, FontStyle.Regular) Or If(Strikeout, FontStyle.Strikeout, FontStyle.Regular)
        Formats.SetFont(box, FontName, Math.Max(1, FontSize / 20.0F), style)
        box.SelectionColor = ForeColor
        box.SelectionCharOffset = Units.TwipsToPixels(Baseline)
    End Sub
End Class

Public Class ParagraphStyle
    Inherits FormattingStyle

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Sub New(ByVal style As FormattingStyle)
        MyBase.New(style)
    End Sub
End Class

Public Class InlineStyle
    Inherits FormattingStyle

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Sub New(ByVal style As FormattingStyle)
        MyBase.New(style)
    End Sub
End Class

''' <summary>The styles of one kind in a document.</summary>
Public Class FormattingStyleCollection
    Implements IEnumerable

    Friend ReadOnly Owner As Func(Of TextBody)
    Friend ReadOnly Items As List(Of FormattingStyle)

    Friend Sub New(ByVal owner As Func(Of TextBody), ByVal items As List(Of FormattingStyle))
        Me.Owner = owner
        Me.Items = items
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Public Function Remove(ByVal name As String) As Boolean
        Dim removed As Boolean = Items.RemoveAll(Function(s) s.Name = name) > 0
        If removed Then Owner().Document?.Owner?.OnStylesChanged()
        Return removed
    End Function

    Public Function GetEnumerator() As FormattingStyleEnumerator
        Return New FormattingStyleEnumerator(Items.ToList())
    End Function

    Private Function GetEnumeratorCore() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Class FormattingStyleEnumerator
        Implements IEnumerator
        Private ReadOnly _Items As List(Of FormattingStyle)
        Private _Index As Integer = -1
        Friend Sub New(ByVal items As List(Of FormattingStyle))
            _Items = items
        End Sub
        Public ReadOnly Property Current As Object Implements IEnumerator.Current
            Get
                Return _Items(_Index)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _Index += 1
            Return _Index < _Items.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _Index = -1
        End Sub
    End Class
End Class

Public Class ParagraphStyleCollection
    Inherits FormattingStyleCollection

    Friend Sub New(ByVal owner As Func(Of TextBody), ByVal items As List(Of FormattingStyle))
        MyBase.New(owner, items)
    End Sub

    Public Function Add(ByVal style As ParagraphStyle) As Boolean
        If Items.Any(Function(s) s.Name = style.Name) Then Return False
        style.Owner = Me
        Items.Add(style)
        Owner().Document?.Owner?.OnStylesChanged()
        Return True
    End Function

    Public Function GetItem(ByVal name As String) As ParagraphStyle
        Dim style As ParagraphStyle = Items.OfType(Of ParagraphStyle)().FirstOrDefault(Function(s) s.Name = name)
        If style IsNot Nothing Then style.Owner = Me
        Return style
    End Function
End Class

Public Class InlineStyleCollection
    Inherits FormattingStyleCollection

    Friend Sub New(ByVal owner As Func(Of TextBody), ByVal items As List(Of FormattingStyle))
        MyBase.New(owner, items)
    End Sub

    Public Function Add(ByVal style As InlineStyle) As Boolean
        If Items.Any(Function(s) s.Name = style.Name) Then Return False
        style.Owner = Me
        Items.Add(style)
        Owner().Document?.Owner?.OnStylesChanged()
        Return True
    End Function

    Public Function GetItem(ByVal name As String) As InlineStyle
        Dim style As InlineStyle = Items.OfType(Of InlineStyle)().FirstOrDefault(Function(s) s.Name = name)
        If style IsNot Nothing Then style.Owner = Me
        Return style
    End Function
End Class

''' <summary>Helpers that apply formats to the selection of a RichTextBox.</summary>
Friend Module Formats
    Friend Const IndentStep As Integer = 567

    Friend Sub SetFont(ByVal box As RichTextBox, ByVal name As String, ByVal size As Single?, ByVal style As FontStyle?)
        Dim current As Font = If(box.SelectionFont, box.Font)
        ' Mono's RichTextBox counts a selected line end twice, so it also formats the first character
        ' after a selection that ends with a line break: that character keeps its font.
        Dim start As Integer = box.SelectionStart, length As Integer = box.SelectedText.Length
        Dim nextFont As Font = Nothing
        If length > 0 AndAlso start + length < box.TextLength AndAlso box.Text(start + length - 1) = vbLf Then
            box.Select(start + length, 1)
            nextFont = box.SelectionFont
            box.Select(start, length)
        End If
        Try
            box.SelectionFont = New Font(If(String.IsNullOrEmpty(name), current.FontFamily.Name, name),
                                         If(size, current.SizeInPoints), If(style, current.Style), GraphicsUnit.Point)
        Catch ex As ArgumentException
        End Try
        If nextFont IsNot Nothing Then
            box.Select(start + length, 1)
            box.SelectionFont = nextFont
            box.Select(start, length)
        End If
    End Sub

    Friend Sub SetStyle(ByVal box As RichTextBox, ByVal flag As FontStyle, ByVal value As Boolean)
        Dim current As Font = If(box.SelectionFont, box.Font)
        SetFont(box, Nothing, Nothing, If(value, current.Style Or flag, current.Style And Not flag))
    End Sub

    Friend Function ToStreamType(ByVal value As BinaryStreamType) As StreamType
        Select Case value
            Case BinaryStreamType.WordprocessingML : Return StreamType.WordprocessingML
            Case BinaryStreamType.MSWord : Return StreamType.MSWord
            Case Else : Return StreamType.RichTextFormat
        End Select
    End Function
End Module
