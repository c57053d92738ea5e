Imports System.Drawing
Imports System.Runtime.InteropServices
Imports TXTextControl
Imports TXTextControl.DocumentServer


Public Class ClassRenderRtfToImage

    Const CmToTwips As Integer = 567

    Private Shared ExportFilters As ClassImageFilterIndexTx
    Private Shared ImportFilters As ClassImageFilterIndexTx

    Private Overloads Shared Function mmToTwips(ByVal Width As Double) As Integer

        mmToTwips = Width / 10 * CmToTwips
    End Function

    Private Overloads Shared Function TwipsToMm(ByVal Width As Integer) As Double

        TwipsToMm = Width / CmToTwips * 10
    End Function

    ''' <summary>
    ''' Flattens an RTF string into a list of ClassPageImage's that can be used to paginate a report.
    ''' </summary>
    ''' <param name="t1"> </param>
    ''' <param name="RtfString">Text to flatten </param>
    ''' <param name="PageHeight">Page height in millimetres </param>
    ''' <param name="PageWidth">Page width in millimetres </param>
    ''' <param name="DeltaTop">Set to 0 if no artificial header is required, otherwise set to the page top margin in millimetres </param>
    ''' <param name="SafetyMarginRight">Prevents the right edge of the page from being clipped when rendering from a report </param>
    ''' <returns>List of ClassPageImage's </returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetImageCollectionFromPages(ByRef t1 As TXTextControl.ServerTextControl, _
                                                          ByVal RtfString As String, _
                                                          ByVal PageHeight As Double, _
                                                          ByRef PageWidth As Double, _
                                                          ByVal DeltaTop As Double, _
                                                          ByVal SafetyMarginRight As Double, _
                                                          ByVal StripTrailingLineBreak As Boolean) As List(Of ClassPageImage)

        Dim PageImages As New List(Of ClassPageImage)

        If ExportFilters Is Nothing Then
            ExportFilters = New ClassImageFilterIndexTx(t1.Images.ExportFilters)
            ImportFilters = New ClassImageFilterIndexTx(t1.Images.ImportFilters)
        End If

        Dim blImageTransformed As Boolean = False

        If global_druck.UseFastRendering Then
            t1.ResetContents()
            If RtfString IsNot Nothing Then
                If ModBpIniNET.Left(RtfString, 5) = "{\rtf" Then
                    If InStr(RtfString, "\f0") <= 0 Then
                        t1.Font = New System.Drawing.Font(global_druck.DefaultFont, global_druck.DefaultFontSize)
                    End If
                    t1.Append(RtfString, StringStreamType.RichTextFormat, AppendSettings.DoNotUseExistingFormatting)
                Else
                    t1.Font = New System.Drawing.Font(global_druck.DefaultFont, global_druck.DefaultFontSize)
                    t1.Append(RtfString, StringStreamType.PlainText, AppendSettings.DoNotUseExistingFormatting)
                End If
            End If
        Else
            If RtfString Is Nothing Then
                t1.ResetContents()
            Else
                If ModBpIniNET.Left(RtfString, 5) = "{\rtf" Then
                    t1.Load(RtfString, StringStreamType.RichTextFormat)
                Else
                    t1.Load(RtfString, StringStreamType.PlainText)
                End If
            End If
        End If

        If t1.HeadersAndFooters.Count > 0 Then
            t1.HeadersAndFooters.Remove(HeaderFooterType.All)
        End If
        With t1
            .PageUnit = MeasuringUnit.Millimeter

            If PageWidth = -1 Then
                PageWidth = .PageSize.Width - .PageMargins.Left - .PageMargins.Right
            End If

            .PageMargins.Left = 0
            .PageMargins.Right = 0
            .PageMargins.Top = 0
            .PageMargins.Bottom = 0
        End With

        For Each Local_Image As TXTextControl.Image In t1.Images
            If Local_Image.FilterIndex = ImportFilters.GetFilterIndex(".tiff") And
                                                    1 = 0 Then
                Local_Image.ExportFilterIndex = ExportFilters.GetFilterIndex(".png")
                Local_Image.ExportCompressionQuality = 100
                blImageTransformed = True
            End If
        Next

        Try
            If blImageTransformed = True Then
                t1.Save(RtfString, StringStreamType.RichTextFormat)
                t1.Load(RtfString, StringStreamType.RichTextFormat)
                blImageTransformed = False
            End If
        Catch ex As Exception
        End Try

        If t1.Images.Count > 0 And t1.Paragraphs.Count > 0 Then
            Dim lastParLength As Object = t1.Paragraphs(1).Length
            For Each im As TXTextControl.Image In t1.Images
                If im.TextPosition <= lastParLength Then
                    If TwipsToMm(im.Size.Height * im.VerticalScaling / 100) > PageHeight - DeltaTop Then

                        ' insert line at the top of the document of the same height as the image offset
                        t1.Select(0, 0)
                        t1.Selection.Text = vbLf
                        t1.Select(0, 1)
                        t1.Selection.FontSize = 1

                        Exit For
                    End If
                End If
            Next
        End If

        If StripTrailingLineBreak = True Then
            t1.Selection.Start = -1
            t1.Selection.Start -= 1
            t1.Selection.Length = 1
            If t1.Selection.Text = vbCrLf Then
                t1.Selection.FontSize = 1
            End If
        End If

        t1.PageSize.Height = PageHeight
        t1.PageMargins.Right = 0
        If PageWidth <> -1 Then
            t1.PageSize.Width = PageWidth + SafetyMarginRight
            t1.PageMargins.Right = SafetyMarginRight
        Else
            PageWidth = t1.PageSize.Width
            t1.PageSize.Width = PageWidth + SafetyMarginRight
            t1.PageMargins.Right = SafetyMarginRight
        End If

        ' if there are tables AND images, only one or the other shows (not both!)

        Dim hasTable As Boolean = False
        If t1.Tables.Count > 0 Then
            hasTable = True
        End If

        If DeltaTop >= 1 Then
            If global_druck.UseFastRendering = False Or hasTable = True Then

                ' try inserting a one pixel image as a "filler" to push the text down to the page top margin

                Dim Pic As New TextFrame(New Size(1, 1))
                With Pic
                    .BorderWidth = 0
                    .BackColor = Color.Transparent
                End With
                With t1
                    .HeadersAndFooters.Add(HeaderFooterType.FirstPageHeader)
                    With .HeadersAndFooters.GetItem(HeaderFooterType.FirstPageHeader)
                        .Distance = 0
                        .Selection.FontSize = 1
                        .TextFrames.Add(Pic, TXTextControl.HorizontalAlignment.Left, -1, TextFrameInsertionMode.AboveTheText)
                        Pic.Transparency = 255
                        Pic.Selection.FontSize = 5
                        Pic.Size = New Size(1, mmToTwips(DeltaTop))
                    End With
                End With

            Else

                ' insert blank paragraph at the beginning of the document of the same line height as the header size.

                t1.Select(0, 0)
                t1.Selection.Text = vbCrLf
                t1.Paragraphs(2).Format.TopDistance = mmToTwips(DeltaTop)
                If DeltaTop > 0 And t1.Paragraphs(2).Format.TopDistance = 0 Then
                    ' insert a page break before the blank line in case the blank line
                    ' gets added at the end of a page as that results in the line content
                    ' on the page being skipped
                    t1.Selection.Text = vbFormFeed
                Else
                    t1.Paragraphs(1).Select()
                    t1.Selection.FontSize = 1
                End If

            End If

        End If

        If t1.GetPages.Count > 1 Then

            ' remove a trailing page break if any

            With t1.GetPages(t1.GetPages.Count)
                If .Length = 0 Then
                    t1.Selection.Start = .Start
                    t1.Selection.ParagraphFormat.BottomDistance = 0
                    t1.Selection.FontSize = 1
                End If
            End With


        End If

        Dim AllContentHeight As Double = TwipsToMm(t1.Lines(t1.Lines.Count).TextBounds.Bottom - t1.GetPages(t1.GetPages.Count).Bounds.Top)

        For Each Picture As TextFrame In t1.TextFrames
            If t1.Lines.GetItem(Picture.TextPosition).Page = t1.GetPages.Count Then
                Dim picHeight As Object = TwipsToMm(Picture.Lines(Picture.Lines.Count).TextBounds.Bottom) + TwipsToMm(Picture.Location.Y)
                If picHeight > AllContentHeight Then
                    AllContentHeight = picHeight
                End If
            End If
        Next
        For Each Chart As TextFrame In t1.Charts
            If t1.Lines.GetItem(Chart.TextPosition).Page = t1.GetPages.Count Then
                Dim chHeight As Object = TwipsToMm(Chart.Lines(Chart.Lines.Count).TextBounds.Bottom) + TwipsToMm(Chart.Location.Y)
                If chHeight > AllContentHeight Then
                    AllContentHeight = chHeight
                End If
            End If
        Next

        Dim imageCount As Integer = 1

        For Each Local_Image As TXTextControl.Image In t1.Images
            Dim BottomOfContent As Object = TwipsToMm(Local_Image.Size.Height * Local_Image.VerticalScaling / 100) + TwipsToMm(Local_Image.Location.Y)
            Dim firstLineOffset As Double = TwipsToMm(t1.Lines.GetItem(Local_Image.TextPosition).TextBounds.Y - t1.GetPages(t1.Lines.GetItem(Local_Image.TextPosition).Page).Bounds.Y)

            If (((Local_Image.InsertionMode And TextFrameInsertionMode.MoveWithText) = TextFrameInsertionMode.MoveWithText) Or
                    ((Local_Image.InsertionMode And TextFrameInsertionMode.AboveTheText) = TextFrameInsertionMode.AboveTheText)) AndAlso imageCount = t1.Images.Count Then
                ' if the image moves with the text or lies above the text and is the last image, adjust the height requirements to accomodate the first line offset
                BottomOfContent += firstLineOffset
            End If

            If Local_Image.FilterIndex = ImportFilters.GetFilterIndex(".wmf") Then
                Local_Image.ExportFilterIndex = ExportFilters.GetFilterIndex(".png")
                Local_Image.ExportCompressionQuality = 100
                blImageTransformed = True
            End If
            Dim pageOffset As Integer = 0
            Dim imagePage As Object = t1.Lines.GetItem(Local_Image.TextPosition).Page
            If imagePage = 1 And
                BottomOfContent > t1.Sections(t1.GetPages(1).Section).Format.PageSize.Height Then ' untested for methods that do not involve page break on content overflow
                pageOffset = 1
                BottomOfContent = BottomOfContent - (t1.Sections(t1.GetPages(1).Section).Format.PageSize.Height)
                If BottomOfContent > t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height Then
                    Dim addPages As Integer = BottomOfContent / t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height
                    BottomOfContent = BottomOfContent - (t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height * addPages)
                    pageOffset = pageOffset + addPages
                End If
            ElseIf imagePage > 1 AndAlso
                BottomOfContent > t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height Then 'might work ; untested for methods that do not involve page break on content overflow
                Dim addPages As Integer = BottomOfContent / t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height
                BottomOfContent = BottomOfContent - (t1.Sections(t1.GetPages(2).Section).Format.PageSize.Height * addPages)
                pageOffset = addPages
            End If
            If imagePage + pageOffset = t1.GetPages.Count Then
                If BottomOfContent > AllContentHeight Then
                    AllContentHeight = BottomOfContent
                End If
            End If
            imageCount += 1
        Next
        Dim PageImage As ClassPageImage = Nothing
        Dim CurrentPage As Integer = 1
        For Each Page As TXTextControl.Page In t1.GetPages
            Dim Height As Double = PageHeight
            Dim LastPageFlag As Boolean = False
            If CurrentPage = t1.GetPages.Count Then
                LastPageFlag = True
                Height = AllContentHeight
            End If

            PageImage = New ClassPageImage(Page.GetImage(TXTextControl.Page.PageContent.All), Height, LastPageFlag)
            PageImages.Add(PageImage)
            CurrentPage += 1
        Next

        t1.ResetContents()

        Return PageImages

    End Function

End Class
