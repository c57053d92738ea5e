' Stand-in for TX Text Control: images, text frames, charts and tables of a text part. Images,
' frames and charts are kept beside the text at their text position; a table is a range of the
' text with its cells separated by tabs and its rows by line ends.
Imports System.Collections
Imports System.Drawing

''' <summary>What images, text frames and charts share: a size and a place in the text.</summary>
Public MustInherit Class FrameBase
    Friend Body As TextBody
    ''' <summary>The size in twips.</summary>
    Public Property Size As Size
    ''' <summary>The place in twips, from the top left of the text.</summary>
    Public Property Location As Point
    ''' <summary>The text position the frame is anchored at, counted from 0.</summary>
    Public Property TextPosition As Integer
    Public Property Name As String = ""
End Class

Public Class Image
    Inherits FrameBase

    Friend Picture As System.Drawing.Image
    Public Property FilterIndex As Integer
    Public Property ExportFilterIndex As Integer
    Public Property ExportCompressionQuality As Integer = 100
    Public Property HorizontalScaling As Integer = 100
    Public Property VerticalScaling As Integer = 100
    Public Property InsertionMode As ImageInsertionMode = ImageInsertionMode.AsCharacter
    Public Property SaveMode As ImageSaveMode = ImageSaveMode.Auto

    Public Sub New(ByVal image As System.Drawing.Image)
        Picture = image
        If image IsNot Nothing Then
            Size = New Size(Units.PixelsToTwips(image.Width * 96 / Math.Max(1, image.HorizontalResolution)),
                            Units.PixelsToTwips(image.Height * 96 / Math.Max(1, image.VerticalResolution)))
        End If
    End Sub

    Public Sub New(ByVal fileName As String, ByVal filterIndex As Integer)
        Me.New(System.Drawing.Image.FromFile(fileName))
        Me.FilterIndex = filterIndex
    End Sub
End Class

Public Class ImageCollection
    Implements IEnumerable

    Private ReadOnly _Owner As Func(Of TextBody)

    Friend Sub New(ByVal owner As Func(Of TextBody))
        _Owner = owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Owner().ImageList.Count
        End Get
    End Property

    ''' <summary>The file filters of the image formats that can be read, as an open dialog takes them.</summary>
    Public ReadOnly Property ImportFilters As String
        Get
            Return Filters
        End Get
    End Property

    Public ReadOnly Property ExportFilters As String
        Get
            Return Filters
        End Get
    End Property

    ''' <remarks>The descriptions name no patterns: the callers count the "*.ext" patterns of the string as filter indexes.</remarks>
    Private Const Filters As String = "Windows Bitmap|*.bmp|Graphics Interchange Format|*.gif|JPEG|*.jpg;*.jpeg|" &
        "Portable Network Graphics|*.png|Tagged Image File Format|*.tif;*.tiff|Windows Metafile|*.wmf|Enhanced Metafile|*.emf"

    ''' <summary>Adds the image at a text position; -1 is the input position.</summary>
    Public Function Add(ByVal image As Image, ByVal textPosition As Integer) As Boolean
        Dim body As TextBody = _Owner()
        image.Body = body
        image.TextPosition = If(textPosition < 0, body.Box.SelectionStart, textPosition)
        body.ImageList.Add(image)
        body.Box.Invalidate()
        body.Document.Owner?.OnImageCreated(image)
        ' Add always gives True in this stub, with no check of the image or the position, while TX
        ' Text Control's Add returns False when the image cannot be inserted.
        Return True
    End Function

    Public Function Add(ByVal image As Image, ByVal location As Point, ByVal textPosition As Integer, ByVal insertionMode As ImageInsertionMode) As Boolean
        image.Location = location
        image.InsertionMode = insertionMode
        Return Add(image, textPosition)
    End Function

    ''' <summary>
    ''' The alignment argument is ignored in this stub, so the image keeps whatever Location it had,
    ''' whereas in TX Text Control it sets the image's horizontal alignment.
    ''' </summary>
    Public Function Add(ByVal image As Image, ByVal alignment As HorizontalAlignment, ByVal textPosition As Integer, ByVal insertionMode As ImageInsertionMode) As Boolean
        image.InsertionMode = insertionMode
        Return Add(image, textPosition)
    End Function

    Public Function Remove(ByVal image As Image) As Boolean
        Dim body As TextBody = _Owner()
        If Not body.ImageList.Remove(image) Then Return False
        image.Body = Nothing
        body.Box.Invalidate()
        body.Document.Owner?.OnImageDeleted(image)
        Return True
    End Function

    Public Function GetEnumerator() As FrameBaseCollection.FrameBaseEnumerator
        Return New FrameBaseCollection.FrameBaseEnumerator(_Owner().ImageList.Cast(Of FrameBase)().ToList())
    End Function

    Private Function GetEnumeratorCore() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

Public Class FrameBaseCollection
    Public Class FrameBaseEnumerator
        Implements IEnumerator
        Private ReadOnly _Items As List(Of FrameBase)
        Private _Index As Integer = -1
        Friend Sub New(ByVal items As List(Of FrameBase))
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

''' <summary>A frame that holds text of its own.</summary>
Public Class TextFrame
    Inherits FrameBase
    Implements IFormattedText

    Friend ReadOnly Content As TextBody
    Public Property BorderWidth As Integer
    Public Property BackColor As Color = Color.White
    Public Property Transparency As Integer
    Public Property InsertionMode As TextFrameInsertionMode = TextFrameInsertionMode.DisplaceText

    Public Sub New(ByVal size As Size)
        Me.Size = size
        Content = New TextBody(New Windows.Forms.RichTextBox())
    End Sub

    Public ReadOnly Property Selection As Selection Implements IFormattedText.Selection
        Get
            Return Global.TXTextControl.Selection.Current(Content)
        End Get
    End Property

    Public ReadOnly Property Lines As LineCollection
        Get
            Return New LineCollection(Content)
        End Get
    End Property
End Class

''' <summary>
''' Here a chart frame is only a text frame with no chart data behind it, unlike TX Text Control's
''' ChartFrame, which holds a chart.
''' </summary>
Public Class ChartFrame
    Inherits TextFrame

    Friend Sub New(ByVal size As Size)
        MyBase.New(size)
    End Sub
End Class

Public Class TextFrameCollection
    Implements IEnumerable

    Private ReadOnly _Owner As Func(Of TextBody)

    Friend Sub New(ByVal owner As Func(Of TextBody))
        _Owner = owner
    End Sub

    ''' <summary>
    ''' As with images, the alignment argument is ignored in this stub, whereas TX Text Control uses
    ''' it to align the frame horizontally. Add also always gives True here.
    ''' </summary>
    Public Function Add(ByVal textFrame As TextFrame, ByVal alignment As HorizontalAlignment, ByVal textPosition As Integer, ByVal insertionMode As TextFrameInsertionMode) As Boolean
        Dim body As TextBody = _Owner()
        textFrame.Body = body
        textFrame.Content.Document = body.Document
        textFrame.InsertionMode = insertionMode
        textFrame.TextPosition = If(textPosition < 0, body.Box.SelectionStart, textPosition)
        body.FrameList.Add(textFrame)
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Owner().FrameList.ToList().GetEnumerator()
    End Function
End Class

Public Class ChartCollection
    Implements IEnumerable

    Private ReadOnly _Owner As Func(Of TextBody)

    Friend Sub New(ByVal owner As Func(Of TextBody))
        _Owner = owner
    End Sub

    ''' <summary>The chart at the input position, or Nothing.</summary>
    Public Function GetItem() As ChartFrame
        Dim body As TextBody = _Owner()
        Return body.ChartList.FirstOrDefault(Function(c) c.TextPosition = body.Box.SelectionStart)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Owner().ChartList.ToList().GetEnumerator()
    End Function
End Class

''' <summary>A table: a range of the text whose cells are separated by tabs and rows by line ends.</summary>
Public Class Table
    Friend Body As TextBody
    Friend Start As Integer
    Friend RowCount As Integer
    Friend ColumnCount As Integer

    Friend ReadOnly Property Length As Integer
        Get
            Dim text As String = Body.Box.Text
            Dim position As Integer = Start
            For row As Integer = 1 To RowCount
                Dim lineEnd As Integer = text.IndexOf(ControlChars.Lf, Math.Min(position, text.Length))
                If lineEnd < 0 Then Return text.Length - Start
                position = lineEnd + 1
            Next
            Return position - Start
        End Get
    End Property

    Friend Function CellTexts() As List(Of String())
        Dim text As String = Body.Box.Text
        Dim part As String = text.Substring(Math.Min(Start, text.Length), Math.Max(0, Math.Min(Length, text.Length - Start)))
        Return part.TrimEnd(ControlChars.Lf).Split(ControlChars.Lf).Select(Function(r) r.Split(ControlChars.Tab)).ToList()
    End Function

    Public ReadOnly Property Rows As TableRowCollection
        Get
            Return New TableRowCollection(Me)
        End Get
    End Property

    Public ReadOnly Property Columns As TableColumnCollection
        Get
            Return New TableColumnCollection(Me)
        End Get
    End Property

    Public ReadOnly Property Cells As TableCellCollection
        Get
            Return New TableCellCollection(Me)
        End Get
    End Property
End Class

Public Class TableRowCollection
    Private ReadOnly _Table As Table

    Friend Sub New(ByVal table As Table)
        _Table = table
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Table.RowCount
        End Get
    End Property
End Class

Public Class TableColumnCollection
    Private ReadOnly _Table As Table

    Friend Sub New(ByVal table As Table)
        _Table = table
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Table.ColumnCount
        End Get
    End Property
End Class

''' <summary>A cell; Row and Column count from 1, Start from 1.</summary>
Public Class TableCell
    Friend Sub New(ByVal row As Integer, ByVal column As Integer, ByVal start As Integer, ByVal text As String)
        Me.Row = row
        Me.Column = column
        Me.Start = start
        Me.Text = text
    End Sub

    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer
    Public ReadOnly Property Start As Integer
    Public ReadOnly Property Text As String
End Class

Public Class TableCellCollection
    Implements IEnumerable

    Private ReadOnly _Table As Table

    Friend Sub New(ByVal table As Table)
        _Table = table
    End Sub

    Private Function Items() As List(Of TableCell)
        Dim cells As New List(Of TableCell)
        Dim position As Integer = _Table.Start
        Dim row As Integer = 1
        For Each texts As String() In _Table.CellTexts()
            Dim column As Integer = 1
            For Each text As String In texts
                cells.Add(New TableCell(row, column, position + 1, text))
                position += text.Length + 1
                column += 1
            Next
            row += 1
        Next
        Return cells
    End Function

    Public Function GetItem(ByVal row As Integer, ByVal column As Integer) As TableCell
        Return Items().FirstOrDefault(Function(c) c.Row = row AndAlso c.Column = column)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items().GetEnumerator()
    End Function
End Class

Public Class TableCollection
    Implements IEnumerable

    Private ReadOnly _Owner As Func(Of TextBody)

    Friend Sub New(ByVal owner As Func(Of TextBody))
        _Owner = owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Owner().TableList.Count
        End Get
    End Property

    ''' <summary>Inserts an empty table at the input position.</summary>
    Public Function Add(ByVal rows As Integer, ByVal columns As Integer) As Boolean
        Dim body As TextBody = _Owner()
        Dim row As String = New String(ControlChars.Tab, Math.Max(0, columns - 1)) & vbLf
        Dim table As New Table With {.Body = body, .Start = body.Box.SelectionStart, .RowCount = rows, .ColumnCount = columns}
        ' The table's text goes straight into the selection, and Add always gives True, while TX
        ' Text Control returns False when a table cannot be inserted at the input position.
        body.Box.SelectedText = String.Concat(Enumerable.Repeat(row, Math.Max(1, rows)))
        body.TableList.Add(table)
        Return True
    End Function

    ''' <summary>Removes the table at the input position and its text.</summary>
    Public Function Remove() As Boolean
        Dim body As TextBody = _Owner()
        Dim position As Integer = body.Box.SelectionStart
        Dim table As Table = body.TableList.FirstOrDefault(Function(t) position >= t.Start AndAlso position <= t.Start + t.Length)
        If table Is Nothing Then Return False
        body.TableList.Remove(table)
        body.ReplaceRange(table.Start, table.Length, "")
        body.Box.Select(table.Start, 0)
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Owner().TableList.ToList().GetEnumerator()
    End Function
End Class
