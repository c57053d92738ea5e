' Stand-in for TX Text Control's TextControl: the word-processing control, here a RichTextBox with
' the members that the callers use. Plain text and RTF load and save for real, DOCX through
' DocumentFormat.OpenXml, HTML as plain paragraphs, DOC and the control's own format as RTF.
' Selection, fonts, colours, alignment, lists, fields, images, tables and find/replace act on the
' RichTextBox; page layout, rulers and the format dialogs other than the font dialog are plain.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms

Public Class TextControl
    Inherits RichTextBox

    Friend ReadOnly State As DocumentState
    Private ReadOnly _InputFormat As InputFormat
    Private _LastField As TextField
    Private _ViewMode As ViewMode = ViewMode.PageView
    Private _ZoomFactor As Integer = 100
    Private _StatusBar As StatusBar

    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ChartClicked(ByVal sender As Object, ByVal e As ChartEventArgs)
    Public Event ChartDeleted(ByVal sender As Object, ByVal e As ChartEventArgs)
    Public Event ChartRightClicked(ByVal sender As Object, ByVal e As ChartEventArgs)
    Public Event DocumentLinkClicked(ByVal sender As Object, ByVal e As DocumentLinkEventArgs)
    Public Event FormattingStyleListChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event HeaderFooterActivated(ByVal sender As Object, ByVal e As HeaderFooterEventArgs)
    Public Event HeaderFooterDeactivated(ByVal sender As Object, ByVal e As HeaderFooterEventArgs)
    Public Event HypertextLinkClicked(ByVal sender As Object, ByVal e As HypertextLinkEventArgs)
    Public Event ImageClicked(ByVal sender As Object, ByVal e As ImageEventArgs)
    Public Event ImageCreated(ByVal sender As Object, ByVal e As ImageEventArgs)
    Public Event ImageDeleted(ByVal sender As Object, ByVal e As ImageEventArgs)
    Public Event ImageRightClicked(ByVal sender As Object, ByVal e As ImageEventArgs)
    Public Event ImageSized(ByVal sender As Object, ByVal e As ImageEventArgs)
    Public Event InputPositionChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PageChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PageFormatChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TextContextMenuOpening(ByVal sender As Object, ByVal e As TextContextMenuEventArgs)
    Public Event TextFieldChanged(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFieldClicked(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFieldCreated(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFieldDeleted(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFieldEntered(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFieldLeft(ByVal sender As Object, ByVal e As TextFieldEventArgs)
    Public Event TextFrameClicked(ByVal sender As Object, ByVal e As TextFrameEventArgs)
    Public Event TextFrameDeactivated(ByVal sender As Object, ByVal e As TextFrameEventArgs)
    Public Event TextFrameDeleted(ByVal sender As Object, ByVal e As TextFrameEventArgs)
    Public Event TextFrameRightClicked(ByVal sender As Object, ByVal e As TextFrameEventArgs)
    Public Event Zoomed(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        State = New DocumentState(Me) With {.Owner = Me}
        State.LayoutChanged = Sub()
                                  RightMargin = State.TextWidthPixels
                                  RaiseEvent PageFormatChanged(Me, EventArgs.Empty)
                              End Sub
        _InputFormat = New InputFormat(Function() State.Active) With {.Styles = Function() State.Styles}
        DetectUrls = False
        AcceptsTab = True
        RightMargin = State.TextWidthPixels
    End Sub

#Region "Document parts"

    Public Property Selection As Selection
        Get
            Return Global.TXTextControl.Selection.Current(State.Active)
        End Get
        Set(value As Selection)
            State.Active.Box.Select(Math.Min(value.Start, State.Active.Box.TextLength), value.Length)
        End Set
    End Property

    Public ReadOnly Property InputFormat As InputFormat
        Get
            Return _InputFormat
        End Get
    End Property

    Public ReadOnly Property ParagraphFormat As ParagraphFormat
        Get
            Return Selection.ParagraphFormat
        End Get
    End Property

    Public Property InputPosition As InputPosition
        Get
            Return New InputPosition(State.Active)
        End Get
        Set(value As InputPosition)
            Dim position As Integer = value.TextPosition
            If value.TextFieldPosition = TextFieldPosition.InsideNextTextField Then position += 1
            State.Active.Box.Select(Math.Max(0, Math.Min(position, State.Active.Box.TextLength)), 0)
        End Set
    End Property

    Public ReadOnly Property TextFields As TextFieldCollection
        Get
            Return New TextFieldCollection(Function() State.Active)
        End Get
    End Property

    Public ReadOnly Property ApplicationFields As ApplicationFieldCollection
        Get
            Return New ApplicationFieldCollection(Function() State.Active)
        End Get
    End Property

    Public ReadOnly Property Images As ImageCollection
        Get
            Return New ImageCollection(Function() State.Active)
        End Get
    End Property

    Public ReadOnly Property Tables As TableCollection
        Get
            Return New TableCollection(Function() State.Active)
        End Get
    End Property

    Public ReadOnly Property TextFrames As TextFrameCollection
        Get
            Return New TextFrameCollection(Function() State.Main)
        End Get
    End Property

    Public ReadOnly Property Charts As ChartCollection
        Get
            Return New ChartCollection(Function() State.Main)
        End Get
    End Property

    Public ReadOnly Property Paragraphs As ParagraphCollection
        Get
            Return New ParagraphCollection(State.Active)
        End Get
    End Property

    Public Shadows ReadOnly Property Lines As LineCollection
        Get
            Return New LineCollection(State.Main)
        End Get
    End Property

    Public ReadOnly Property TextChars As TextCharCollection
        Get
            Return New TextCharCollection(State.Active)
        End Get
    End Property

    Public ReadOnly Property TextParts As TextPartCollection
        Get
            Return New TextPartCollection(State)
        End Get
    End Property

    Public ReadOnly Property Sections As SectionCollection
        Get
            Return New SectionCollection(State)
        End Get
    End Property

    Public ReadOnly Property HeadersAndFooters As HeaderFooterCollection
        Get
            Return New HeaderFooterCollection(State)
        End Get
    End Property

    Public ReadOnly Property ParagraphStyles As ParagraphStyleCollection
        Get
            Return New ParagraphStyleCollection(Function() State.Active, State.Styles)
        End Get
    End Property

    Public ReadOnly Property InlineStyles As InlineStyleCollection
        Get
            Return New InlineStyleCollection(Function() State.Active, State.Styles)
        End Get
    End Property

    ''' <summary>The number of pages.</summary>
    Public ReadOnly Property Pages As Integer
        Get
            Return State.GetPages().Count
        End Get
    End Property

#End Region

#Region "Page"

    Public Property PageUnit As MeasuringUnit
        Get
            Return State.PageUnit
        End Get
        Set(value As MeasuringUnit)
            State.PageUnit = value
        End Set
    End Property

    Public ReadOnly Property PageSize As PageSize
        Get
            Return State.PageSize
        End Get
    End Property

    Public ReadOnly Property PageMargins As PageMargins
        Get
            Return State.PageMargins
        End Get
    End Property

    Public Property ViewMode As ViewMode
        Get
            Return _ViewMode
        End Get
        Set(value As ViewMode)
            ' The value is only stored and the box is drawn the same in every mode, whereas TX
            ' Text Control switches between page view and a view without pages.
            _ViewMode = value
        End Set
    End Property

    ''' <summary>The zoom in percent.</summary>
    Public Shadows Property ZoomFactor As Integer
        Get
            Return _ZoomFactor
        End Get
        Set(value As Integer)
            _ZoomFactor = Math.Max(10, Math.Min(400, value))
            MyBase.ZoomFactor = _ZoomFactor / 100.0F
            RaiseEvent Zoomed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The scroll position in twips.</summary>
    Public Property ScrollLocation As Point
        Get
            Dim first As Point = GetPositionFromCharIndex(0)
            Return New Point(Units.PixelsToTwips(-first.X), Units.PixelsToTwips(-first.Y))
        End Get
        Set(value As Point)
            Dim index As Integer = GetCharIndexFromPosition(New Point(0, Math.Max(0, Units.TwipsToPixels(value.Y) - Units.TwipsToPixels(ScrollLocation.Y))))
            Dim keep As Integer = SelectionStart, keepLength As Integer = SelectionLength
            Me.Select(index, 0)
            ScrollToCaret()
            Me.Select(keep, keepLength)
        End Set
    End Property

#End Region

#Region "Options"

    ''' <summary>
    ''' These options are plain stored values here, and setting one runs no code. In TX Text
    ''' Control, by contrast, ControlChars shows the control characters, InsertionMode.Overwrite
    ''' makes typing replace text, and the spell checker and ruler bars work with the text.
    ''' </summary>
    Public Property AllowDrag As Boolean = True
    Public Property AllowUndo As Boolean = True
    Public Property ControlChars As Boolean
    Public Property DocumentTargetMarkers As Boolean
    Public Property IsSpellCheckingEnabled As Boolean
    Public Property IsHyphenationEnabled As Boolean
    Public Property InsertionMode As InsertionMode = InsertionMode.Insert
    Public Property SpellChecker As Proofing.TXSpellChecker
    Public Property RulerBar As RulerBar
    Public Property VerticalRulerBar As RulerBar
    Public Property ButtonBar As ButtonBar
    Public ReadOnly Property DisplayColors As New DisplayColors

    Public Property StatusBar As StatusBar
        Get
            Return _StatusBar
        End Get
        Set(value As StatusBar)
            _StatusBar = value
        End Set
    End Property

    ''' <summary>Whether the clipboard holds text or an image to paste.</summary>
    Public Overloads Function CanPaste() As Boolean
        Return Clipboard.ContainsText() OrElse Clipboard.ContainsImage()
    End Function

    Public ReadOnly Property CanCopy As Boolean
        Get
            Return State.Active.Box.SelectionLength > 0
        End Get
    End Property

#End Region

#Region "Load and save"

    Public Overloads Sub Load(ByVal fileName As String, ByVal streamType As StreamType)
        State.Clear()
        State.Main.LoadBytes(File.ReadAllBytes(fileName), FileFormat(fileName, streamType), False)
        OnLoaded()
    End Sub

    Public Overloads Sub Load(ByVal text As String, ByVal stringStreamType As StringStreamType)
        State.Clear()
        State.Main.LoadString(text, stringStreamType, False)
        OnLoaded()
    End Sub

    Public Overloads Sub Load(ByVal data As Byte(), ByVal binaryStreamType As BinaryStreamType)
        State.Clear()
        If data IsNot Nothing Then State.Main.LoadBytes(data, Formats.ToStreamType(binaryStreamType), False)
        OnLoaded()
    End Sub

    ''' <summary>Asks for a file in an open dialog and loads it.</summary>
    Public Overloads Function Load(ByVal streamType As StreamType) As Boolean
        Dim fileName As String = AskFile(streamType)
        If fileName Is Nothing Then Return False
        Load(fileName, streamType)
        Return True
    End Function

    ''' <summary>Asks for a file in an open dialog and puts it at the input position.</summary>
    Public Function Append(ByVal streamType As StreamType) As Boolean
        Dim fileName As String = AskFile(streamType)
        If fileName Is Nothing Then Return False
        State.Active.LoadBytes(File.ReadAllBytes(fileName), FileFormat(fileName, streamType), True)
        Return True
    End Function

    ''' <summary>
    ''' appendSettings is not read. The text always goes to the end of the main text, whichever part
    ''' is active, and the selection of the main box is left at that end. TX Text Control applies
    ''' the settings given, such as starting a new section.
    ''' </summary>
    Public Sub Append(ByVal text As String, ByVal stringStreamType As StringStreamType, ByVal appendSettings As AppendSettings)
        State.Main.Box.Select(State.Main.Box.TextLength, 0)
        State.Main.LoadString(text, stringStreamType, True)
    End Sub

    Public Overloads Sub Save(ByVal fileName As String, ByVal streamType As StreamType)
        File.WriteAllBytes(fileName, State.Main.SaveBytes(FileFormat(fileName, streamType), False))
    End Sub

    Public Overloads Sub Save(ByRef text As String, ByVal stringStreamType As StringStreamType)
        text = State.Main.SaveString(stringStreamType, False)
    End Sub

    Public Overloads Sub Save(ByRef data As Byte(), ByVal binaryStreamType As BinaryStreamType)
        data = State.Main.SaveBytes(Formats.ToStreamType(binaryStreamType), False)
    End Sub

    Public Sub ResetContents()
        State.Clear()
        OnLoaded()
    End Sub

    Private Sub OnLoaded()
        _LastField = Nothing
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>The format of a file: the one given, or for All the one its extension names.</summary>
    Friend Shared Function FileFormat(ByVal fileName As String, ByVal streamType As StreamType) As StreamType
        If streamType <> StreamType.All Then Return streamType
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".txt" : Return StreamType.PlainText
            Case ".htm", ".html" : Return StreamType.HTMLFormat
            Case ".doc" : Return StreamType.MSWord
            Case ".docx" : Return StreamType.WordprocessingML
            Case ".tx" : Return StreamType.InternalUnicodeFormat
            Case Else : Return StreamType.RichTextFormat
        End Select
    End Function

    Private Shared Function AskFile(ByVal streamType As StreamType) As String
        Using dialog As New OpenFileDialog()
            dialog.Filter = "Rich Text Format (*.rtf)|*.rtf|Word (*.docx;*.doc)|*.docx;*.doc|HTML (*.htm;*.html)|*.htm;*.html|Text (*.txt)|*.txt|TX (*.tx)|*.tx|*.*|*.*"
            If dialog.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return dialog.FileName
        End Using
    End Function

#End Region

#Region "Editing"

    ''' <summary>Finds a text from a position; returns its position, or -1.</summary>
    Public Overloads Function Find(ByVal text As String, ByVal start As Integer, ByVal findOptions As FindOptions) As Integer
        Dim comparison As StringComparison = If((findOptions And FindOptions.MatchCase) <> 0, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        If start >= TextLength Then Return -1
        Dim keep As Integer = SelectionStart, keepLength As Integer = SelectionLength
        ' Searched in the text itself: the RichTextBox's own Find of Mono misses line breaks.
        Dim content As String = Me.Text
        Dim found As Integer = content.IndexOf(text, Math.Max(0, start), comparison)
        While found >= 0 AndAlso (findOptions And FindOptions.MatchWholeWord) <> 0 AndAlso
              ((found > 0 AndAlso Char.IsLetterOrDigit(content(found - 1))) OrElse (found + text.Length < content.Length AndAlso Char.IsLetterOrDigit(content(found + text.Length))))
            found = content.IndexOf(text, found + 1, comparison)
        End While
        If found >= 0 Then Me.Select(found, text.Length)
        If (findOptions And FindOptions.NoHighlight) <> 0 OrElse found < 0 Then Me.Select(keep, keepLength)
        If found < 0 AndAlso (findOptions And FindOptions.NoMessageBox) = 0 Then MessageBox.Show("""" & text & """ ?", Name)
        Return found
    End Function

    ''' <summary>Asks for a text and selects its next occurrence.</summary>
    Public Overloads Sub Find()
        ' TX Text Control shows its own search dialog, with case, whole word and direction
        ' options. Here an input box asks only for the text, and the search runs forward from the
        ' end of the selection, ignoring case.
        Dim text As String = Microsoft.VisualBasic.Interaction.InputBox("", "Suchen", SelectedText)
        If text <> "" Then Find(text, SelectionStart + SelectionLength, FindOptions.None)
    End Sub

    ''' <summary>Asks for a text and its replacement and replaces every occurrence.</summary>
    Public Sub Replace()
        ' Unlike TX Text Control's replace dialog, two input boxes ask for the texts, and every
        ' occurrence from the start of the text is replaced without asking. A cancelled or empty
        ' second box gives an empty replacement, so each occurrence is deleted.
        Dim text As String = Microsoft.VisualBasic.Interaction.InputBox("", "Suchen", SelectedText)
        If text = "" Then Return
        Dim replacement As String = Microsoft.VisualBasic.Interaction.InputBox("", "Ersetzen durch", "")
        Dim position As Integer = Find(text, 0, FindOptions.NoMessageBox)
        While position >= 0
            Me.Select(position, text.Length)
            SelectedText = replacement
            position = Find(text, position + replacement.Length, FindOptions.NoMessageBox)
        End While
    End Sub

    ''' <summary>Prints the text through the print document, page by page.</summary>
    Public Sub Print(ByVal printDocument As PrintDocument)
        Dim position As Integer = 0
        ' Only the control's own text is printed, in the control's font, in black, and wrapped to
        ' the margin bounds. Formatting, images, headers and footers are left out, whereas TX Text
        ' Control prints the formatted pages.
        AddHandler printDocument.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                                Dim text As String = Me.Text.Substring(position)
                                                Dim chars As Integer, lines As Integer
                                                e.Graphics.MeasureString(text, Font, e.MarginBounds.Size, StringFormat.GenericTypographic, chars, lines)
                                                e.Graphics.DrawString(text.Substring(0, chars), Font, Brushes.Black, e.MarginBounds, StringFormat.GenericTypographic)
                                                position += Math.Max(1, chars)
                                                e.HasMorePages = position < Me.Text.Length
                                            End Sub
        printDocument.Print()
    End Sub

    ''' <summary>The font dialog for the selection.</summary>
    Public Function FontDialog() As DialogResult
        Using dialog As New Windows.Forms.FontDialog()
            dialog.Font = If(State.Active.Box.SelectionFont, Font)
            dialog.ShowColor = True
            dialog.Color = State.Active.Box.SelectionColor
            Dim result As DialogResult = dialog.ShowDialog()
            If result = DialogResult.OK Then
                State.Active.Box.SelectionFont = dialog.Font
                State.Active.Box.SelectionColor = dialog.Color
            End If
            Return result
        End Using
    End Function

    ''' <summary>The paragraph, tab and style dialogs are not part of this stand-in; they answer Cancel.</summary>
    Public Function ParagraphFormatDialog() As DialogResult
        Return DialogResult.Cancel
    End Function

    Public Function TabDialog() As DialogResult
        Return DialogResult.Cancel
    End Function

    Public Function FormattingStylesDialog() As DialogResult
        Return DialogResult.Cancel
    End Function

    Public Function SectionFormatDialog(ByVal startTab As Integer) As DialogResult
        Return DialogResult.Cancel
    End Function

    Public Function LanguageDialog() As DialogResult
        Return DialogResult.Cancel
    End Function

    ''' <summary>Pastes the clipboard in the format given: as Text, its plain text without formatting.</summary>
    Public Overloads Sub Paste(ByVal clipboardFormat As ClipboardFormat)
        ' The clipboard format is not read: every format pastes plain text, and an image on the
        ' clipboard is not pasted, although CanPaste counts one. TX Text Control pastes in the
        ' format given.
        If Clipboard.ContainsText() Then State.Active.Box.SelectedText = Clipboard.GetText()
    End Sub

#End Region

#Region "Events"

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
        RaiseEvent Changed(Me, e)
    End Sub

    ' The RichTextBox draws no pictures: each image of the main text is drawn over the box once the box
    ' has painted, at the place of the character it is anchored at; a change of the text or a scroll paints the box anew.
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg <> &HF OrElse State.Main.ImageList.Count = 0 Then Return ' WM_PAINT
        Using g As Graphics = CreateGraphics()
            For Each image As Image In State.Main.ImageList.Where(Function(i) i.Picture IsNot Nothing)
                g.DrawImage(image.Picture, New Rectangle(GetPositionFromCharIndex(image.TextPosition),
                    New Size(Units.TwipsToPixels(image.Size.Width * image.HorizontalScaling / 100), Units.TwipsToPixels(image.Size.Height * image.VerticalScaling / 100))))
            Next
        End Using
    End Sub

    Protected Overrides Sub OnVScroll(ByVal e As EventArgs)
        MyBase.OnVScroll(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnHScroll(ByVal e As EventArgs)
        MyBase.OnHScroll(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
        MyBase.OnSelectionChanged(e)
        RaiseEvent InputPositionChanged(Me, e)
        _InputFormat.Refresh()
        If _StatusBar IsNot Nothing Then
            Dim position As InputPosition = InputPosition
            _StatusBar.ShowPosition(position, Sections.GetItem().Number)
        End If
        Dim field As TextField = TextFields.GetItem()
        If field IsNot _LastField Then
            ' Taken before the events, so that a handler that moves the selection does not leave the field again.
            Dim leftField As TextField = _LastField
            _LastField = field
            If leftField IsNot Nothing Then RaiseEvent TextFieldLeft(Me, New TextFieldEventArgs(leftField))
            If field IsNot Nothing Then RaiseEvent TextFieldEntered(Me, New TextFieldEventArgs(field))
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim field As TextField = TextFields.GetItem()
        If field IsNot Nothing AndAlso e.Button = MouseButtons.Left Then RaiseEvent TextFieldClicked(Me, New TextFieldEventArgs(field))
        If e.Button = MouseButtons.Right AndAlso ContextMenuStrip IsNot Nothing Then
            RaiseEvent TextContextMenuOpening(Me, New TextContextMenuEventArgs(ContextMenuStrip))
        End If
    End Sub

    Friend Sub OnHeaderFooterActivated(ByVal headerFooter As HeaderFooter, ByVal activated As Boolean)
        If activated Then
            RaiseEvent HeaderFooterActivated(Me, New HeaderFooterEventArgs(headerFooter))
        Else
            RaiseEvent HeaderFooterDeactivated(Me, New HeaderFooterEventArgs(headerFooter))
        End If
    End Sub

    Friend Sub OnImageCreated(ByVal image As Image)
        RaiseEvent ImageCreated(Me, New ImageEventArgs(image))
    End Sub

    Friend Sub OnImageDeleted(ByVal image As Image)
        RaiseEvent ImageDeleted(Me, New ImageEventArgs(image))
    End Sub

    Friend Sub OnFieldCreated(ByVal field As TextField)
        RaiseEvent TextFieldCreated(Me, New TextFieldEventArgs(field))
    End Sub

    Friend Sub OnFieldDeleted(ByVal field As TextField)
        RaiseEvent TextFieldDeleted(Me, New TextFieldEventArgs(field))
    End Sub

    Friend Sub OnFieldChanged(ByVal field As TextField)
        RaiseEvent TextFieldChanged(Me, New TextFieldEventArgs(field))
    End Sub

    Friend Sub OnStylesChanged()
        RaiseEvent FormattingStyleListChanged(Me, EventArgs.Empty)
    End Sub

#End Region

End Class

Public Enum InsertionMode
    Insert = 0
    Overwrite = 1
End Enum
