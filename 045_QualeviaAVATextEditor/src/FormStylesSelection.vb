' Fills a checkable list with style names from two TX Text Control sources and returns the user's
' choices to the caller. The constructor stores the editor control, the catalog server control and
' the window mode. The Load handler then builds the list. GetSelectedStyles reads the list back
' after the user has ticked items. In export mode the editor's own styles come first and start
' unticked, while the catalog's styles follow and start ticked. Each item's Tag holds a code from
' 1 to 4 for its source and kind.
Imports TXTextControl

Friend Class FormStylesSelection

    Private _TextControl As TextControl
    Private _TextControlVorlage As ServerTextControl
    Private _ParentWindow As FormTextEditor
    ''' <summary>
    ''' Decides whether the editor's styles are listed and which caption the window gets.
    ''' </summary>
    Private _Windowtype As WindowType

    ''' <summary>
    ''' Name is the style name, Type is the item's Tag code, and Checked is its tick state.
    ''' </summary>
    Friend Class SelectedStyle
        Friend Property Name As String
        Friend Property Type As Integer
        Friend Property Checked As Boolean
    End Class

    Friend Enum WindowType
        [Import] = 1
        [Export] = 2
    End Enum

    ''' <summary>
    ''' Returns every item, ticked or not, in list order, so callers filter on Checked themselves.
    ''' </summary>
    Public Function GetSelectedStyles() As List(Of SelectedStyle)
        Dim AusgewählteFormatvorlagen As New List(Of SelectedStyle)

        For Each ListItems As ListViewItem In ListView1.Items
            Dim PreSelectedStyle As New SelectedStyle
            PreSelectedStyle.Name = ListItems.Name
            PreSelectedStyle.Type = CInt(ListItems.Tag)
            PreSelectedStyle.Checked = ListItems.Checked
            AusgewählteFormatvorlagen.Add(PreSelectedStyle)
        Next

        Return AusgewählteFormatvorlagen
    End Function

    Public Sub UpdateStyleFromats()
        ListView1.Items.Clear()
        Dim ListViewAbsatzGruppe As ListViewGroup
        Dim ListViewZeichengruppe As ListViewGroup
        Dim ListViewAbsatzGruppe2 As ListViewGroup
        Dim ListViewZeichengruppe2 As ListViewGroup
        ' Only the export window offers the editor's own styles for copying into the catalog.
        If _Windowtype = WindowType.Export Then
            ListViewAbsatzGruppe = New ListViewGroup("Absatz")
            ListView1.Groups.Add(ListViewAbsatzGruppe)
            For Each FormattingStyle As FormattingStyle In _TextControl.ParagraphStyles
                'Den Absatzeinsteller "[Normal]" nicht übernehmen, der ist aus dem Katalog immer geladen
                If FormattingStyle.Name <> "[Normal]" Then
                    Dim TextControlStile As New ListViewItem(FormattingStyle.Name, ListViewAbsatzGruppe)
                    ' Name mirrors the text so GetSelectedStyles can read the style name back.
                    TextControlStile.Name = FormattingStyle.Name
                    ' Code 1 is an editor paragraph style, left unticked.
                    TextControlStile.Tag = 1
                    ListView1.Items.Add(TextControlStile)
                End If
            Next
            'Noch ein "Zeichen" zum Katalog
            ListViewZeichengruppe2 = New ListViewGroup("Zeichen")
            ListView1.Groups.Add(ListViewZeichengruppe2)
            For Each FormattingStyle As FormattingStyle In _TextControl.InlineStyles
                Dim TextControlStile As New ListViewItem(FormattingStyle.Name, ListViewZeichengruppe2)
                TextControlStile.Name = FormattingStyle.Name
                ' Code 2 is an editor inline style; the "[Normal]" filter applies to paragraph
                ' styles only.
                TextControlStile.Tag = 2
                ListView1.Items.Add(TextControlStile)
            Next
        End If

        '"Neuer" Katalog
        ListViewAbsatzGruppe2 = New ListViewGroup("Katalog Absatz")
        ListView1.Groups.Add(ListViewAbsatzGruppe2)
        For Each FormattingStyle As FormattingStyle In _TextControlVorlage.ParagraphStyles
            'Den Absatzeinsteller "[Normal]" nicht übernehmen, der ist aus dem Katalog immer geladen
            If FormattingStyle.Name <> "[Normal]" Then
                Dim KatalogStile As New ListViewItem(FormattingStyle.Name, ListViewAbsatzGruppe2)
                KatalogStile.Name = FormattingStyle.Name
                ' Code 3 is a catalog paragraph style.
                KatalogStile.Tag = 3
                ListView1.Items.Add(KatalogStile)
                ' Catalog items start ticked, so by default all of them are kept.
                KatalogStile.Checked = True
            End If
        Next
        ListViewZeichengruppe = New ListViewGroup("Katalog Zeichen")
        ListView1.Groups.Add(ListViewZeichengruppe)
        For Each FormattingStyle As FormattingStyle In _TextControlVorlage.InlineStyles
            Dim KatalogStile As New ListViewItem(FormattingStyle.Name, ListViewZeichengruppe)
            KatalogStile.Name = FormattingStyle.Name
            ' Code 4 is a catalog inline style.
            KatalogStile.Tag = 4
            ListView1.Items.Add(KatalogStile)
            KatalogStile.Checked = True
        Next

        If _Windowtype = WindowType.Import Then
            Text = "Formatvorlagen importieren"
        Else
            Text = "Formatvorlagen zu Katalog"
        End If
    End Sub

    ''' <summary>
    ''' Both controls must already hold their styles by the time the form loads, because that is
    ''' when the list reads them.
    ''' </summary>
    Public Sub New(ByVal Type As WindowType, ByRef ParentTextControl As TextControl, ByRef ParentTextControlVorlage As ServerTextControl)
        InitializeComponent()
        _TextControl = ParentTextControl
        _TextControlVorlage = ParentTextControlVorlage
        _Windowtype = Type
    End Sub

    Private Sub FormStyles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UpdateStyleFromats()
    End Sub
End Class
