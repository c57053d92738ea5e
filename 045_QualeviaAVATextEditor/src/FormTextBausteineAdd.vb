' Edits a single text module in a dialog: its short text, its rich-text long text, an optional
' SHIFT+F1 to SHIFT+F12 key and an optional short code. The constructor stores the module and the
' list of all modules. When the form is shown, FillData builds a key table that marks which keys
' other modules already use, then copies the module's values into the controls. Clicking OK saves
' the editor content as RTF bytes into _Text. GetTextBaustein then writes the control values back
' onto the same module object and returns it, so it is meant to be called after OK.
Imports Qualevia.Allgemein.Base

Friend Class FormTextBausteineAdd

#Region "Feldvariablen"
    Private _TextBaustein As cBaseTextbausteine
    Private _AllTextBausteine As IEnumerable(Of cBaseTextbausteine)
    ''' <summary>
    ''' Keyed by key name such as "SHIFT+F3"; built in CreateShiftSelectionCol and bound as the
    ''' combo's data source.
    ''' </summary>
    Private _ShiftSelectionCol As Collection

    ''' <summary>
    ''' Long text as RTF bytes; stays Nothing until btnOk_Click saves the editor into it.
    ''' </summary>
    Private _Text As Byte()
#End Region 'Feldvariablen

#Region "ShiftSelectionCol - Klasse"
    Private Class ShiftSelection
        Property Tasten As String
        Property Kurztext As String
        Property Id As String
    End Class
#End Region 'ShiftSelectionCol - Klasse

#Region "Konstruktor"
    Public Sub New(ByVal TextBaustein As cBaseTextbausteine, ByVal AllTextBausteine As IEnumerable(Of cBaseTextbausteine))
        MyBase.New()
        Me.InitializeComponent()
        _TextBaustein = TextBaustein
        _AllTextBausteine = AllTextBausteine
    End Sub
#End Region 'Konstruktor

#Region "Private Methoden"
    ''' <summary>
    ''' Initialisiert Kurzauswahl
    ''' </summary>
    Private Sub CreateShiftSelectionCol()
        Dim TextbausteineMitTaste = From x In _AllTextBausteine Where x.Tastenkennung <> ""

        _ShiftSelectionCol = New Collection()
        Dim Item As ShiftSelection
        For my_Index As Integer = 1 To 12
            Item = New ShiftSelection
            Item.Tasten = "SHIFT+F" & my_Index
            _ShiftSelectionCol.Add(Item, Item.Tasten)
        Next

        ' Only modules whose key matches one of the twelve keys fill a row. For example,
        ' "SHIFT+F3" fills the third row with that module's Id and short text, and a later module
        ' with the same key overwrites the earlier one.
        For Each myTBs As cBaseTextbausteine In TextbausteineMitTaste
            If _ShiftSelectionCol.Contains(myTBs.Tastenkennung) Then
                DirectCast(_ShiftSelectionCol(myTBs.Tastenkennung), ShiftSelection).Id = myTBs.ID
                DirectCast(_ShiftSelectionCol(myTBs.Tastenkennung), ShiftSelection).Kurztext = myTBs.Kurztext
            End If
        Next
    End Sub

    ''' <summary>
    ''' Füllt Felder und Spalten für Tastenkombination
    ''' </summary>
    Private Sub FillData()
        Me.CreateShiftSelectionCol()

        C1ComboTasten.DataSource = _ShiftSelectionCol
        C1ComboTasten.Splits(0).DisplayColumns("Id").Visible = False
        C1ComboTasten.Splits(0).DisplayColumns("Tasten").Width = 100
        C1ComboTasten.Splits(0).DisplayColumns("Kurztext").Width = 180

        TextBoxBeschreibung.Text = _TextBaustein.Kurztext
        If _TextBaustein.Langtext Is Nothing = False Then
            TextControlLang.Load(_TextBaustein.Langtext, TXTextControl.BinaryStreamType.RichTextFormat)
        End If
        ' Setting the text fires C1ComboTasten_TextChanged, which already ticks the checkbox
        ' whenever the key is nonempty.
        C1ComboTasten.Text = _TextBaustein.Tastenkennung
        TextBoxText.Text = _TextBaustein.Kurzkennung
        If _TextBaustein.Tastenkennung <> "" Then CheckBoxTasten.Checked = True
        If _TextBaustein.Kurzkennung <> "" Then CheckBoxText.Checked = True
    End Sub

#End Region 'Private Methoden

#Region "öffentliche Methoden"

    ''' <summary>
    ''' Gibt Textbaustein zurück
    ''' </summary>
    Public Function GetTextBaustein() As cBaseTextbausteine
        _TextBaustein.Kurztext = TextBoxBeschreibung.Text
        _TextBaustein.Langtext = _Text
        ' An unchecked box stores an empty key, so the module loses its shortcut even if the combo
        ' still shows one.
        If CheckBoxTasten.Checked Then
            _TextBaustein.Tastenkennung = C1ComboTasten.Text
        Else
            _TextBaustein.Tastenkennung = ""
        End If
        If CheckBoxText.Checked Then
            _TextBaustein.Kurzkennung = TextBoxText.Text
        Else
            _TextBaustein.Kurzkennung = ""
        End If
        Return _TextBaustein
    End Function

#End Region 'öffentliche Methoden

#Region "Event-Behandlungsroutinen"

    Private Sub FormTextBausteineAdd_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.FillData()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        _TextControlLang.Save(_Text, TXTextControl.BinaryStreamType.RichTextFormat)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub C1ComboTasten_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ComboTasten.TextChanged
        ' Any nonempty text ticks the box; clearing the text leaves it ticked.
        If C1ComboTasten.Text > "" Then CheckBoxTasten.Checked = True
    End Sub

    Private Sub TextBoxText_TextChanged(ByVal sender As System.Object, ByVal e As Global.System.EventArgs) Handles TextBoxText.TextChanged
        If TextBoxText.Text > "" Then CheckBoxText.Checked = True
    End Sub
#End Region 'Event-Behandlungsroutinen

End Class
