' Keeps the merge fields of a TX Text Control document in step with the print-field and Bereich
' definitions loaded from the database. It can switch every field between a bracketed placeholder
' such as "[Name]" and its resolved value, taken from the address list, from system values or from
' the data references. _TextFelder maps each field ID (as a string key) to its bare field name;
' CreateFieldsList must fill it before AddTextFeld, GetFieldText, IsAdressInDocument or
' GetUsedBereiche is used. ShowFieldContents(True) rebuilds the references before resolving
' anything. Field IDs decide behaviour: IDs of 2000 or more are never resolved, only 2000 to 3999
' count as free editable fields, and 4000 marks the bidder placeholder.
Imports Qualevia.Allgemein.Base
Imports Qualevia.Allgemein.DB
Imports TXTextControl
Imports System.Text.RegularExpressions
Imports Qualevia.Allgemein

Friend Class ClassTextFelder

    ''' <summary>
    ''' Pairs a field's ID with its name stripped of the surrounding brackets; instances live in
    ''' _TextFelder under the key CStr(ID).
    ''' </summary>
    Private Class TextFeld
        Private _ID As Integer
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        Private _Text As String
        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
            End Set
        End Property
    End Class
    Private _AdressList As ClassAdressList
    Private _TextControl As TXTextControl.TextControl


    Public Property TextControl() As TXTextControl.TextControl
        Get
            Return Me._TextControl
        End Get
        Set(ByVal value As TXTextControl.TextControl)
            Me._TextControl = value
        End Set
    End Property

    ''' <summary>
    ''' The print-field lists are loaded here, so the lookups below work right away; the field
    ''' collection itself stays Nothing until CreateFieldsList runs.
    ''' </summary>
    Public Sub New(ByVal TxTextControl As TXTextControl.TextControl, ByVal _Document As ClassDocument)
        _TextControl = TxTextControl
        Me._AdressList = New ClassAdressList()
        _ParentDocument = _Document
        InitPrintFields()
    End Sub

    Public ReadOnly Property AdressList() As ClassAdressList
        Get
            Return Me._AdressList
        End Get
    End Property

    ''' <summary>
    ''' Collection keyed by the field ID as a string, so a lookup with a String goes by key and
    ''' never by the 1-based position an Integer index would select.
    ''' </summary>
    Private _TextFelder As Collection
    Private _PrintFelder As List(Of SingleDBObj)
    Private _PrintFelderBereich As List(Of SingleDBObj)

    Private _DataSetPosition As Object

    Private _ParentDocument As ClassDocument

    ''' <summary>
    ''' Loads both definition lists, sorted by "Sortierung" and unfiltered, only while _PrintFelder
    ''' is Nothing, so later calls reuse the first result.
    ''' </summary>
    Private Sub InitPrintFields()
        If _PrintFelder Is Nothing Then
            Dim o As New cBasePrint_Felder()
            _PrintFelder = BPDBEngine.GetObjectResultList(o.FullDatabaseName, GetType(cBasePrint_Felder), "", "Sortierung", Nothing, Nothing)

            _PrintFelderBereich = BPDBEngine.GetObjectResultList(o.FullDatabaseName, GetType(cBaseBereich), "", "Sortierung", Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Inserting and clearing text acts on whatever selection the parent form reports as current,
    ''' not necessarily _TextControl.Selection.
    ''' </summary>
    Private Function TextControlCurrentSelection() As Selection
        Return _ParentDocument.getParentForm.GetTextControlCurrentSelection
    End Function

    Private _Verweise As ClassDatenVerweise
    ''' <summary>
    ''' Builds a new reference object on every call from the Bereich list and the document's current
    ''' VerweisIds, so values resolved afterwards reflect the document info at that moment.
    ''' </summary>
    Public Sub InitVerweise()
        _Verweise = New ClassDatenVerweise(_PrintFelderBereich)
        _Verweise.InitVerweise(_ParentDocument.DocumentInfo.VerweisIds)
    End Sub
    Public ReadOnly Property Verweise As ClassDatenVerweise
        Get
            Return _Verweise
        End Get
    End Property

    Public ReadOnly Property PrintFelder() As List(Of SingleDBObj)
        Get
            Return _PrintFelder
        End Get
    End Property
    Public ReadOnly Property PrintFelderBereich() As List(Of SingleDBObj)
        Get
            Return _PrintFelderBereich
        End Get
    End Property


    ''' <summary>
    ''' Rebuilds the ID-to-name map from scratch, covering the main text fields first and then the
    ''' fields of every header and footer of every section.
    ''' </summary>
    Public Sub CreateFieldsList()
        _TextFelder = New Collection()

        If _TextControl.TextFields IsNot Nothing Then
            For Each _TextField As TextField In _TextControl.TextFields
                AddTextFeld(_TextField)
            Next
        End If
        ' _Section is late-bound as Object, so its HeadersAndFooters member is resolved only at
        ' run time.
        For Each _Section As Object In _TextControl.Sections
            For Each HeaderFooter As HeaderFooter In _Section.HeadersAndFooters
                If HeaderFooter.TextFields IsNot Nothing Then
                    For Each _TextField As TextField In HeaderFooter.TextFields
                        AddTextFeld(_TextField)
                    Next
                End If
            Next
        Next

    End Sub

    Public Sub AddTextFeld(ByVal TxtFeld As TextField)
        Dim Feld As New TextFeld
        Feld.ID = TxtFeld.ID
        ' Removes one leading "[" and one trailing "]": "[Name]" becomes "Name", "Name" stays
        ' unchanged, and because .* is greedy "[a]b]" becomes "a]b". The backslash escapes work
        ' only while the constants stay regex-special single characters.
        Feld.Text = Regex.Replace(TxtFeld.Text, "^\" & _FieldPrefix & "(.*)\" & _FieldSuffix & "$", "$1")
        ' The integer ID is converted to the same string key that Add uses, so when a second field
        ' carries an ID already present it is ignored and the first name wins.
        If Not _TextFelder.Contains(Feld.ID) Then
            _TextFelder.Add(Feld, CStr(TxtFeld.ID))
        End If
    End Sub

    ''' <summary>
    ''' Maps a system placeholder's database field to a live value: date and time use the current
    ''' culture's short formats, and any unknown placeholder yields "".
    ''' </summary>
    Private Function DisplaySystemFields(ByVal Feld As String, _TextField As TextField) As String

        Select Case Feld
            Case "$DATUM$"
                Return Now.ToShortDateString
            Case "$UHRZEIT$"
                Return Now.ToShortTimeString
            Case "$SEITENANZAHL$"
                Return _TextControl.Pages.ToString
            Case "$SEITENNUMMER$"
                ' Takes the page of the line found at the field's own start position, so each
                ' occurrence shows its own page.
                Return CStr(_TextControl.Lines.GetItem(_TextField.Start).Page)
            Case "$DATEINAME$"
                Return System.IO.Path.GetFileName(_ParentDocument.DocumentInfo.FileName)
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Tries an exact match on Feld first and only then on heFeldname. An empty name returns a
    ''' fresh, empty object instead of Nothing, while a name with no match returns Nothing.
    ''' </summary>
    Private Function GetPrintFeldData(ByVal sFeldName As String) As cBasePrint_Felder
        Dim PrintFeldData As New cBasePrint_Felder

        If sFeldName <> "" Then
            PrintFeldData = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where PrintFeld.Feld = sFeldName
                       Select PrintFeld).FirstOrDefault
            If PrintFeldData Is Nothing Then
                PrintFeldData = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where PrintFeld.heFeldname = sFeldName
                       Select PrintFeld).FirstOrDefault
            End If
        End If

        Return PrintFeldData
    End Function
    ''' <summary>
    ''' Unlike the one-argument overload, a single query accepts a match on either name, restricted
    ''' to the given Bereich, so the first entry in Sortierung order wins.
    ''' </summary>
    Private Function GetPrintFeldData(ByVal sFeldName As String, ByVal Bereich As Integer) As cBasePrint_Felder
        Dim PrintFeldData As New cBasePrint_Felder

        If sFeldName <> "" Then
            PrintFeldData = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where (PrintFeld.Feld = sFeldName Or PrintFeld.heFeldname = sFeldName) And PrintFeld.bereich_id = Bereich
                       Select PrintFeld).FirstOrDefault
        End If

        Return PrintFeldData
    End Function

    ''' <summary>
    ''' Accepts only IDs from 1 to 2000; any other ID returns the fresh, empty object.
    ''' </summary>
    Private Function GetPrintFeldData(ByVal sFeldId As Integer) As cBasePrint_Felder
        Dim PrintFeldData As New cBasePrint_Felder

        If sFeldId > 0 And sFeldId <= 2000 Then
            PrintFeldData = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where PrintFeld.id = sFeldId
                       Select PrintFeld).FirstOrDefault
        End If

        Return PrintFeldData
    End Function

    ''' <summary>
    ''' Nothing in gives Nothing out; otherwise the result is the first Bereich whose id equals the
    ''' field's bereich_id, or Nothing when there is none.
    ''' </summary>
    Private Function GetPrintFeldBereich(ByVal PrintFeldData As cBasePrint_Felder) As cBaseBereich
        Dim BereichData As New cBaseBereich

        If PrintFeldData IsNot Nothing Then
            BereichData = (From PrintBereich As cBaseBereich In _PrintFelderBereich Where PrintBereich.id = PrintFeldData.bereich_id
                      Select PrintBereich).FirstOrDefault

            Return BereichData
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Reports whether any registered field belongs to a Bereich of category "adressen". Any
    ''' exception, including one from enumerating _TextFelder before CreateFieldsList, ends in
    ''' False.
    ''' </summary>
    Public Function IsAdressInDocument() As Boolean
        Try
            For Each TextField As TextFeld In _TextFelder
                Dim PrintFeldData As cBasePrint_Felder = GetPrintFeldData(TextField.Text)
                Dim PrintFeldBereich As cBaseBereich = GetPrintFeldBereich(PrintFeldData)

                If PrintFeldBereich IsNot Nothing AndAlso PrintFeldBereich.Kategorie = "adressen" Then
                    Return True
                End If
            Next
        Catch ex As Exception

        End Try

        Return False
    End Function
    ''' <summary>
    ''' Appends the first Bereich with the given auswahl_bereich_id, but only if no Bereich with
    ''' that id is in the list yet.
    ''' </summary>
    Private Sub AddAdditionalBereich(ByRef UsedBereiche As List(Of cBaseBereich), ByVal BereichsIdToAdd As Integer)
        Dim FoundBereich As cBaseBereich = UsedBereiche.Find(Function(ByVal Bereich As cBaseBereich) Bereich.auswahl_bereich_id = BereichsIdToAdd)
        If FoundBereich Is Nothing Then
            FoundBereich = _PrintFelderBereich.Find(Function(ByVal Bereich As cBaseBereich) Bereich.auswahl_bereich_id = BereichsIdToAdd)
            UsedBereiche.Add(FoundBereich)
        End If
    End Sub
    ''' <summary>
    ''' Lists the Bereiche used by the fields, each auswahl_bereich_id once, in the order the fields
    ''' are met. Any Bereich a dependent Bereich needs is placed ahead of it.
    ''' </summary>
    Public Function GetUsedBereiche() As List(Of cBaseBereich)
        Dim UsedBereiche As New List(Of cBaseBereich)

        For Each TextField As TextFeld In _TextFelder
            Dim PrintFeldData As cBasePrint_Felder = GetPrintFeldData(TextField.Text)
            Dim PrintFeldBereich As cBaseBereich = GetPrintFeldBereich(PrintFeldData)

            If PrintFeldBereich IsNot Nothing Then
                ' Example: fields in auswahl 3 and then auswahl 2 give [2, 3], because meeting 3
                ' adds 2 first and the later field in 2 is then found and skipped.
                If UsedBereiche.Find(Function(ByVal Bereich As cBaseBereich) Bereich.auswahl_bereich_id = PrintFeldBereich.auswahl_bereich_id) Is Nothing Then
                    ' Reihenfolge beachten

                    If PrintFeldBereich.auswahl_bereich_id = 3 Or PrintFeldBereich.auswahl_bereich_id = 4 Or PrintFeldBereich.auswahl_bereich_id = 1 Then
                        AddAdditionalBereich(UsedBereiche, 2)
                    End If
                    ' The two clerk categories need 2 and then 1. Adding 2 first means the 2 that
                    ' Bereich 1 itself depends on is already in place ahead of it.
                    If PrintFeldBereich.Kategorie = "lv_sachbearbeiter1" Or PrintFeldBereich.Kategorie = "lv_sachbearbeiter2" Then
                        AddAdditionalBereich(UsedBereiche, 2)
                        AddAdditionalBereich(UsedBereiche, 1)
                    End If

                    UsedBereiche.Add(PrintFeldBereich)
                End If
            End If
        Next

        Return UsedBereiche
    End Function

    ''' <summary>
    ''' Yields the text to show for one field. IDs of 2000 or more, and documents whose fields are
    ''' already filled, keep their current text. An unregistered ID becomes "" when showing values
    ''' and "[]" otherwise. Showing values resolves by Bereich category; showing placeholders
    ''' rebuilds "[Name]".
    ''' </summary>
    Private Function GetFieldText(ByVal _TextField As TextField, ByVal bShowText As Boolean) As String
        Dim FieldId As String = _TextField.ID
        Dim FeldText As String = ""

        ' FieldId holds the ID as a string so it works as the collection key; comparing it with
        ' 2000 converts it back to a number.
        If FieldId >= 2000 Or _ParentDocument.DocumentInfo.FieldsFilled Then
            Return _TextField.Text
        End If

        If Not _TextFelder.Contains(FieldId) Then
            If bShowText Then
                Return ""
            Else
                Return "[]"
            End If
        End If

        ' Because FieldId is a String, this indexer looks up by key.
        Dim TextField As TextFeld = _TextFelder(FieldId)
        Dim FeldName As String = TextField.Text

        If bShowText Then
            Dim PrintFeldData As cBasePrint_Felder = GetPrintFeldData(FeldName)
            Dim Bereich As cBaseBereich = GetPrintFeldBereich(PrintFeldData)

            ' A name with no definition makes Bereich Nothing. The resulting exception is
            ' swallowed, so FeldText stays "" and the field shows empty.
            Try
                Select Case Bereich.Kategorie
                    Case "adressen"
                        FeldText = _AdressList.GetField(PrintFeldData.dbFeld)
                    Case "system"
                        FeldText = DisplaySystemFields(PrintFeldData.dbFeld, _TextField)
                    ' These categories are resolved through _Verweise, which must have been built
                    ' by InitVerweise first, as ShowFieldContents does when showing values.
                    Case "projekt", "lvheader", "bauherr", "auftraggeber", "auftragnehmer", "lv_sachbearbeiter1", "lv_sachbearbeiter2", "tblauftrag", "tblzahlung"
                        FeldText = _Verweise.GetVerweisValue(Bereich, PrintFeldData.dbFeld, PrintFeldData.Format)
                    Case Else
                        FeldText = ""
                End Select

            Catch ex As Exception

            End Try
        Else
            FeldText = _FieldPrefix + FeldName + _FieldSuffix
        End If

        Return FeldText
    End Function

    ''' <summary>
    ''' The navigation methods only forward to the address list, whose current record is what
    ''' "adressen" fields resolve to in GetFieldText.
    ''' </summary>
    Public Function IsNextAllowed() As Boolean
        Return _AdressList.IsNextAllowed()
    End Function
    Public Function IsPrevAllowed() As Boolean
        Return _AdressList.IsPrevAllowed()
    End Function
    Public Function IsFirstAllowed() As Boolean
        Return _AdressList.IsFirstAllowed()
    End Function
    Public Function IsLastAllowed() As Boolean
        Return _AdressList.IsLastAllowed()
    End Function

    ''' <summary>
    ''' Shading applied by ColorizeTextField to fields while the document is not yet filled.
    ''' </summary>
    Private _FieldColor As Color = Color.LightGray
    Private Const _FieldPrefix As String = "["
    Private Const _FieldSuffix As String = "]"


    ''' <summary>
    ''' Rewrites every field, in the main text and in all headers and footers, as either resolved
    ''' values or placeholders, and recolours each one. Undo is switched off while this runs, so the
    ''' rewrite is not recorded as user edits.
    ''' </summary>
    Public Sub ShowFieldContents(ByVal ShowText As Boolean, Optional ShowColor As Boolean = True)
        If ShowText Then
            InitVerweise()
        End If

        ' Headers and footers are deactivated first so that the main text is the active part while
        ' its fields are rewritten and coloured through _TextControl.Selection.
        For Each HeaderFooter As HeaderFooter In _TextControl.HeadersAndFooters
            HeaderFooter.Deactivate()
        Next

        _TextControl.AllowUndo = False

        If _TextControl.TextFields IsNot Nothing Then
            For Each _TextField As TextField In _TextControl.TextFields
                _TextField.Text = GetFieldText(_TextField, ShowText)
                ColorizeTextField(_TextField, ShowColor, _TextControl.Selection)
            Next
        End If
        ' Page-number fields are exchanged before the header/footer loop, so that loop already
        ' sees and recolours the replacement fields.
        ExchangePageNumberFields(ShowText, ShowColor)

        For Each _Section As Object In _TextControl.Sections
            For Each HeaderFooter As HeaderFooter In _Section.HeadersAndFooters
                If HeaderFooter.TextFields IsNot Nothing Then
                    For Each _TextField As TextField In HeaderFooter.TextFields
                        _TextField.Text = GetFieldText(_TextField, ShowText)
                        ColorizeTextField(_TextField, ShowColor, HeaderFooter.Selection)
                    Next
                End If
            Next
        Next

        _TextControl.AllowUndo = True
    End Sub

    ''' <summary>
    ''' In value mode, replaces each header/footer text field reading exactly "[Seitennummer]" with
    ''' a real PageNumberField that keeps the same ID. In placeholder mode, it turns every
    ''' PageNumberField back into such a text field.
    ''' </summary>
    Private Sub ExchangePageNumberFields(ByVal ShowText As Boolean, ByVal ShowColor As Boolean)

        For Each _Section As Object In _TextControl.Sections
            For Each HeaderFooter As HeaderFooter In _Section.HeadersAndFooters
                If HeaderFooter.TextFields IsNot Nothing Then

                    ' Fields are first collected into a separate list because removing entries
                    ' from the collection while enumerating it would break the enumeration.
                    Dim AllPageNumberFields As New List(Of TextField)

                    If ShowText Then
                        For Each _TextField As TextField In HeaderFooter.TextFields
                            If _TextField.Text = "[Seitennummer]" And ShowText Then
                                AllPageNumberFields.Add(_TextField)
                            ElseIf TypeOf _TextField Is PageNumberField And Not ShowText Then
                                AllPageNumberFields.Add(_TextField)
                            End If
                        Next
                        For Each _TextField As TextField In AllPageNumberFields
                            ' The header or footer is activated around each insertion so that the
                            ' input position and the new field land inside it. It is deactivated
                            ' again afterwards. Start - 1 converts the field's start the same way
                            ' ColorizeTextField does.
                            HeaderFooter.Activate()
                            _TextControl.InputPosition = New TXTextControl.InputPosition(_TextField.Start - 1, TXTextControl.TextFieldPosition.InsideNextTextField)
                            ' UseSpace False keeps the exchange from adding a space, so the layout
                            ' of the line does not change.
                            Dim NewField As TextField = CreatePageNumberField(_TextField.ID, False)
                            ColorizeTextField(NewField, ShowColor, _TextControl.Selection)
                            HeaderFooter.TextFields.Remove(_TextField)
                            HeaderFooter.Deactivate()
                        Next
                    Else
                        ' Copied by index into a typed list so the loop below can remove from
                        ' PageNumberFields safely.
                        For i As Integer = 0 To HeaderFooter.PageNumberFields.Count - 1
                            AllPageNumberFields.Add(HeaderFooter.PageNumberFields(i))
                        Next

                        For Each _TextField As PageNumberField In AllPageNumberFields
                            HeaderFooter.Activate()
                            _TextControl.InputPosition = New TXTextControl.InputPosition(_TextField.Start - 1, TXTextControl.TextFieldPosition.InsideNextTextField)
                            Dim NewField As TextField = CreateTextField("[Seitennummer]", _TextField.ID, False)
                            ColorizeTextField(NewField, ShowColor, _TextControl.Selection)
                            HeaderFooter.PageNumberFields.Remove(_TextField)
                            HeaderFooter.Deactivate()
                        Next
                    End If

                End If
            Next
        Next
    End Sub

    Public Sub SetFirst()
        _AdressList.SetFirst()
    End Sub
    Public Sub SetNext()
        _AdressList.SetNext()
    End Sub
    Public Sub SetPrevious()
        _AdressList.SetPrevious()
    End Sub
    Public Sub SetLast()
        _AdressList.SetLast()
    End Sub

    ''' <summary>
    ''' Replaces the current selection with the field, registers it in _TextFelder, which therefore
    ''' must already exist, and shades it. ColorizeTextField ends with an empty, transparent
    ''' selection at the field's end, so the optional space written next is not shaded. Length 0
    ''' then leaves a plain caret.
    ''' </summary>
    Private Sub InsertTextField(TextField As TextField, Optional ByVal UseSpace As Boolean = True)
        _TextControl.Focus()
        TextControlCurrentSelection.Text = ""

        _TextControl.TextFields.Add(TextField)
        AddTextFeld(TextField)
        ColorizeTextField(TextField, True, TextControlCurrentSelection)

        If UseSpace Then
            TextControlCurrentSelection.Text = " "
        End If
        TextControlCurrentSelection.Length = 0
    End Sub
    ''' <summary>
    ''' Shades the field's span only when colour is wanted and the document is not already filled.
    ''' Example: Start 11 and Length 8 select 10 to 17, then the caret goes to 18 with a transparent
    ''' back colour, so text typed after the field is not grey.
    ''' </summary>
    Public Sub ColorizeTextField(TextField As TextField, UseColor As Boolean, SelectionToUse As Selection)
        SelectionToUse.Start = TextField.Start - 1
        SelectionToUse.Length = TextField.Length
        If UseColor And Not _ParentDocument.DocumentInfo.FieldsFilled Then
            SelectionToUse.TextBackColor = _FieldColor
        Else
            SelectionToUse.TextBackColor = Color.Transparent
        End If

        SelectionToUse.Start = TextField.Start + TextField.Length - 1
        SelectionToUse.Length = 0
        SelectionToUse.TextBackColor = Color.Transparent
    End Sub
    ''' <summary>
    ''' Forgets a field only once the control no longer returns a field for that ID and the map
    ''' still holds it.
    ''' </summary>
    Public Sub RemoveTextFeld(TextFieldID As Integer)
        If _TextControl.TextFields.GetItem(TextFieldID) Is Nothing AndAlso _TextFelder.Contains(TextFieldID.ToString()) Then
            _TextFelder.Remove(TextFieldID.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Inserts an empty free field "[]" with ID 2000. When entered, HandleTextFeld sees the bare
    ''' brackets and places the caret inside the field.
    ''' </summary>
    Public Sub CreateTextField()
        Dim Text As String = _FieldPrefix + _FieldSuffix

        Dim TextField As New TextField
        TextField.Editable = True
        TextField.Deleteable = True
        TextField.IsSpellCheckingEnabled = False
        TextField.Text = Text
        TextField.DoubledInputPosition = True
        TextField.ShowActivated = True
        TextField.ID = 2000

        InsertTextField(TextField)
    End Sub
    ''' <summary>
    ''' Wraps the text in brackets and returns the inserted field so that callers such as
    ''' ExchangePageNumberFields can recolour it.
    ''' </summary>
    Public Function CreateTextField(ByVal Text As String, ByVal Id As Integer, Optional ByVal UseSpace As Boolean = True) As TextField
        Dim TextOutput As String = _FieldPrefix + Text + _FieldSuffix

        Dim TextField As New TextField
        TextField.Editable = True
        TextField.Deleteable = True
        TextField.IsSpellCheckingEnabled = False
        TextField.Text = TextOutput
        TextField.ID = Id
        TextField.DoubledInputPosition = True
        TextField.ShowActivated = True
        InsertTextField(TextField, UseSpace)

        Return TextField
    End Function

    ''' <summary>
    ''' The page-number field gets no text and takes over the caller's ID, so a later exchange back
    ''' to "[Seitennummer]" keeps it.
    ''' </summary>
    Public Function CreatePageNumberField(ByVal Id As Integer, Optional ByVal UseSpace As Boolean = True) As PageNumberField
        Dim PageNumberField As New PageNumberField
        PageNumberField.Editable = True
        PageNumberField.Deleteable = True
        PageNumberField.IsSpellCheckingEnabled = False
        PageNumberField.ID = Id
        PageNumberField.DoubledInputPosition = True
        PageNumberField.ShowActivated = True
        InsertTextField(PageNumberField, UseSpace)

        Return PageNumberField
    End Function

    ''' <summary>
    ''' Looks the name up the same way as GetPrintFeldData, but an unknown name inserts nothing. The
    ''' field takes the definition's id, and its bracketed name is registered so GetFieldText can
    ''' resolve it again.
    ''' </summary>
    Public Sub CreateDataField(ByVal Text As String)
        Dim DisplayText As String = _FieldPrefix + Text + _FieldSuffix

        Dim PrintFeldData As cBasePrint_Felder = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where PrintFeld.Feld = Text
                       Select PrintFeld).FirstOrDefault

        If PrintFeldData Is Nothing Then
            PrintFeldData = (From PrintFeld As cBasePrint_Felder In _PrintFelder Where PrintFeld.heFeldname = Text
                       Select PrintFeld).FirstOrDefault

        End If
        If PrintFeldData IsNot Nothing Then
            Dim TextField As New TextField
            TextField.Editable = True
            TextField.Deleteable = True
            TextField.IsSpellCheckingEnabled = False
            TextField.Text = DisplayText
            TextField.ID = PrintFeldData.id
            TextField.DoubledInputPosition = True
            TextField.ShowActivated = True
            InsertTextField(TextField)
        End If
    End Sub
    ''' <summary>
    ''' ID 4000 lies outside the free range, so entering this field makes it read-only. GetFieldText
    ''' also leaves its unbracketed text unchanged.
    ''' </summary>
    Public Sub CreateTextFieldBieter()
        Dim Text As String = "'.............................'"


        Dim TextField As New TextField
        TextField.Editable = True
        TextField.Deleteable = True
        TextField.IsSpellCheckingEnabled = False
        TextField.Text = Text
        TextField.ID = 4000
        TextField.DoubledInputPosition = True
        TextField.ShowActivated = True
        InsertTextField(TextField)
    End Sub

    ''' <summary>
    ''' "Adresse komplett" expands into the configured address template instead of a single field;
    ''' any other definition becomes one field named after Feld.
    ''' </summary>
    Public Sub CreateTextField(PrintFeld As cBasePrint_Felder)
        If PrintFeld.Feld = "Adresse komplett" Then
            CreateGesamteAdresse()
        Else
            Dim TextField As New TextField
            TextField.Editable = True
            TextField.Deleteable = True
            TextField.IsSpellCheckingEnabled = False
            TextField.DoubledInputPosition = True
            TextField.ShowActivated = True
            TextField.Text = _FieldPrefix + PrintFeld.Feld + _FieldSuffix
            TextField.ID = PrintFeld.id

            InsertTextField(TextField)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the current selection without collapsing it, so consecutive calls each replace
    ''' the previously inserted text.
    ''' </summary>
    Public Sub InsertString(ByVal Text As String)
        _TextControl.Focus()
        TextControlCurrentSelection.Text = Text
    End Sub
    ''' <summary>
    ''' Walks the address template from left to right. Literal runs are inserted as text; "{65}"
    ''' inserts Chr(65), "A"; and "{adr.Name}" keeps only the part after the first dot and inserts
    ''' that field from Bereich 1. Each field is followed by a space, and names without a definition
    ''' are dropped.
    ''' </summary>
    Public Sub CreateGesamteAdresse()

        Dim RegList As MatchCollection = Regex.Matches(_ParentDocument.DocumentInfo.DefaultSettings.InsertAdresseText,
                                                "\{([A-Za-z0-9\.\-_]+)\}|[^{}]+")

        ' Braces that do not form a valid token are matched by neither alternative and vanish: "{a
        ' b}" inserts just "a b".
        For Each FeldMatch As Match In RegList
            Dim DisplayText As String = FeldMatch.Value

            If FeldMatch.Groups(1).Value = "" Then
                InsertString(DisplayText)
            Else
                Dim FeldName As String = FeldMatch.Groups(1).Value
                If IsNumeric(FeldName) Then
                    InsertString(Chr(CInt(FeldName)))
                Else
                    If InStr(FeldName, ".") > 0 Then
                        FeldName = Mid(FeldName, InStr(FeldName, ".") + 1)
                    End If

                    ' Kann eher immer nur Bereich Adresse sein - müsste daher immer 1 sein (und 3 gibt es nicht mehr)
                    Dim PrintFeldData As cBasePrint_Felder = GetPrintFeldData(FeldName, 1)
                    If PrintFeldData IsNot Nothing Then
                        CreateTextField(PrintFeldData)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only IDs from 2000 to 3999 are free fields the user may edit.
    ''' </summary>
    Public Function IsFieldEditable(TextField As TextField) As Boolean
        Dim Fieldid As Integer = TextField.ID

        If Fieldid >= 2000 And Fieldid < 4000 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Called when the caret enters (InFeld True) or leaves a field. On entering, a free field
    ''' becomes editable and shows its bare text, or takes the caret inside when it is just "[]",
    ''' while every other field is locked. On leaving, the field is unlocked, an emptied free field
    ''' gets "[]" back, and with no selection the back colour is reset so later typing is not grey.
    ''' </summary>
    Public Sub HandleTextFeld(TextField As TextField, InFeld As Boolean)
        If InFeld Then
            If TextField.ID >= 2000 And TextField.ID < 4000 Then
                TextField.Editable = True
                If TextField.Text <> _FieldPrefix + _FieldSuffix Then
                    TextField.Text = Regex.Replace(TextField.Text, "^\" & _FieldPrefix & "(.*)\" & _FieldSuffix & "$", "$1")
                Else
                    _TextControl.InputPosition = New TXTextControl.InputPosition(TextField.Start, TXTextControl.TextFieldPosition.InsideTextField)
                End If
            Else
                TextField.Editable = False
            End If
        Else
            TextField.Editable = True
            If TextField.ID >= 2000 And TextField.ID < 4000 Then
                If TextField.Text = "" Then
                    TextField.Text = _FieldPrefix + _FieldSuffix
                End If
            End If
            If TextControlCurrentSelection.Length = 0 Then
                TextControlCurrentSelection.TextBackColor = Color.Transparent
                _TextControl.InputFormat.TextBackColor = Color.Transparent
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves from the field returned by GetItem() to the first free field, in enumeration order,
    ''' that starts after InputPosition + 1. Example: caret at 10 needs Start greater than 11. If no
    ''' such field exists, only the focus is restored.
    ''' </summary>
    Public Sub PositionNextTextFeld()
        Dim _TextField As TextField = _TextControl.TextFields.GetItem()
        Dim InPosition As Integer = _TextControl.InputPosition.TextPosition
        For Each textfield As TextField In _TextControl.TextFields
            If textfield.Start > InPosition + 1 And textfield.ID >= 2000 And textfield.ID < 4000 Then
                _TextControl.Focus()
                If Not _TextField Is Nothing Then
                    HandleTextFeld(_TextField, False)
                End If
                _TextControl.InputPosition = New TXTextControl.InputPosition(textfield.Start - 1, TXTextControl.TextFieldPosition.InsideTextField)
                HandleTextFeld(textfield, True)
                Exit Sub
            End If
        Next

        ' Haben kein weiteres Feld gefunden
        _TextControl.Focus()
    End Sub

End Class
