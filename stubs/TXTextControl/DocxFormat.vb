' Stand-in for TX Text Control's DOCX filter: writes and reads the paragraphs, runs (font, size, bold,
' italic, underline, strike-out, colour), alignment and page settings of a text through
' DocumentFormat.OpenXml.
Imports System.Drawing
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Friend Module DocxFormat

    Friend Function Write(ByVal body As TextBody, ByVal selectionOnly As Boolean) As Byte()
        Dim box As Windows.Forms.RichTextBox = body.Box
        Dim first As Integer = If(selectionOnly, box.SelectionStart, 0)
        Dim last As Integer = If(selectionOnly, box.SelectionStart + box.SelectionLength, box.TextLength)
        Dim keepStart As Integer = box.SelectionStart, keepLength As Integer = box.SelectionLength
        Dim text As String = box.Text
        Dim content As New W.Body()
        Dim paragraph As W.Paragraph = NewParagraph(box, first)
        Dim runStart As Integer = first
        Dim runFont As Font = Nothing
        Dim runColor As Color = Color.Empty
        For i As Integer = first To last
            Dim atEnd As Boolean = i = last OrElse text(i) = vbLf
            Dim font As Font = Nothing
            Dim color As Color = Color.Empty
            If Not atEnd Then
                box.Select(i, 1)
                font = If(box.SelectionFont, box.Font)
                color = box.SelectionColor
            End If
            If atEnd OrElse (runFont IsNot Nothing AndAlso (Not font.Equals(runFont) OrElse color <> runColor)) Then
                If i > runStart AndAlso runFont IsNot Nothing Then paragraph.Append(NewRun(text.Substring(runStart, i - runStart), runFont, runColor))
                runStart = i
            End If
            If atEnd Then
                content.Append(paragraph)
                If i < last Then paragraph = NewParagraph(box, i + 1)
                runStart = i + 1
                runFont = Nothing
            Else
                runFont = font
                runColor = color
            End If
        Next
        ' Only the main text, the styles and one set of page settings are written here; headers,
        ' footers, section breaks, images and tables are left out, all of which TX Text Control's
        ' DOCX filter saves.
        Dim state As DocumentState = body.Document
        If state IsNot Nothing Then
            content.Append(New W.SectionProperties(
                New W.PageSize With {.Width = CUInt(state.PageWidth), .Height = CUInt(state.PageHeight)},
                New W.PageMargin With {.Left = CUInt(state.Margins(0)), .Top = CInt(state.Margins(1)), .Right = CUInt(state.Margins(2)), .Bottom = CInt(state.Margins(3))}))
        End If
        box.Select(keepStart, keepLength)
        Using stream As New MemoryStream()
            Using document As WordprocessingDocument = WordprocessingDocument.Create(stream, WordprocessingDocumentType.Document)
                Dim main As MainDocumentPart = document.AddMainDocumentPart()
                main.Document = New W.Document(content)
                If state IsNot Nothing AndAlso state.Styles.Count > 0 Then
                    main.AddNewPart(Of StyleDefinitionsPart)().Styles = New W.Styles(state.Styles.Select(Function(style) NewStyle(style)))
                End If
            End Using
            Return stream.ToArray()
        End Using
    End Function

    Private Function NewParagraph(ByVal box As Windows.Forms.RichTextBox, ByVal position As Integer) As W.Paragraph
        box.Select(System.Math.Min(position, box.TextLength), 0)
        Dim paragraph As New W.Paragraph()
        Select Case box.SelectionAlignment
            Case Windows.Forms.HorizontalAlignment.Center
                paragraph.Append(New W.ParagraphProperties(New W.Justification With {.Val = W.JustificationValues.Center}))
            Case Windows.Forms.HorizontalAlignment.Right
                paragraph.Append(New W.ParagraphProperties(New W.Justification With {.Val = W.JustificationValues.Right}))
        End Select
        Return paragraph
    End Function

    ''' <summary>A paragraph or inline style as a style definition of the document.</summary>
    Private Function NewStyle(ByVal style As FormattingStyle) As W.Style
        Dim properties As New W.StyleRunProperties(
            New W.RunFonts With {.Ascii = style.FontName, .HighAnsi = style.FontName},
            New W.FontSize With {.Val = (style.FontSize \ 10).ToString()})
        If style.Bold Then properties.Append(New W.Bold())
        If style.Italic Then properties.Append(New W.Italic())
        If style.Underline <> FontUnderlineStyle.None Then properties.Append(New W.Underline With {.Val = W.UnderlineValues.Single})
        If style.Strikeout Then properties.Append(New W.Strike())
        properties.Append(New W.Color With {.Val = String.Format("{0:X2}{1:X2}{2:X2}", style.ForeColor.R, style.ForeColor.G, style.ForeColor.B)})
        If style.Baseline <> 0 Then properties.Append(New W.Position With {.Val = (style.Baseline \ 10).ToString()})
        Return New W.Style(New W.StyleName With {.Val = style.Name}, properties) With {
            .Type = If(TypeOf style Is InlineStyle, W.StyleValues.Character, W.StyleValues.Paragraph), .StyleId = style.Name}
    End Function

    ''' <summary>Takes the paragraph and character styles of a document into the document state.</summary>
    Private Sub ReadStyles(ByVal part As StyleDefinitionsPart, ByVal state As DocumentState)
        If part?.Styles Is Nothing Then Return
        state.Styles.Clear()
        For Each definition As W.Style In part.Styles.Elements(Of W.Style)()
            Dim name As String = If(definition.StyleName?.Val?.Value, definition.StyleId?.Value)
            If name Is Nothing OrElse definition.Type Is Nothing Then Continue For
            Dim style As FormattingStyle
            If definition.Type.Value = W.StyleValues.Character Then
                style = New InlineStyle(name)
            ElseIf definition.Type.Value = W.StyleValues.Paragraph Then
                style = New ParagraphStyle(name)
            Else
                Continue For
            End If
            Dim properties As W.StyleRunProperties = definition.StyleRunProperties
            If properties IsNot Nothing Then
                If properties.RunFonts?.Ascii IsNot Nothing Then style.FontName = properties.RunFonts.Ascii.Value
                Dim halfPoints As Integer
                If properties.FontSize?.Val IsNot Nothing AndAlso Integer.TryParse(properties.FontSize.Val.Value, halfPoints) Then style.FontSize = halfPoints * 10
                style.Bold = IsOn(properties.Bold)
                style.Italic = IsOn(properties.Italic)
                If properties.Underline IsNot Nothing Then style.Underline = FontUnderlineStyle.Single
                style.Strikeout = IsOn(properties.Strike)
                If properties.Color?.Val IsNot Nothing AndAlso properties.Color.Val.Value.Length = 6 Then
                    Try
                        style.ForeColor = ColorTranslator.FromHtml("#" & properties.Color.Val.Value)
                    Catch ex As Exception
                    End Try
                End If
                Dim position As Integer
                If properties.Position?.Val IsNot Nothing AndAlso Integer.TryParse(properties.Position.Val.Value, position) Then style.Baseline = position * 10
            End If
            state.Styles.Add(style)
        Next
    End Sub

    Private Function NewRun(ByVal text As String, ByVal font As Font, ByVal color As Color) As W.Run
        Dim properties As New W.RunProperties(
            New W.RunFonts With {.Ascii = font.Name, .HighAnsi = font.Name},
            New W.FontSize With {.Val = CInt(System.Math.Round(font.SizeInPoints * 2)).ToString()})
        If font.Bold Then properties.Append(New W.Bold())
        If font.Italic Then properties.Append(New W.Italic())
        If font.Underline Then properties.Append(New W.Underline With {.Val = W.UnderlineValues.Single})
        If font.Strikeout Then properties.Append(New W.Strike())
        If Not color.IsEmpty AndAlso color.ToArgb() <> Color.Black.ToArgb() Then
            properties.Append(New W.Color With {.Val = String.Format("{0:X2}{1:X2}{2:X2}", color.R, color.G, color.B)})
        End If
        Dim run As New W.Run(properties)
        Dim parts As String() = text.Replace(vbCr, "").Split(ControlChars.Tab)
        For i As Integer = 0 To parts.Length - 1
            If i > 0 Then run.Append(New W.TabChar())
            If parts(i) <> "" Then run.Append(New W.Text(parts(i)) With {.Space = SpaceProcessingModeValues.Preserve})
        Next
        Return run
    End Function

    Friend Sub Read(ByVal body As TextBody, ByVal data As Byte(), ByVal selectionOnly As Boolean)
        Dim box As Windows.Forms.RichTextBox = body.Box
        If Not selectionOnly Then body.Clear()
        box.SelectedText = ""
        Dim baseFont As Font = box.Font
        Using stream As New MemoryStream(data)
            Using document As WordprocessingDocument = WordprocessingDocument.Open(stream, False)
                Dim content As W.Body = document.MainDocumentPart.Document.Body
                Dim firstParagraph As Boolean = True
                For Each paragraph As W.Paragraph In content.Descendants(Of W.Paragraph)()
                    If Not firstParagraph Then box.SelectedText = vbLf
                    firstParagraph = False
                    Dim paragraphStart As Integer = box.SelectionStart
                    For Each run As W.Run In paragraph.Descendants(Of W.Run)()
                        Dim text As New System.Text.StringBuilder()
                        For Each element As OpenXmlElement In run.ChildElements
                            If TypeOf element Is W.Text Then
                                text.Append(element.InnerText)
                            ElseIf TypeOf element Is W.TabChar Then
                                text.Append(ControlChars.Tab)
                            ElseIf TypeOf element Is W.Break OrElse TypeOf element Is W.CarriageReturn Then
                                text.Append(vbLf)
                            End If
                        Next
                        If text.Length = 0 Then Continue For
                        Dim start As Integer = box.SelectionStart
                        box.SelectedText = text.ToString()
                        box.Select(start, text.Length)
                        ApplyRun(box, run.RunProperties, baseFont)
                        box.Select(start + text.Length, 0)
                    Next
                    Dim justification As W.Justification = paragraph.ParagraphProperties?.Justification
                    If justification IsNot Nothing AndAlso justification.Val IsNot Nothing Then
                        Dim value As W.JustificationValues = justification.Val.Value
                        Dim keep As Integer = box.SelectionStart
                        box.Select(paragraphStart, 0)
                        ' Only centred and right alignment are applied, so a justified paragraph
                        ' loads left-aligned, whereas TX Text Control keeps justified paragraphs.
                        If value = W.JustificationValues.Center Then
                            box.SelectionAlignment = Windows.Forms.HorizontalAlignment.Center
                        ElseIf value = W.JustificationValues.Right Then
                            box.SelectionAlignment = Windows.Forms.HorizontalAlignment.Right
                        End If
                        box.Select(keep, 0)
                    End If
                Next
                If Not selectionOnly AndAlso body.Document IsNot Nothing Then ReadStyles(document.MainDocumentPart.StyleDefinitionsPart, body.Document)
                ' Only the section properties found directly in the body are read; headers,
                ' footers and section breaks are not loaded, whereas TX Text Control restores
                ' them.
                Dim section As W.SectionProperties = content.Elements(Of W.SectionProperties)().FirstOrDefault()
                If Not selectionOnly AndAlso section IsNot Nothing AndAlso body.Document IsNot Nothing Then
                    Dim size As W.PageSize = section.GetFirstChild(Of W.PageSize)()
                    If size?.Width IsNot Nothing Then body.Document.PageWidth = size.Width.Value
                    If size?.Height IsNot Nothing Then body.Document.PageHeight = size.Height.Value
                    Dim margin As W.PageMargin = section.GetFirstChild(Of W.PageMargin)()
                    If margin IsNot Nothing Then
                        If margin.Left IsNot Nothing Then body.Document.Margins(0) = margin.Left.Value
                        If margin.Top IsNot Nothing Then body.Document.Margins(1) = margin.Top.Value
                        If margin.Right IsNot Nothing Then body.Document.Margins(2) = margin.Right.Value
                        If margin.Bottom IsNot Nothing Then body.Document.Margins(3) = margin.Bottom.Value
                    End If
                    body.Document.Changed()
                End If
            End Using
        End Using
        body.ResetTracking()
    End Sub

    Private Sub ApplyRun(ByVal box As Windows.Forms.RichTextBox, ByVal properties As W.RunProperties, ByVal baseFont As Font)
        Dim name As String = baseFont.Name
        Dim size As Single = baseFont.SizeInPoints
        Dim style As FontStyle = FontStyle.Regular
        If properties IsNot Nothing Then
            If properties.RunFonts?.Ascii IsNot Nothing Then name = properties.RunFonts.Ascii.Value
            Dim halfPoints As Single
            If properties.FontSize?.Val IsNot Nothing AndAlso Single.TryParse(properties.FontSize.Val.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, halfPoints) Then size = halfPoints / 2
            If IsOn(properties.Bold) Then style = style Or FontStyle.Bold
            If IsOn(properties.Italic) Then style = style Or FontStyle.Italic
            If properties.Underline IsNot Nothing AndAlso (properties.Underline.Val Is Nothing OrElse properties.Underline.Val.Value <> W.UnderlineValues.None) Then style = style Or FontStyle.Underline
            If IsOn(properties.Strike) Then style = style Or FontStyle.Strikeout
            If properties.Color?.Val IsNot Nothing AndAlso properties.Color.Val.Value.Length = 6 Then
                Try
                    box.SelectionColor = ColorTranslator.FromHtml("#" & properties.Color.Val.Value)
                Catch ex As Exception
                End Try
            End If
        End If
        Formats.SetFont(box, name, size, style)
    End Sub

    Private Function IsOn(ByVal toggle As W.OnOffType) As Boolean
        Return toggle IsNot Nothing AndAlso (toggle.Val Is Nothing OrElse toggle.Val.Value)
    End Function
End Module
