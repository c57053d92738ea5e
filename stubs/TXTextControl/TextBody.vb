' Stand-in for TX Text Control: the text of a document part (main text, header, footer, text frame)
' held in a RichTextBox, with the fields, images, tables and frames that the part holds. Text
' fields keep their place while the text around them changes.
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Friend Class TextBody
    Friend ReadOnly Box As RichTextBox
    Friend Document As DocumentState
    Friend ReadOnly Fields As New List(Of TextField)
    Friend ReadOnly ImageList As New List(Of Image)
    Friend ReadOnly TableList As New List(Of Table)
    Friend ReadOnly FrameList As New List(Of TextFrame)
    Friend ReadOnly ChartList As New List(Of ChartFrame)
    Private _LastText As String = ""
    Private _Selection As Selection

    Friend Sub New(ByVal box As RichTextBox)
        Me.Box = box
        AddHandler box.TextChanged, AddressOf OnTextChanged
    End Sub

    Friend ReadOnly Property Selection As Selection
        Get
            If _Selection Is Nothing Then _Selection = New Selection(Me)
            Return _Selection
        End Get
    End Property

    ''' <summary>Moves the fields behind a change of the text, and drops the fields that the change removed.</summary>
    Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim newText As String = Box.Text
        Dim oldText As String = _LastText
        _LastText = newText
        If Fields.Count = 0 AndAlso ImageList.Count = 0 AndAlso TableList.Count = 0 Then Return
        Dim prefix As Integer = 0
        Dim limit As Integer = Math.Min(oldText.Length, newText.Length)
        While prefix < limit AndAlso oldText(prefix) = newText(prefix)
            prefix += 1
        End While
        Dim suffix As Integer = 0
        While suffix < limit - prefix AndAlso oldText(oldText.Length - 1 - suffix) = newText(newText.Length - 1 - suffix)
            suffix += 1
        End While
        Dim removedEnd As Integer = oldText.Length - suffix
        Dim delta As Integer = newText.Length - oldText.Length
        For Each field As TextField In Fields.ToArray()
            If field.Updating Then Continue For
            Dim start As Integer = field.Start - 1
            Dim finish As Integer = start + field.Length
            If finish <= prefix Then
                Continue For
            ElseIf start >= removedEnd Then
                field.Place(field.Start + delta, field.Length)
            ElseIf start >= prefix AndAlso finish <= removedEnd AndAlso field.Length > 0 Then
                ' A field whose whole text the change removed is only taken out of the list and
                ' detached; this handler raises no TextFieldDeleted event, whereas TX Text Control
                ' reports a field deleted by editing through that event.
                Fields.Remove(field)
                field.Body = Nothing
            Else
                field.Place(field.Start, Math.Max(0, field.Length + delta))
            End If
        Next
        For Each img As Image In ImageList
            If img.TextPosition >= removedEnd Then img.TextPosition += delta
        Next
        For Each table As Table In TableList
            If table.Start >= removedEnd Then table.Start += delta
        Next
    End Sub

    Friend Sub ResetTracking()
        _LastText = Box.Text
    End Sub

    Friend Sub Clear()
        Fields.Clear()
        ImageList.Clear()
        TableList.Clear()
        FrameList.Clear()
        ChartList.Clear()
        Box.Clear()
        ResetTracking()
    End Sub

    ''' <summary>Replaces a range of the text, keeping the formatting found at its start.</summary>
    Friend Sub ReplaceRange(ByVal start As Integer, ByVal length As Integer, ByVal text As String)
        Dim selStart As Integer = Box.SelectionStart
        Dim selLength As Integer = Box.SelectionLength
        Box.Select(Math.Max(0, Math.Min(start, Box.TextLength)), Math.Max(0, length))
        Box.SelectedText = text
        Box.Select(selStart, selLength)
    End Sub

#Region "Load and save"

    ''' <summary>The text in a format, as the bytes of a file.</summary>
    Friend Function SaveBytes(ByVal format As StreamType, ByVal selectionOnly As Boolean) As Byte()
        Select Case format
            Case StreamType.PlainText
                Return Encoding.Default.GetBytes(SaveString(StringStreamType.PlainText, selectionOnly))
            Case StreamType.HTMLFormat
                Return Encoding.UTF8.GetBytes(SaveString(StringStreamType.HTMLFormat, selectionOnly))
            Case StreamType.WordprocessingML
                Return DocxFormat.Write(Me, selectionOnly)
            Case Else
                Return Encoding.Default.GetBytes(SaveString(StringStreamType.RichTextFormat, selectionOnly))
        End Select
    End Function

    Friend Function SaveString(ByVal format As StringStreamType, ByVal selectionOnly As Boolean) As String
        Select Case format
            Case StringStreamType.PlainText
                Dim text As String = If(selectionOnly, Box.SelectedText, Box.Text)
                Return text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            Case StringStreamType.HTMLFormat
                Dim html As New StringBuilder("<html><body>")
                For Each line As String In If(selectionOnly, Box.SelectedText, Box.Text).Replace(vbCr, "").Split(ControlChars.Lf)
                    html.Append("<p>").Append(Net.WebUtility.HtmlEncode(line)).Append("</p>")
                Next
                Return html.Append("</body></html>").ToString()
            Case Else
                Return If(selectionOnly, Box.SelectedRtf, AddFieldTable(AddLayout(TrimLastParagraph(Box.Rtf))))
        End Select
    End Function

    ''' <summary>The RichTextBox ends its RTF with a paragraph mark even where the text has none; it is dropped so that a load gives the same text.</summary>
    Private Function TrimLastParagraph(ByVal rtf As String) As String
        If Box.Text.EndsWith(vbLf) Then Return rtf
        Dim at As Integer = rtf.LastIndexOf("\par", StringComparison.Ordinal)
        If at < 0 OrElse rtf.Substring(at + 4).Trim(" "c, ControlChars.Cr, ControlChars.Lf) <> "}" Then Return rtf
        Return rtf.Remove(at, 4)
    End Function

    ''' <summary>Loads the bytes of a file in a format; selectionOnly puts them in place of the selection.</summary>
    Friend Sub LoadBytes(ByVal data As Byte(), ByVal format As StreamType, ByVal selectionOnly As Boolean)
        Select Case format
            Case StreamType.PlainText
                LoadString(Encoding.Default.GetString(data), StringStreamType.PlainText, selectionOnly)
            Case StreamType.HTMLFormat
                LoadString(Encoding.UTF8.GetString(data), StringStreamType.HTMLFormat, selectionOnly)
            Case StreamType.WordprocessingML
                DocxFormat.Read(Me, data, selectionOnly)
            Case Else
                ' RTF as written here (also for DOC and the control's own format); other binary files (DOC, PDF) are not read.
                Dim text As String = Encoding.Default.GetString(data)
                If text.StartsWith("{\rtf") Then
                    LoadString(text, StringStreamType.RichTextFormat, selectionOnly)
                Else
                    LoadString(If(format = StreamType.MSWord OrElse format = StreamType.AdobePDF, "", text), StringStreamType.PlainText, selectionOnly)
                End If
        End Select
    End Sub

    Friend Sub LoadString(ByVal text As String, ByVal format As StringStreamType, ByVal selectionOnly As Boolean)
        If text Is Nothing Then text = ""
        If format = StringStreamType.HTMLFormat Then
            text = HtmlToText(text)
            format = StringStreamType.PlainText
        End If
        Dim fieldTable As String = Nothing
        Dim styleTable As String = Nothing
        Dim pictures As New List(Of Image)
        If format = StringStreamType.RichTextFormat Then text = TakePictures(TakeTable(TakeTable(text, FieldTableTag, fieldTable), StyleTableTag, styleTable), pictures)
        If Not selectionOnly Then Clear()
        Dim offset As Integer = Box.SelectionStart
        If format <> StringStreamType.RichTextFormat Then text = text.Replace(vbCrLf, vbLf)
        If format = StringStreamType.RichTextFormat Then
            If selectionOnly Then Box.SelectedRtf = text Else Box.Rtf = text
        Else
            If selectionOnly Then Box.SelectedText = text Else Box.Text = text
        End If
        ResetTracking()
        If fieldTable IsNot Nothing Then RestoreFields(fieldTable, If(selectionOnly, offset, 0))
        For Each picture As Image In pictures
            picture.Body = Me
            picture.TextPosition += If(selectionOnly, offset, 0)
            ImageList.Add(picture)
        Next
        If styleTable IsNot Nothing AndAlso Not selectionOnly Then RestoreStyles(styleTable)
    End Sub

    Private Shared Function HtmlToText(ByVal html As String) As String
        Dim body As String = RegularExpressions.Regex.Replace(html, "(?is)<(script|style|head)[^>]*>.*?</\1>", "")
        body = RegularExpressions.Regex.Replace(body, "(?i)<br\s*/?>|</p>|</div>|</h\d>|</li>|</tr>", vbLf)
        body = RegularExpressions.Regex.Replace(body, "<[^>]*>", "")
        Return Net.WebUtility.HtmlDecode(body).Trim(ControlChars.Lf, ControlChars.Cr, " "c)
    End Function

    ' Fields and styles are kept in RTF destinations that readers skip:
    ' {\*\txfields kind,id,start,length,editable,deleteable,name[,type,parameters...];...}
    ' {\*\txstyles kind,name,font,size,bold,italic,underline,strikeout,colour,baseline;...}
    Private Const FieldTableTag As String = "{\*\txfields "
    Private Const StyleTableTag As String = "{\*\txstyles "

    Private Function AddFieldTable(ByVal rtf As String) As String
        If Not rtf.TrimEnd().EndsWith("}") Then Return rtf
        Dim table As New StringBuilder()
        For Each field As TextField In Fields
            table.Append(field.Kind).Append(","c).Append(field.ID).Append(","c).Append(field.Start).Append(","c).Append(field.Length).Append(","c)
            table.Append(If(field.Editable, 1, 0)).Append(","c).Append(If(field.Deleteable, 1, 0)).Append(","c)
            table.Append(Uri.EscapeDataString(If(field.Name, "")))
            Dim application As ApplicationField = TryCast(field, ApplicationField)
            If application IsNot Nothing Then
                table.Append(","c).Append(Uri.EscapeDataString(application.TypeName))
                For Each parameter As String In application.Parameters
                    table.Append(","c).Append(Uri.EscapeDataString(If(parameter, "")))
                Next
            End If
            table.Append(";"c)
        Next
        Dim styles As New StringBuilder()
        If Document IsNot Nothing Then
            For Each style As FormattingStyle In Document.Styles
                styles.Append(If(TypeOf style Is InlineStyle, "I", "P")).Append(","c).Append(Uri.EscapeDataString(style.Name)).Append(","c)
                styles.Append(Uri.EscapeDataString(style.FontName)).Append(","c).Append(style.FontSize).Append(","c)
                styles.Append(If(style.Bold, 1, 0)).Append(","c).Append(If(style.Italic, 1, 0)).Append(","c).Append(CInt(style.Underline)).Append(","c)
                styles.Append(If(style.Strikeout, 1, 0)).Append(","c).Append(style.ForeColor.ToArgb()).Append(","c).Append(style.Baseline).Append(";"c)
            Next
        End If
        Dim extra As String = If(table.Length > 0, FieldTableTag & table.ToString() & "}", "") & If(styles.Length > 0, StyleTableTag & styles.ToString() & "}", "")
        If extra = "" Then Return rtf
        Dim trimmed As String = rtf.TrimEnd()
        Return trimmed.Substring(0, trimmed.Length - 1) & extra & "}"
    End Function

    ' Mono's RichTextBox writes neither the alignment of the paragraphs nor pictures into its RTF, and
    ' reads a picture as a character of its text: the alignment (\ql, \qc, \qr) and the images
    ' ({\pict\pngblip ...} at their text positions) are written here, and a load takes the pictures
    ' out before the box reads the text.

    ''' <summary>The alignment of each paragraph (when one is not left aligned) and the images, put into the RTF of the box.</summary>
    Private Function AddLayout(ByVal rtf As String) As String
        Dim places As List(Of Integer) = Walk(rtf, Nothing)
        Dim inserts As New List(Of KeyValuePair(Of Integer, String))
        Dim text As String = Box.Text
        Dim keepStart As Integer = Box.SelectionStart
        Dim keepLength As Integer = Box.SelectionLength
        Dim aligned As Boolean = False
        Dim start As Integer = 0
        Do
            Box.Select(start, 0)
            Dim word As String = "\ql "
            If Box.SelectionAlignment = Windows.Forms.HorizontalAlignment.Center Then word = "\qc "
            If Box.SelectionAlignment = Windows.Forms.HorizontalAlignment.Right Then word = "\qr "
            aligned = aligned OrElse word <> "\ql "
            inserts.Add(New KeyValuePair(Of Integer, String)(Place(places, start, rtf), word))
            start = text.IndexOf(ControlChars.Lf, start) + 1
        Loop While start > 0
        Box.Select(keepStart, keepLength)
        If Not aligned Then inserts.Clear()
        For Each picture As Image In ImageList
            If picture.Picture Is Nothing Then Continue For
            Using stream As New MemoryStream()
                picture.Picture.Save(stream, Imaging.ImageFormat.Png)
                inserts.Add(New KeyValuePair(Of Integer, String)(Place(places, picture.TextPosition, rtf),
                    "{\pict\pngblip\picw" & picture.Picture.Width & "\pich" & picture.Picture.Height & "\picwgoal" & picture.Size.Width &
                    "\pichgoal" & picture.Size.Height & " " & BitConverter.ToString(stream.ToArray()).Replace("-", "") & "}"))
            End Using
        Next
        For Each insert As KeyValuePair(Of Integer, String) In inserts.OrderByDescending(Function(i) i.Key)
            rtf = rtf.Insert(insert.Key, insert.Value)
        Next
        Return rtf
    End Function

    ''' <summary>Where the character at a text position stands in the RTF; the end of the text is before the last brace.</summary>
    Private Shared Function Place(ByVal places As List(Of Integer), ByVal position As Integer, ByVal rtf As String) As Integer
        If position >= 0 AndAlso position < places.Count Then Return places(position)
        Return rtf.LastIndexOf("}"c)
    End Function

    ''' <summary>Takes the pictures out of the RTF and gives them as images at their text positions.</summary>
    Private Shared Function TakePictures(ByVal rtf As String, ByVal pictures As List(Of Image)) As String
        Dim groups As New List(Of Integer())
        Walk(rtf, groups)
        For n As Integer = groups.Count - 1 To 0 Step -1
            Dim group As String = rtf.Substring(groups(n)(0), groups(n)(1) - groups(n)(0) + 1)
            rtf = rtf.Remove(groups(n)(0), group.Length)
            ' The data is what stays of the group without its inner groups and control words.
            Dim inner As String = group.Substring(1, group.Length - 2)
            While RegularExpressions.Regex.IsMatch(inner, "\{[^{}]*\}")
                inner = RegularExpressions.Regex.Replace(inner, "\{[^{}]*\}", "")
            End While
            Dim hex As String = RegularExpressions.Regex.Replace(RegularExpressions.Regex.Replace(inner, "\\[a-z]+-?\d* ?", ""), "[^0-9A-Fa-f]", "")
            Dim data(hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                data(i) = Convert.ToByte(hex.Substring(2 * i, 2), 16)
            Next
            Dim picture As Image
            Try
                picture = New Image(System.Drawing.Image.FromStream(New MemoryStream(data)))
            Catch ex As ArgumentException
                Continue For
            End Try
            Dim width As RegularExpressions.Match = RegularExpressions.Regex.Match(group, "\\picwgoal(\d+)")
            Dim height As RegularExpressions.Match = RegularExpressions.Regex.Match(group, "\\pichgoal(\d+)")
            If width.Success AndAlso height.Success Then picture.Size = New Size(CInt(width.Groups(1).Value), CInt(height.Groups(1).Value))
            picture.TextPosition = groups(n)(2)
            pictures.Insert(0, picture)
        Next
        Return rtf
    End Function

    ''' <summary>
    ''' Walks the RTF: gives where each character of the text stands in it (a paragraph mark, a tab,
    ''' an escaped or a hex character counts as one) and adds each picture group as its first and last
    ''' index and the text position it stands at. Groups that hold no text are skipped.
    ''' </summary>
    Private Shared Function Walk(ByVal rtf As String, ByVal pictures As List(Of Integer())) As List(Of Integer)
        Dim places As New List(Of Integer)
        Dim token As New RegularExpressions.Regex("\G\\(?:([a-z]+)(-?\d+)? ?|'[0-9a-fA-F]{2}|([\\{}~_])|.)", RegularExpressions.RegexOptions.Singleline)
        Dim depth As Integer = 0
        Dim skipped As Integer = 0
        Dim pictureStart As Integer = -1
        Dim i As Integer = 0
        While i < rtf.Length
            Dim c As Char = rtf(i)
            If c = "{"c Then
                depth += 1
                Dim word As RegularExpressions.Match = RegularExpressions.Regex.Match(rtf.Substring(i + 1, Math.Min(12, rtf.Length - i - 1)), "^\\(\*|fonttbl|colortbl|stylesheet|info|pict)")
                If skipped = 0 AndAlso word.Success Then
                    skipped = depth
                    If word.Groups(1).Value = "pict" Then pictureStart = i
                End If
                i += 1
            ElseIf c = "}"c Then
                If depth = skipped Then
                    skipped = 0
                    If pictureStart >= 0 AndAlso pictures IsNot Nothing Then pictures.Add({pictureStart, i, places.Count})
                    pictureStart = -1
                End If
                depth -= 1
                i += 1
            ElseIf c = "\"c Then
                Dim m As RegularExpressions.Match = token.Match(rtf, i)
                Dim word As String = m.Groups(1).Value
                Dim counts As Boolean = If(m.Groups(1).Success, word = "par" OrElse word = "line" OrElse word = "tab" OrElse word = "u", m.Groups(3).Success OrElse m.Value.StartsWith("\'"))
                If skipped = 0 AndAlso counts Then places.Add(i)
                i += Math.Max(1, m.Length)
                ' The character after \uN stands in for readers without Unicode.
                If word = "u" AndAlso i < rtf.Length AndAlso rtf(i) <> "\"c AndAlso rtf(i) <> "{"c AndAlso rtf(i) <> "}"c Then i += 1
            Else
                If skipped = 0 AndAlso depth > 0 AndAlso c <> ControlChars.Cr AndAlso c <> ControlChars.Lf Then places.Add(i)
                i += 1
            End If
        End While
        Return places
    End Function

    Private Shared Function TakeTable(ByVal rtf As String, ByVal tag As String, ByRef table As String) As String
        Dim at As Integer = rtf.IndexOf(tag, StringComparison.Ordinal)
        If at < 0 Then Return rtf
        Dim finish As Integer = rtf.IndexOf("}"c, at + tag.Length)
        If finish < 0 Then Return rtf
        table = rtf.Substring(at + tag.Length, finish - at - tag.Length)
        Return rtf.Remove(at, finish - at + 1)
    End Function

    Private Sub RestoreStyles(ByVal table As String)
        If Document Is Nothing Then Return
        Document.Styles.Clear()
        For Each entry As String In table.Split(";"c)
            Dim parts As String() = entry.Split(","c)
            If parts.Length < 10 Then Continue For
            Dim name As String = Uri.UnescapeDataString(parts(1))
            Dim style As FormattingStyle = If(parts(0) = "I", CType(New InlineStyle(name), FormattingStyle), New ParagraphStyle(name))
            style.FontName = Uri.UnescapeDataString(parts(2))
            style.FontSize = CInt(parts(3))
            style.Bold = parts(4) = "1"
            style.Italic = parts(5) = "1"
            style.Underline = CType(CInt(parts(6)), FontUnderlineStyle)
            style.Strikeout = parts(7) = "1"
            style.ForeColor = Color.FromArgb(CInt(parts(8)))
            style.Baseline = CInt(parts(9))
            Document.Styles.Add(style)
        Next
    End Sub

    Private Sub RestoreFields(ByVal table As String, ByVal offset As Integer)
        For Each entry As String In table.Split(";"c)
            Dim parts As String() = entry.Split(","c)
            If parts.Length < 7 Then Continue For
            Dim field As TextField
            Select Case parts(0)
                Case "A" : field = New ApplicationField()
                Case "P" : field = New PageNumberField()
                Case Else : field = New TextField()
            End Select
            field.ID = CInt(parts(1))
            field.Editable = parts(4) = "1"
            field.Deleteable = parts(5) = "1"
            field.Name = Uri.UnescapeDataString(parts(6))
            Dim application As ApplicationField = TryCast(field, ApplicationField)
            If application IsNot Nothing AndAlso parts.Length > 7 Then
                application.TypeName = Uri.UnescapeDataString(parts(7))
                application.Parameters = parts.Skip(8).Select(Function(p) Uri.UnescapeDataString(p)).ToArray()
            End If
            field.Attach(Me, CInt(parts(2)) + offset, CInt(parts(3)))
            Fields.Add(field)
        Next
    End Sub

#End Region

#Region "Positions"

    ''' <summary>The space above or below the paragraph at a position, in twips.</summary>
    Friend Function Distance(ByVal position As Integer, ByVal above As Boolean) As Integer
        Dim value As Integer = 0
        If Document IsNot Nothing Then Document.Distances.TryGetValue(ParagraphStart(position) & If(above, "T", "B"), value)
        Return value
    End Function

    Friend Sub SetDistance(ByVal position As Integer, ByVal above As Boolean, ByVal value As Integer)
        If Document IsNot Nothing Then Document.Distances(ParagraphStart(position) & If(above, "T", "B")) = value
    End Sub

    Private Function ParagraphStart(ByVal position As Integer) As Integer
        If position <= 0 Then Return 0
        Return Box.Text.LastIndexOf(ControlChars.Lf, Math.Min(position, Box.TextLength) - 1) + 1
    End Function

    ''' <summary>The position of a character in twips, from the top left of the text.</summary>
    Friend Function CharBounds(ByVal position As Integer) As Rectangle
        Dim index As Integer = Math.Max(0, Math.Min(position, Math.Max(0, Box.TextLength - 1)))
        Dim point As Point = Box.GetPositionFromCharIndex(index)
        Dim height As Integer = Box.Font.Height
        ' Width and height come from the font of the whole box: the height is that font's height
        ' and the width is half of it, whatever the character's own font and size. TX Text Control
        ' gives the bounds of the character as it is laid out.
        Return New Rectangle(Units.PixelsToTwips(point.X), Units.PixelsToTwips(point.Y), Units.PixelsToTwips(height \ 2), Units.PixelsToTwips(height))
    End Function

#End Region

End Class

''' <summary>Conversions between twips, pixels and the measuring units of the page.</summary>
Friend Module Units
    Friend Const TwipsPerInch As Double = 1440

    Friend Function PixelsToTwips(ByVal pixels As Double) As Integer
        Return CInt(pixels * TwipsPerInch / 96)
    End Function

    Friend Function TwipsToPixels(ByVal twips As Double) As Integer
        Return CInt(twips * 96 / TwipsPerInch)
    End Function

    Friend Function TwipsPerUnit(ByVal unit As MeasuringUnit) As Double
        Select Case unit
            Case MeasuringUnit.Millimeter : Return TwipsPerInch / 25.4
            Case MeasuringUnit.Centimeter : Return TwipsPerInch / 2.54
            Case MeasuringUnit.Inch : Return TwipsPerInch
            Case MeasuringUnit.Point : Return 20
            Case MeasuringUnit.HundredthsOfAnInch : Return TwipsPerInch / 100
            Case Else : Return 1
        End Select
    End Function
End Module
