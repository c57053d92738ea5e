' Stand-in for TX Text Control: the page settings, sections, headers and footers, paragraphs, lines,
' pages, characters and text parts of a document, worked out from the RichTextBox that holds the text.
' Page and line positions are in twips; pages are cut from the laid-out text at the page height.
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

''' <summary>What the parts of one document share: page settings, styles, headers and footers.</summary>
Friend Class DocumentState
    Friend Main As TextBody
    Friend Active As TextBody
    Friend Owner As TextControl
    Friend PageUnit As MeasuringUnit = MeasuringUnit.HundredthsOfAnInch
    ' A4 with margins of 2.5 cm, in twips.
    Friend PageWidth As Double = 11906
    Friend PageHeight As Double = 16838
    Friend Margins As Double() = {1417, 1417, 1417, 1134}
    Friend ReadOnly Styles As New List(Of FormattingStyle)
    Friend ReadOnly HeaderFooters As New List(Of HeaderFooter)
    Friend ReadOnly Distances As New Dictionary(Of String, Integer)
    Friend ReadOnly SectionStarts As New List(Of Integer) From {0}
    Friend LayoutChanged As Action

    Friend Sub New(ByVal box As RichTextBox)
        Main = New TextBody(box) With {.Document = Me}
        Active = Main
    End Sub

    Friend ReadOnly Property PageSize As PageSize
        Get
            Return New PageSize(Me)
        End Get
    End Property

    Friend ReadOnly Property PageMargins As PageMargins
        Get
            Return New PageMargins(Me)
        End Get
    End Property

    Friend ReadOnly Property SectionFormat As SectionFormat
        Get
            Return New SectionFormat(Me)
        End Get
    End Property

    ''' <summary>The width of the text between the margins, in pixels.</summary>
    Friend ReadOnly Property TextWidthPixels As Integer
        Get
            Return Math.Max(20, Units.TwipsToPixels(PageWidth - Margins(0) - Margins(2)))
        End Get
    End Property

    Friend ReadOnly Property TextHeightTwips As Double
        Get
            Return Math.Max(200, PageHeight - Margins(1) - Margins(3))
        End Get
    End Property

    Friend Sub Changed()
        LayoutChanged?.Invoke()
    End Sub

    Friend Sub Clear()
        Main.Clear()
        HeaderFooters.Clear()
        Distances.Clear()
        SectionStarts.Clear()
        SectionStarts.Add(0)
        Active = Main
    End Sub

    ''' <summary>The pages of the main text: the laid-out lines cut at the height of the text area.</summary>
    Friend Function GetPages() As List(Of Page)
        Dim box As RichTextBox = Main.Box
        Dim pages As New List(Of Page)
        Dim lines As List(Of Line) = GetLines(Main)
        Dim pageTop As Double = 0
        Dim start As Integer = 0
        Dim number As Integer = 1
        For i As Integer = 0 To lines.Count - 1
            Dim line As Line = lines(i)
            Dim breakBefore As Boolean = line.Start > 1 AndAlso box.Text(line.Start - 2) = vbFormFeed
            If i > 0 AndAlso (line.TextBounds.Bottom - pageTop > TextHeightTwips OrElse breakBefore) Then
                pages.Add(New Page(Me, number, start, line.Start - 1 - start, pageTop, line.TextBounds.Top - pageTop))
                number += 1
                start = line.Start - 1
                pageTop = line.TextBounds.Top
            End If
            line.Page = number
        Next
        Dim lastBottom As Double = If(lines.Count = 0, pageTop, lines(lines.Count - 1).TextBounds.Bottom)
        pages.Add(New Page(Me, number, start, box.TextLength - start, pageTop, lastBottom - pageTop))
        Return pages
    End Function

    ''' <summary>The laid-out lines of a part, with the number of the page each stands on.</summary>
    Friend Function GetLines(ByVal body As TextBody) As List(Of Line)
        Dim box As RichTextBox = body.Box
        Dim lines As New List(Of Line)
        Dim lineHeight As Integer = Units.PixelsToTwips(box.Font.Height)
        If box.TextLength = 0 Then
            lines.Add(New Line(1, 0, New Rectangle(0, 0, 0, lineHeight)))
            Return lines
        End If
        Dim count As Integer = box.GetLineFromCharIndex(box.TextLength) + 1
        Dim starts As New List(Of Integer)
        For i As Integer = 0 To count - 1
            Dim first As Integer = box.GetFirstCharIndexFromLine(i)
            If first < 0 Then Exit For
            starts.Add(first)
        Next
        ' The space above and below paragraphs (kept beside the text) moves the lines after it down.
        Dim text As String = box.Text
        Dim shift As Integer = 0
        For i As Integer = 0 To starts.Count - 1
            Dim finish As Integer = If(i + 1 < starts.Count, starts(i + 1), box.TextLength)
            Dim top As Integer = Units.PixelsToTwips(box.GetPositionFromCharIndex(starts(i)).Y)
            Dim bottom As Integer = If(i + 1 < starts.Count, Units.PixelsToTwips(box.GetPositionFromCharIndex(starts(i + 1)).Y), top + lineHeight)
            If bottom <= top Then bottom = top + lineHeight
            If starts(i) = 0 OrElse text(starts(i) - 1) = ControlChars.Lf Then
                If starts(i) > 0 Then shift += body.Distance(starts(i) - 1, False)
                shift += body.Distance(starts(i), True)
            End If
            lines.Add(New Line(starts(i) + 1, finish - starts(i), New Rectangle(0, top + shift, Units.PixelsToTwips(box.Width), bottom - top)) With {
                .Shift = shift})
        Next
        If body Is Main Then
            Dim pageTop As Double = 0
            Dim number As Integer = 1
            For Each line As Line In lines
                If line.TextBounds.Bottom - pageTop > TextHeightTwips AndAlso line.TextBounds.Top > pageTop Then
                    number += 1
                    pageTop = line.TextBounds.Top
                End If
                line.Page = number
            Next
        End If
        Return lines
    End Function

    ''' <summary>Draws the text of a page into a metafile, the size of the page. Mono records nothing into a
    ''' metafile, so the page is drawn into a bitmap that the metafile carries as its Tag (the print
    ''' document stand-in draws that).</summary>
    Friend Function DrawPage(ByVal page As Page) As Metafile
        Dim box As RichTextBox = Main.Box
        Dim width As Integer = Math.Max(1, Units.TwipsToPixels(PageWidth))
        Dim height As Integer = Math.Max(1, Units.TwipsToPixels(page.Bounds.Height))
        Dim stream As New IO.MemoryStream
        Dim image As Metafile
        Using reference As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(reference)
                Dim hdc As IntPtr = g.GetHdc()
                image = New Metafile(stream, hdc, New RectangleF(0, 0, width, height), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual)
                g.ReleaseHdc(hdc)
            End Using
        End Using
        Dim contentHeight As Integer = Units.TwipsToPixels(page.Bounds.Top + page.Bounds.Height)
        Dim picture As New Bitmap(width, height)
        image.Tag = picture
        Using shot As New Bitmap(Math.Max(1, box.Width), Math.Max(1, contentHeight))
            Dim oldHeight As Integer = box.Height
            box.Height = Math.Max(box.Height, contentHeight)
            box.DrawToBitmap(shot, New Rectangle(0, 0, shot.Width, shot.Height))
            box.Height = oldHeight
            Using g As Graphics = Graphics.FromImage(picture)
                ' Each line of the page at its place, below the space of the paragraphs before it.
                For Each line As Line In GetLines(Main).Where(Function(l) l.Page = page.Number)
                    Dim lineHeight As Integer = Units.TwipsToPixels(line.TextBounds.Height)
                    Dim target As Integer = Units.TwipsToPixels(line.TextBounds.Top - page.Bounds.Top)
                    g.DrawImage(shot, New Rectangle(Units.TwipsToPixels(Margins(0)), target, shot.Width, lineHeight),
                                New Rectangle(0, Units.TwipsToPixels(line.TextBounds.Top - line.Shift), shot.Width, lineHeight), GraphicsUnit.Pixel)
                Next
            End Using
        End Using
        Return image
    End Function
End Class

''' <summary>The size of the page in the page unit of the document.</summary>
Public Class PageSize
    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Public Property Width As Single
        Get
            Return CSng(_Document.PageWidth / Units.TwipsPerUnit(_Document.PageUnit))
        End Get
        Set(value As Single)
            _Document.PageWidth = value * Units.TwipsPerUnit(_Document.PageUnit)
            _Document.Changed()
        End Set
    End Property

    Public Property Height As Single
        Get
            Return CSng(_Document.PageHeight / Units.TwipsPerUnit(_Document.PageUnit))
        End Get
        Set(value As Single)
            _Document.PageHeight = value * Units.TwipsPerUnit(_Document.PageUnit)
            _Document.Changed()
        End Set
    End Property
End Class

''' <summary>The page margins in the page unit of the document.</summary>
Public Class PageMargins
    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Private Property Margin(ByVal index As Integer) As Single
        Get
            Return CSng(_Document.Margins(index) / Units.TwipsPerUnit(_Document.PageUnit))
        End Get
        Set(value As Single)
            _Document.Margins(index) = value * Units.TwipsPerUnit(_Document.PageUnit)
            _Document.Changed()
        End Set
    End Property

    Public Property Left As Single
        Get
            Return Margin(0)
        End Get
        Set(value As Single)
            Margin(0) = value
        End Set
    End Property

    Public Property Top As Single
        Get
            Return Margin(1)
        End Get
        Set(value As Single)
            Margin(1) = value
        End Set
    End Property

    Public Property Right As Single
        Get
            Return Margin(2)
        End Get
        Set(value As Single)
            Margin(2) = value
        End Set
    End Property

    Public Property Bottom As Single
        Get
            Return Margin(3)
        End Get
        Set(value As Single)
            Margin(3) = value
        End Set
    End Property
End Class

Public Class SectionFormat
    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Public ReadOnly Property PageSize As PageSize
        Get
            Return _Document.PageSize
        End Get
    End Property

    Public ReadOnly Property PageMargins As PageMargins
        Get
            Return _Document.PageMargins
        End Get
    End Property
End Class

''' <summary>A section of the document; all sections share the page settings.</summary>
Public Class Section
    Private ReadOnly _Document As DocumentState
    Private ReadOnly _Number As Integer

    Friend Sub New(ByVal document As DocumentState, ByVal number As Integer)
        _Document = document
        _Number = number
    End Sub

    Friend ReadOnly Property Number As Integer
        Get
            Return _Number
        End Get
    End Property

    ''' <summary>The first page of the section.</summary>
    Public ReadOnly Property Start As Integer
        Get
            Dim position As Integer = _Document.SectionStarts(_Number - 1)
            Return _Document.GetLines(_Document.Main).Where(Function(l) l.Start - 1 <= position).Select(Function(l) l.Page).DefaultIfEmpty(1).Last()
        End Get
    End Property

    ''' <summary>
    ''' Every section returns the same document-wide SectionFormat, so setting the page size or
    ''' margins through any section changes them for all sections, whereas in TX Text Control each
    ''' section has its own page size and margins.
    ''' </summary>
    Public ReadOnly Property Format As SectionFormat
        Get
            Return _Document.SectionFormat
        End Get
    End Property

    Public ReadOnly Property HeadersAndFooters As HeaderFooterCollection
        Get
            Return New HeaderFooterCollection(_Document)
        End Get
    End Property
End Class

Public Class SectionCollection
    Implements IEnumerable

    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Document.SectionStarts.Count
        End Get
    End Property

    ''' <summary>The section by number, counted from 1.</summary>
    Default Public ReadOnly Property Item(ByVal number As Integer) As Section
        Get
            Return New Section(_Document, Math.Max(1, Math.Min(number, Count)))
        End Get
    End Property

    ''' <summary>The section at the input position.</summary>
    Public Function GetItem() As Section
        Dim position As Integer = _Document.Main.Box.SelectionStart
        Return New Section(_Document, Math.Max(1, _Document.SectionStarts.Where(Function(s) s <= position).Count()))
    End Function

    ''' <summary>Starts a new section at the input position, with a page break when it begins a new page.</summary>
    Public Function Add(ByVal sectionBreakKind As SectionBreakKind) As Boolean
        Dim box As RichTextBox = _Document.Main.Box
        box.SelectedText = If(sectionBreakKind = SectionBreakKind.BeginAtNewPage, vbFormFeed, vbLf)
        _Document.SectionStarts.Add(box.SelectionStart)
        _Document.SectionStarts.Sort()
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Enumerable.Range(1, Count).Select(Function(n) New Section(_Document, n)).GetEnumerator()
    End Function
End Class

''' <summary>A header or footer: a text part of its own, edited while it is active.</summary>
Public Class HeaderFooter
    Implements IFormattedText

    Friend ReadOnly Document As DocumentState
    Friend ReadOnly Body As TextBody
    Friend ReadOnly Type As HeaderFooterType
    ''' <summary>The distance from the page edge, in twips.</summary>
    Public Property Distance As Integer = 709

    Friend Sub New(ByVal document As DocumentState, ByVal type As HeaderFooterType)
        Me.Document = document
        Me.Type = type
        Body = New TextBody(New RichTextBox()) With {.Document = document}
    End Sub

    Public Sub Activate()
        Document.Active = Body
        Document.Owner?.OnHeaderFooterActivated(Me, True)
    End Sub

    Public Sub Deactivate()
        If Document.Active Is Body Then Document.Active = Document.Main
        Document.Owner?.OnHeaderFooterActivated(Me, False)
    End Sub

    Public ReadOnly Property Selection As Selection Implements IFormattedText.Selection
        Get
            Return Global.TXTextControl.Selection.Current(Body)
        End Get
    End Property

    Public ReadOnly Property TextFields As TextFieldCollection
        Get
            Return New TextFieldCollection(Function() Body)
        End Get
    End Property

    Public ReadOnly Property PageNumberFields As PageNumberFieldCollection
        Get
            Return New PageNumberFieldCollection(Function() Body)
        End Get
    End Property

    Public ReadOnly Property TextFrames As TextFrameCollection
        Get
            Return New TextFrameCollection(Function() Body)
        End Get
    End Property
End Class

Public Class HeaderFooterCollection
    Implements IEnumerable

    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Document.HeaderFooters.Count
        End Get
    End Property

    Public Function Add(ByVal type As HeaderFooterType) As Boolean
        For Each oneType As HeaderFooterType In Split(type)
            If GetItem(oneType) Is Nothing Then _Document.HeaderFooters.Add(New HeaderFooter(_Document, oneType))
        Next
        Return True
    End Function

    Public Sub Remove(ByVal type As HeaderFooterType)
        For Each oneType As HeaderFooterType In Split(type)
            Dim item As HeaderFooter = GetItem(oneType)
            If item IsNot Nothing Then
                item.Deactivate()
                _Document.HeaderFooters.Remove(item)
            End If
        Next
    End Sub

    Public Function GetItem(ByVal type As HeaderFooterType) As HeaderFooter
        Return _Document.HeaderFooters.FirstOrDefault(Function(h) h.Type = type)
    End Function

    Private Shared Function Split(ByVal type As HeaderFooterType) As IEnumerable(Of HeaderFooterType)
        Return {HeaderFooterType.Header, HeaderFooterType.Footer, HeaderFooterType.FirstPageHeader, HeaderFooterType.FirstPageFooter,
                HeaderFooterType.EvenPageHeader, HeaderFooterType.EvenPageFooter}.Where(Function(t) (type And t) = t)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Document.HeaderFooters.ToList().GetEnumerator()
    End Function
End Class

''' <summary>A paragraph: Start counts from 1, Length includes the paragraph end.</summary>
Public Class Paragraph
    Private ReadOnly _Body As TextBody

    Friend Sub New(ByVal body As TextBody, ByVal start As Integer, ByVal length As Integer)
        _Body = body
        Me.Start = start
        Me.Length = length
    End Sub

    Public ReadOnly Property Start As Integer
    Public ReadOnly Property Length As Integer

    Public ReadOnly Property Format As ParagraphFormat
        Get
            Return New ParagraphFormat(_Body, Start - 1, 0)
        End Get
    End Property

    Public Sub [Select]()
        _Body.Box.Select(Start - 1, Length)
    End Sub
End Class

Public Class ParagraphCollection
    Private ReadOnly _Body As TextBody

    Friend Sub New(ByVal body As TextBody)
        _Body = body
    End Sub

    Private Function Items() As List(Of Paragraph)
        Dim text As String = _Body.Box.Text
        Dim result As New List(Of Paragraph)
        Dim start As Integer = 0
        For i As Integer = 0 To text.Length - 1
            If text(i) = vbLf Then
                result.Add(New Paragraph(_Body, start + 1, i - start + 1))
                start = i + 1
            End If
        Next
        result.Add(New Paragraph(_Body, start + 1, text.Length - start))
        Return result
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items().Count
        End Get
    End Property

    ''' <summary>The paragraph by number, counted from 1.</summary>
    Default Public ReadOnly Property Item(ByVal number As Integer) As Paragraph
        Get
            Dim all As List(Of Paragraph) = Items()
            Return If(number >= 1 AndAlso number <= all.Count, all(number - 1), Nothing)
        End Get
    End Property

    ''' <summary>The paragraph that holds a text position (counted from 0).</summary>
    Public Function GetItem(ByVal textPosition As Integer) As Paragraph
        Return Items().LastOrDefault(Function(p) p.Start - 1 <= textPosition)
    End Function
End Class

''' <summary>A laid-out line; Start counts from 1, TextBounds are in twips.</summary>
Public Class Line
    Friend Sub New(ByVal start As Integer, ByVal length As Integer, ByVal bounds As Rectangle)
        Me.Start = start
        Me.Length = length
        TextBounds = bounds
    End Sub

    Friend ReadOnly Start As Integer
    Friend ReadOnly Length As Integer
    Public ReadOnly Property TextBounds As Rectangle
    Public Property Page As Integer = 1
    ''' <summary>The space of the paragraphs above the line, in twips.</summary>
    Friend Shift As Integer
End Class

Public Class LineCollection
    Private ReadOnly _Body As TextBody

    Friend Sub New(ByVal body As TextBody)
        _Body = body
    End Sub

    Private Function Items() As List(Of Line)
        Return _Body.Document.GetLines(_Body)
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items().Count
        End Get
    End Property

    ''' <summary>The line by number, counted from 1.</summary>
    Default Public ReadOnly Property Item(ByVal number As Integer) As Line
        Get
            Dim all As List(Of Line) = Items()
            Return all(Math.Max(0, Math.Min(number, all.Count) - 1))
        End Get
    End Property

    ''' <summary>The line that holds a text position (counted from 0).</summary>
    Public Function GetItem(ByVal textPosition As Integer) As Line
        Dim all As List(Of Line) = Items()
        Return If(all.LastOrDefault(Function(l) l.Start - 1 <= textPosition), all(0))
    End Function
End Class

''' <summary>A page of the laid-out main text. Bounds are in twips from the top of the text.</summary>
Public Class Page
    Private ReadOnly _Document As DocumentState

    Public Enum PageContent
        MainText = 1
        HeadersAndFooters = 2
        All = 3
    End Enum

    Friend Sub New(ByVal document As DocumentState, ByVal number As Integer, ByVal start As Integer, ByVal length As Integer, ByVal top As Double, ByVal height As Double)
        _Document = document
        Me.Number = number
        Me.Start = start
        Me.Length = Math.Max(0, length)
        Bounds = New Rectangle(0, CInt(top), CInt(document.PageWidth), CInt(Math.Max(height, 0)))
    End Sub

    Friend ReadOnly Number As Integer
    ''' <summary>The first character of the page, counted from 0.</summary>
    Public ReadOnly Property Start As Integer
    Public ReadOnly Property Length As Integer
    Public ReadOnly Property Bounds As Rectangle

    Public ReadOnly Property Section As Integer
        Get
            Return Math.Max(1, _Document.SectionStarts.Where(Function(s) s <= Start).Count())
        End Get
    End Property

    ''' <summary>The page drawn as a metafile.</summary>
    Public Function GetImage(ByVal content As PageContent) As Metafile
        ' The content argument is ignored and the image holds only the main text of the page,
        ' never headers or footers, whereas TX Text Control draws the parts that content selects.
        Return _Document.DrawPage(Me)
    End Function
End Class

Public Class PageCollection
    Implements IEnumerable

    Private ReadOnly _Items As List(Of Page)

    Friend Sub New(ByVal items As List(Of Page))
        _Items = items
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Items.Count
        End Get
    End Property

    ''' <summary>The page by number, counted from 1.</summary>
    Default Public ReadOnly Property Item(ByVal number As Integer) As Page
        Get
            Return _Items(Math.Max(1, Math.Min(number, _Items.Count)) - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Items.GetEnumerator()
    End Function
End Class

''' <summary>A character of the text with its place in twips.</summary>
Public Class TextChar
    Friend Sub New(ByVal bounds As Rectangle)
        Me.Bounds = bounds
    End Sub

    Public ReadOnly Property Bounds As Rectangle
End Class

Public Class TextCharCollection
    Private ReadOnly _Body As TextBody

    Friend Sub New(ByVal body As TextBody)
        _Body = body
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Body.Box.TextLength
        End Get
    End Property

    ''' <summary>The character at a text position, counted from 0, or Nothing.</summary>
    Default Public ReadOnly Property Item(ByVal textPosition As Integer) As TextChar
        Get
            If textPosition < 0 OrElse textPosition >= Count Then Return Nothing
            Return New TextChar(_Body.CharBounds(textPosition))
        End Get
    End Property
End Class

''' <summary>A part of the document that holds formatted text.</summary>
Public Interface IFormattedText
    ReadOnly Property Selection As Selection
End Interface

''' <summary>A text part: the main text, a header or footer, or a text frame.</summary>
Public Class TextPart
    Implements IFormattedText

    Friend ReadOnly Body As TextBody

    Friend Sub New(ByVal body As TextBody)
        Me.Body = body
    End Sub

    Public ReadOnly Property Selection As Selection Implements IFormattedText.Selection
        Get
            Return Global.TXTextControl.Selection.Current(Body)
        End Get
    End Property

    Public ReadOnly Property Images As ImageCollection
        Get
            Return New ImageCollection(Function() Body)
        End Get
    End Property
End Class

Public Class TextPartCollection
    Private ReadOnly _Document As DocumentState

    Friend Sub New(ByVal document As DocumentState)
        _Document = document
    End Sub

    Private Function Items() As List(Of TextPart)
        Dim parts As New List(Of TextPart) From {New TextPart(_Document.Main)}
        parts.AddRange(_Document.HeaderFooters.Select(Function(h) New TextPart(h.Body)))
        Return parts
    End Function

    ''' <summary>The active text part.</summary>
    Public Function GetItem() As IFormattedText
        Return New TextPart(_Document.Active)
    End Function

    Public Function GetEnumerator() As TextPartEnumerator
        Return New TextPartEnumerator(Items())
    End Function

    Public Class TextPartEnumerator
        Implements IEnumerator
        Private ReadOnly _Items As List(Of TextPart)
        Private _Index As Integer = -1
        Friend Sub New(ByVal items As List(Of TextPart))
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

''' <summary>A position in the text: the text position counts from 0; page, line and column from 1.</summary>
Public Class InputPosition
    Public Sub New(ByVal textPosition As Integer)
        Me.TextPosition = textPosition
    End Sub

    Public Sub New(ByVal textPosition As Integer, ByVal textFieldPosition As TextFieldPosition)
        Me.New(textPosition)
        Me.TextFieldPosition = textFieldPosition
    End Sub

    Friend Sub New(ByVal body As TextBody)
        Me.New(body.Box.SelectionStart)
        Dim box As RichTextBox = body.Box
        Dim lineIndex As Integer = box.GetLineFromCharIndex(TextPosition)
        Line = lineIndex + 1
        Column = TextPosition - Math.Max(0, box.GetFirstCharIndexFromLine(lineIndex)) + 1
        Dim point As Point = box.GetPositionFromCharIndex(TextPosition)
        Location = New Point(Units.PixelsToTwips(point.X), Units.PixelsToTwips(point.Y))
        Page = body.Document.GetLines(body).Where(Function(l) l.Start - 1 <= TextPosition).Select(Function(l) l.Page).DefaultIfEmpty(1).Last()
    End Sub

    Public ReadOnly Property TextPosition As Integer
    Friend ReadOnly TextFieldPosition As TextFieldPosition = TextFieldPosition.OutsideTextField
    Public ReadOnly Property Page As Integer = 1
    Friend ReadOnly Line As Integer = 1
    Friend ReadOnly Column As Integer = 1
    ''' <summary>The place of the input position in twips.</summary>
    Public ReadOnly Property Location As Point
End Class
