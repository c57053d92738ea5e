' Lists the paragraph and inline formatting styles of the editing TextControl and of a second
' ServerTextControl catalog in four ListView groups, tagging each item 1 to 4 by source and kind.
' UpdateStyleFromats rebuilds the items and then calls FormatElements, which either draws each
' item in its style's font and color or resets every item to a plain font. FormatElements finds
' items by key, so it depends on the keys set during the rebuild. Selecting an item hands its
' style name and tag to the parent editor's SetStyleFormat.
Imports TXTextControl

Friend Class FormStyles

    ''' <summary>
    ''' Liste der Formatvorlagen neu aufbauen
    ''' </summary>
    Public Sub UpdateStyleFromats()
        ListView1.Items.Clear()

        ' Absatzvorlagen
        Dim GroupParagraphs As New ListViewGroup("Absatz")
        ListView1.Groups.Add(GroupParagraphs)
        Dim SF As FormattingStyle
        For Each SF In CType(_TextControl.ParagraphStyles, FormattingStyleCollection)
            Dim LVI As New ListViewItem(SF.Name, GroupParagraphs)
            ' The item key is the bare style name, and FormatElements finds editor styles again
            ' through Items(SF.Name).
            LVI.Name = SF.Name
            ' Tags: 1 editor paragraph style, 2 editor inline style, 3 catalog paragraph style, 4
            ' catalog inline style. FormatElements greys tags 3 and up, and the selection handler
            ' passes the tag on to SetStyleFormat.
            LVI.Tag = 1
            ListView1.Items.Add(LVI)
        Next

        ' Zeichenvorlagen
        Dim GroupCharacters As New ListViewGroup("Zeichen")
        ListView1.Groups.Add(GroupCharacters)
        Dim SI As FormattingStyle
        For Each SI In CType(_TextControl.InlineStyles, FormattingStyleCollection)
            Dim LVI As New ListViewItem(SI.Name, GroupCharacters)
            LVI.Name = SI.Name
            LVI.Tag = 2
            ListView1.Items.Add(LVI)
        Next

        ' Absatz / Template
        Dim GroupVorlageParagraphs As New ListViewGroup("Katalog Absatz")
        ListView1.Groups.Add(GroupVorlageParagraphs)
        Dim SFV As FormattingStyle
        For Each SFV In CType(_TextControlVorlage.ParagraphStyles, FormattingStyleCollection)
            Dim LVI As New ListViewItem(SFV.Name, GroupVorlageParagraphs)
            ' The "Template@" prefix keeps catalog keys apart from editor styles with the same
            ' name. The selection handler strips it off again before use.
            LVI.Name = "Template@" & SFV.Name
            LVI.Tag = 3
            ListView1.Items.Add(LVI)
        Next

        ' Zeichen / Template
        Dim GroupVorlageCharacters As New ListViewGroup("Katalog Zeichen")
        ListView1.Groups.Add(GroupVorlageCharacters)
        Dim SIV As FormattingStyle
        For Each SIV In CType(_TextControlVorlage.InlineStyles, FormattingStyleCollection)
            Dim LVI As New ListViewItem(SIV.Name, GroupVorlageCharacters)
            LVI.Name = "Template@" & SIV.Name
            LVI.Tag = 4
            ListView1.Items.Add(LVI)
        Next

        ' Formatvorlagen darstellen (bzw. entfernen)
        FormatElements()
    End Sub

    ''' <summary>
    ''' Font aus Formatvorlage erstellen
    ''' </summary>
    ''' <param name="FS">Formatvorlage</param>
    ''' <returns>Font</returns>
    Private Function CreateFont(ByVal FS As FormattingStyle) As Font
        ' A new FontStyle is Regular (0); each style attribute that is set ORs its flag in.
        Dim Style As New FontStyle()
        If FS.Italic Then
            Style = Style Or FontStyle.Italic
        End If
        If FS.Bold Then
            Style = Style Or FontStyle.Bold
        End If
        ' Any underline type other than None becomes the single underline flag that a GDI+ font
        ' supports.
        If FS.Underline <> TextLineType.None Then
            Style = Style Or FontStyle.Underline
        End If
        If FS.Strikeout Then
            Style = Style Or FontStyle.Strikeout
        End If

        ' FontSize is divided by 20, so it is taken as twentieths of a point: 240 gives 12 pt, and
        ' 230 gives 11.5, which CInt rounds to 12.
        Return TrackFont(New Font(FS.FontName, CInt(FS.FontSize / 20), Style))
    End Function

    Private Function TrackFont(ByVal F As Font) As Font
        ' Every font handed out is recorded so that the next FormatElements run can dispose of it.
        _Fonts.Add(F)
        Return F
    End Function

    ''' <summary>
    ''' Formatvorlagenliste aktualisieren (Vorschau)
    ''' </summary>
    Public Sub FormatElements()
        ' Größter aufgetretener Zeichensatz (ab 12) 
        Dim MaxFontSize As Integer = 12
        ' The previous fonts are set aside rather than disposed here, because the items still use
        ' them until new fonts are assigned below.
        Dim OldFonts As List(Of Font) = _Fonts
        _Fonts = New List(Of Font)

        ' FormatVorlagen darstellen
        If CheckBoxPreview.Checked Then

            ' Absatzvorlagen
            Dim SF As FormattingStyle
            For Each SF In CType(_TextControl.ParagraphStyles, FormattingStyleCollection)
                ' This lookup relies on UpdateStyleFromats having created an item under exactly
                ' this key.
                With ListView1.Items(SF.Name)
                    .Font = CreateFont(SF)
                    .ForeColor = SF.ForeColor
                End With
            Next

            ' Zeichenvorlagen
            Dim SI As FormattingStyle
            For Each SI In CType(_TextControl.InlineStyles, FormattingStyleCollection)
                With ListView1.Items(SI.Name)
                    .Font = CreateFont(SI)
                    .ForeColor = SI.ForeColor
                End With
            Next

            ' Absatzvorlagen / Template
            Dim SFV As FormattingStyle
            For Each SFV In CType(_TextControlVorlage.ParagraphStyles, FormattingStyleCollection)
                With ListView1.Items("Template@" & SFV.Name)
                    .Font = CreateFont(SFV)
                    .ForeColor = SFV.ForeColor
                End With
            Next

            ' Zeichenvorlagen / Template
            Dim SIV As FormattingStyle
            For Each SIV In CType(_TextControlVorlage.InlineStyles, FormattingStyleCollection)
                With ListView1.Items("Template@" & SIV.Name)
                    .Font = CreateFont(SIV)
                    .ForeColor = SIV.ForeColor
                End With
            Next

            ' Größte Vorlage finden
            Dim item As ListViewItem
            For Each item In ListView1.Items
                ' MaxFontSize starts at 12 and rises to the largest item font. For example, items
                ' at 10 and 18 pt give 18.
                If item.Font.Size > MaxFontSize Then
                    MaxFontSize = CInt(item.Font.Size)
                End If
                ' Leichter Grauton zur Unterscheidung
                If item.Tag >= 3 Then item.BackColor = Color.FromArgb(235, 235, 235)
            Next
        Else 'Keine Vorschau
            ' Nochmal über komplette Liste => alle Font Styles entfernen
            Dim item As ListViewItem
            For Each item In ListView1.Items
                ' Each item gets its own tracked font instead of a shared one, so the bulk
                ' disposal on the next run covers all of them the same way.
                item.Font = TrackFont(New Font("Microsoft Sans Serif", 8))
                item.ForeColor = Color.Black
                ' Leichter Grauton zur Unterscheidung
                If item.Tag >= 3 Then item.BackColor = Color.FromArgb(235, 235, 235)
            Next

        End If

        ' Schriftauspitzelung nicht ganz so groß wie Fomatvorlage (bei Arial hat man noch mal Reserven)
        If MaxFontSize > 24 Then MaxFontSize = 24
        ' The list font follows the largest preview size, with 12 as the floor and 24 as the cap,
        ' so a 36 pt style yields 24. Without preview it stays 12.
        ListView1.Font = TrackFont(New Font("Arial", MaxFontSize))
        ' The fonts of the previous run are disposed only now, after every item and the list
        ' itself point to new fonts.
        For Each OldFont As Font In OldFonts
            OldFont.Dispose()
        Next
        ' The single column is sized to the client width minus 2; the Resize handler repeats this.
        ListView1.Columns(0).Width = ListView1.ClientRectangle.Width - 2
    End Sub


    ''' <summary>
    ''' Holds the fonts created during the current display, all of which are disposed when
    ''' FormatElements next replaces them.
    ''' </summary>
    Private _Fonts As New List(Of Font)
    Private _TextControl As TextControl
    ''' <summary>
    ''' This is the catalog source: its styles appear in the "Katalog" groups under "Template@"
    ''' keys.
    ''' </summary>
    Private _TextControlVorlage As ServerTextControl
    Private _ParentWindow As FormTextEditor

    ''' <summary>
    ''' Only references are kept; the parent editor and both text controls are used later for
    ''' listing, previewing and applying styles.
    ''' </summary>
    Public Sub New(ByRef ParentWindow As FormTextEditor, ByRef ParentTextControl As TextControl, ByRef ParentTextControlVorlage As ServerTextControl)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _TextControl = ParentTextControl
        _TextControlVorlage = ParentTextControlVorlage
        _ParentWindow = ParentWindow
    End Sub

    ''' <summary>
    ''' Formatvorlagen Fenster wird geladen
    ''' </summary>
    Private Sub FormStyles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Liste neu aufbauen
        UpdateStyleFromats()
    End Sub

    ''' <summary>
    ''' Vorschaumodus geändert => Liste neu aufbauen
    ''' </summary>
    Private Sub CheckBoxPreview_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPreview.CheckedChanged
        ' Liste neu aufbauen
        FormatElements()
    End Sub

    ''' <summary>
    ''' Einen Punkt in der Liste wurde ausgewählt
    ''' </summary>
    Private Sub ListView1_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        Dim LVI As ListViewItem
        LVI = e.Item
        If e.IsSelected Then
            ' The catalog prefix is removed, so the parent receives the plain style name and tells
            ' the source apart by the tag.
            Dim FormatName As String = Replace(LVI.Name, "Template@", "")
            _ParentWindow.SetStyleFormat(FormatName, CInt(LVI.Tag), True)
        End If
    End Sub

    ''' <summary>
    ''' Formatvorlagen sollen geändert werden
    ''' </summary>
    Private Sub LinkLabel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkLabel1.Click
        _TextControl.FormattingStylesDialog()
    End Sub


    ''' <summary>
    ''' Keeps the column as wide as the list when the window size changes.
    ''' </summary>
    Private Sub FormStyles_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Spalte an Listengröße anpassen
        ListView1.Columns(0).Width = ListView1.ClientRectangle.Width - 2
    End Sub


End Class
