' Commands for the text editor form that change the document at the cursor: images, line, column,
' page and section breaks, tables, text and address fields, text blocks, serial letter preview and
' printing, default settings, help, line-break removal and turning tables into text. Nearly every
' routine acts on the current selection of _TextControl and marks or changes state on _Document,
' whose TextFelder object does all field creation, address list stepping and switching between
' field names and field contents. Image insertion shares _CacheBitmap and _FileImage with code
' outside these methods, and the F-key handler sends keystrokes to the text block lookups here.
Imports System.Reflection
Imports System.IO
Imports C1.Win.C1Ribbon
Imports TXTextControl
Imports TXTextControl.DocumentServer
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports bp_Runtime
Imports Qualevia.Allgemein.Base

Partial Friend Class FormTextEditor : Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Bilder einfügen"

    ''' <summary>
    ''' Lets the user pick an image file, inserts it at the cursor and registers a bitmap of it in
    ''' the document cache, storing the returned cache key in the image's Name.
    ''' </summary>
    Private Sub InsertImageWithDialog()
        Try
            Dim importFIlter As New ClassImageFilterIndexTx(Me._TextControl.Images.ImportFilters)

            Dim imageFileDialog As New OpenFileDialog
            imageFileDialog.Filter = importFIlter.GetFiltersPlusAll()
            imageFileDialog.Title = "Bilddatei auswählen"
            imageFileDialog.CheckFileExists = True
            imageFileDialog.FilterIndex = 0
            If imageFileDialog.ShowDialog.Equals(DialogResult.OK) Then
                ' Cleared before inserting so that a bitmap is only used below if it was set
                ' during this InsertImage call; it is cleared again afterwards so it cannot leak
                ' into the next insert.
                _CacheBitmap = Nothing
                Dim newImage As TXTextControl.Image = InsertImage(imageFileDialog.FileName)
                ' Nothing comes back when the file extension matches no import filter.
                If newImage Is Nothing Then
                    MessageBox.Show("Das Bild konnte nicht eingefügt werden.", Me.ProductName)
                ElseIf _CacheBitmap IsNot Nothing Then
                    ' A bitmap produced during the insert is cached in preference to reloading the
                    ' file from disk.
                    newImage.Name = Me._Document.CacheImage(_CacheBitmap)
                Else
                    newImage.Name = Me._Document.CacheImage(New Bitmap(imageFileDialog.FileName))
                End If
                _CacheBitmap = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts an image file at the selection start and returns it, or Nothing when the extension
    ''' is not among the control's import filters; scaling defaults to 100 in both directions.
    ''' </summary>
    Friend Function InsertImage(ByVal FileName As String, Optional HorizontalScaling As Integer = 100, Optional VerticalScaling As Integer = 100) As TXTextControl.Image
        Dim result As TXTextControl.Image = Nothing
        Dim importFilter As New ClassImageFilterIndexTx(Me._TextControl.Images.ImportFilters)
        Dim filterIndex As Integer = importFilter.GetFilterIndex(Path.GetExtension(FileName))
        ' A filter index of 0 or less means the extension is unknown, so nothing is inserted.
        If filterIndex > 0 Then
            Dim curpos As Integer = Me._TextControl.Selection.Start
            result = GetNewImage(FileName, filterIndex)
            result.HorizontalScaling = HorizontalScaling
            result.VerticalScaling = VerticalScaling
            ' _FileImage refers to the new image only while it is being added and is reset to
            ' Nothing afterwards.
            _FileImage = result

            ' A location is computed only when the document has text and both a character and a
            ' paragraph exist at the cursor; otherwise the image is centered horizontally.
            If _TextControl.TextChars.Count > 0 AndAlso _TextControl.TextChars.Item(curpos) IsNot Nothing AndAlso _TextControl.Paragraphs.GetItem(curpos) IsNot Nothing AndAlso curpos < _TextControl.TextChars.Count Then
                Dim _rect As Rectangle = Me._TextControl.TextChars.Item(curpos).Bounds
                Dim _paraRect As Rectangle = Me._TextControl.TextChars.Item(Me._TextControl.Paragraphs.GetItem(curpos).Start).Bounds
                ' When the paragraph starts right after the cursor, the paragraph's first
                ' character is used as the reference instead, so the offsets below become zero.
                If Me._TextControl.Paragraphs.GetItem(curpos).Start = (curpos + 1) Then _rect = _paraRect
                ' The point is relative to the paragraph's first character and sits just right of
                ' the cursor character; e.g. char left 300, width 40, paragraph left 100 and tops
                ' 500 and 200 give (240, 300).
                Dim _point As New Point(_rect.Left - _paraRect.Left + _rect.Width, _rect.Top - _paraRect.Top)
                ' The dirty flag is set only when Add reports success, so a failed insert leaves
                ' the saved state unchanged.
                If Me._TextControl.Images.Add(result, _point, -1, ImageInsertionMode.DisplaceText) Then
                    Me._Document.SetDocumentDirty(True)
                End If
            ElseIf Me._TextControl.Images.Add(result, TXTextControl.HorizontalAlignment.Center, -1, ImageInsertionMode.DisplaceText) Then
                Me._Document.SetDocumentDirty(True)
            End If
            _FileImage = Nothing
        End If
        PerformImageCheck(result)
        Return result
    End Function

#End Region

#Region "Breaks einfügen"

    ''' <summary>
    ''' Inserts the requested break at the selection and then scrolls so the new break appears at
    ''' the top of the view.
    ''' </summary>
    Private Sub InsertBreak(ByVal insertBreakType As BreakType)
        Dim dpi As Integer
        Using g As Graphics = Me._TextControl.CreateGraphics()
            ' Despite its name this holds twips per pixel, e.g. 1440 / 96 dpi gives 15, used below
            ' to scale the top page margin.
            dpi = CType(1440 / g.DpiX, Int32)
        End Using
        Select Case insertBreakType
            Case BreakType.NextLine

                ' Character 11 is written for a line break, 14 for a column break and 12 for a
                ' page break, each replacing the current selection.
                Me._TextControl.Selection.Text = Chr(11)
            Case BreakType.Column
                Me._TextControl.Selection.Text = Chr(14)
            Case BreakType.Page
                Me._TextControl.Selection.Text = Chr(12)

                'the InputPosition.Location property is not updated
                'after inserting a page break
                'to update the location for following operations, the
                'following code has to be executed
                Me._TextControl.ScrollLocation = New Point(Me._TextControl.InputPosition.Location.X, Me._TextControl.InputPosition.Location.Y - 1440)
            Case BreakType.SectionContinuous, BreakType.SectionNextPage
                Try
                    Select Case insertBreakType
                        Case BreakType.SectionNextPage
                            ' Section breaks go through the Sections collection rather than a
                            ' control character; BeginAtNewPage starts the new section on a new
                            ' page, BeginAtNewLine continues on the same page.
                            Me._TextControl.Sections.Add(SectionBreakKind.BeginAtNewPage) ' 512
                        Case BreakType.SectionContinuous
                            Me._TextControl.Sections.Add(SectionBreakKind.BeginAtNewLine)
                    End Select
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Me.ProductName)
                    ' Leaving here skips the final scroll, so the view stays where it was after a
                    ' failed section insert.
                    Exit Sub
                End Try
        End Select

        'The basic text position has to be scrolled the top margin of the current
        'section to display the inserted section break or page break at the 
        'top of the text control.
        Me._TextControl.ScrollLocation = New Point(Me._TextControl.ScrollLocation.X, CType(Me._TextControl.InputPosition.Location.Y - (Me._TextControl.Selection.SectionFormat.PageMargins.Top * dpi), Int32))
    End Sub


    ''' <summary>
    ''' Inserts a new page at the cursor using form-feed characters.
    ''' </summary>
    Private Sub InsertPage()
        'If the current text position is the last position
        'in the text content, an additional page break is
        'not inserted.
        If (Me._TextControl.InputPosition.TextPosition = Me._TextControl.TextChars.Count) Then
            Me._TextControl.Selection.Text = Chr(12)
        Else
            ' Two breaks leave an empty page in between, with the text that followed the cursor
            ' moved to the page after it.
            Me._TextControl.Selection.Text = Chr(12) & Chr(12)
        End If

        'the InputPosition.Location property is not updated
        'after inserting a page break
        'to update the location for following operations, the
        'following code has to be executed
        Me._TextControl.ScrollLocation = New Point(Me._TextControl.InputPosition.Location.X, Me._TextControl.InputPosition.Location.Y - 1440)
    End Sub
#End Region

#Region "Tabellen einfügen"

    ''' <summary>
    ''' Asks for row and column counts and adds a table of that size at the cursor; the up-down
    ''' values are decimals and are truncated to integers.
    ''' </summary>
    Private Sub InsertTable()
        Dim formInsTable As New FormInsertTable
        If formInsTable.ShowDialog = DialogResult.OK Then
            Me._TextControl.Tables.Add(CInt(Math.Truncate(formInsTable._numUpDownRows.Value)), CInt(Math.Truncate(formInsTable._numUpDownColumns.Value)))
        End If
    End Sub

#End Region

#Region "Textfelder"

    ''' <summary>
    ''' Keeps a single modeless data field window: it is created when missing or disposed, otherwise
    ''' just brought to the front.
    ''' </summary>
    Private Sub InsertDatenFeld()
        If Me._FormDatenFelder Is Nothing OrElse Me._FormDatenFelder.IsDisposed Then
            Me._FormDatenFelder = New FormDatenFelder(_Document.TextFelder)
            Me._FormDatenFelder.Show()
        Else
            Me._FormDatenFelder.BringToFront()
        End If
    End Sub

    Private Sub InsertFeld()
        Me._Document.TextFelder.CreateTextField()
    End Sub

    Private Sub InsertBieterFeld()
        Me._Document.TextFelder.CreateTextFieldBieter()
    End Sub

    ''' <summary>
    ''' Raised by the data field window when the user picks a field; a text field bound to that
    ''' print data is created at the cursor.
    ''' </summary>
    Private Sub _FormDatenFelder_TakeDataField(ByVal PrintData As cBasePrint_Felder) Handles _FormDatenFelder.TakeDataField
        Me._Document.TextFelder.CreateTextField(PrintData)
    End Sub
#End Region

#Region "Word unter Cursor ersetzen"
    ''' <summary>
    ''' Returns the word that contains or ends at Index, delimited by punctuation, space, tab or
    ''' line feed, or an empty string if any step throws.
    ''' </summary>
    Private Function GetWordFromIndex(ByVal Index As Integer) As String
        Try
            Dim curText As String = Me._TextControl.Text
            ' CRLF pairs are collapsed to LF so each line end counts as a single character when
            ' indexes are compared with the selection position.
            curText = curText.Replace(vbCrLf, vbLf)
            Dim trenner as Char() = {",", ";", ":", "!", "?", ".", " ", vbTab, vbLf}
            Dim _intTest As Int32
            ' Finds the first separator at or after Index; the text is cut there so that the last
            ' separator before it marks the word start.
            _intTest = curText.IndexOfAny(trenner, Index)
            If _intTest <> -1 Then
                curText = curText.Substring(0, _intTest)
            End If
            ' Finde den Start extrahiere Wort
            Dim Start As Int32
            Start = curText.LastIndexOfAny(trenner)
            ' With "Hallo Welt, gut" and Index 7, the cut at the comma (10) gives "Hallo Welt",
            ' the last separator is the space at 5, and "Welt" is returned; with no separator at
            ' all, Start is -1 and the whole text is returned.
            GetWordFromIndex = curText.Substring(Start + 1)
        Catch
            GetWordFromIndex = ""
        End Try
    End Function

    ''' <summary>
    ''' Selects the same word GetWordFromIndex finds and replaces it with Text loaded as RTF.
    ''' </summary>
    Private Sub ReplaceWordAtIndex(ByVal Index As Integer, ByVal Text As String)
        Dim curText As String = Me._TextControl.Text
        curText = curText.Replace(vbCrLf, vbLf)
        Dim trenner as Char() = {",", ";", ":", "!", "?", ".", " ", vbTab, vbLf}
        Dim _intTest As Int32 = curText.IndexOfAny(trenner, Index)
        If _intTest <> -1 Then
            curText = curText.Substring(0, _intTest)
        End If
        ' Finde den Start extrahiere Wort
        Dim Start As Int32
        Start = curText.LastIndexOfAny(trenner)
        Me._TextControl.Selection.Start = Start + 1
        ' Without a separator after Index the word runs to the end of the text.
        If _intTest = -1 Then _intTest = curText.Length
        ' For "Hallo Welt, gut" at Index 7: Start 5 and end 10 select from 6 with length 4,
        ' exactly "Welt".
        Me._TextControl.Selection.Length = _intTest - Start - 1
        Me._TextControl.Selection.Load(Text, StringStreamType.RichTextFormat)
    End Sub

    ''' <summary>
    ''' Handles plain F12: looks up the word before the cursor as a text block abbreviation and
    ''' replaces it with the block's text.
    ''' </summary>
    Private Sub ReplaceCurrentWordWithTextBaustein()
        Dim _Index As Int32 = Me._TextControl.Selection.Start
        Dim _CurrentWord As String = GetWordFromIndex(_Index)
        If _CurrentWord = "" Then Exit Sub
        Dim _Replace As String = ClassTextBausteine.GetTextBausteinF12(_CurrentWord, Me._Document.Runmode)
        ' An unknown abbreviation opens the text block selection dialog instead.
        If _Replace = "" Then
            InsertTextBaustein()
            Exit Sub
        End If
        ReplaceWordAtIndex(_Index, _Replace)
    End Sub

    ''' <summary>
    ''' Handles Shift plus a function key; Key is the key name such as "F3", and an unassigned key
    ''' opens the text block dialog.
    ''' </summary>
    Private Sub InsertTextBausteinByFKey(ByVal Key As String)
        Dim _Replace As String = ClassTextBausteine.GetTextBausteinShiftF(Key, Me._Document.Runmode)
        If _Replace = "" Then
            InsertTextBaustein()
            Exit Sub
        End If
        Me._TextControl.Selection.Load(_Replace, StringStreamType.RichTextFormat)
    End Sub
#End Region

#Region "Adressfelder einfügen"

    Private Sub InsertAdresseFields()
        Me._Document.TextFelder.CreateGesamteAdresse()
    End Sub

    Private Sub InsertAdresse(ByVal DbName As String, ByVal AdressId As String)
        ' Calls from another thread are marshalled onto the text control's thread through the
        ' delegate, which re-enters this method there.
        If Me._TextControl.InvokeRequired Then
            Dim a As delegateInsertAdresse = New delegateInsertAdresse(AddressOf InsertAdresse)
            Me._TextControl.Invoke(a, New Object() {DbName, AdressId})
        Else
            ' Loads the address for AdressId from DbName and writes it as plain text lines:
            ' designation, two name lines, street, then postcode and city on one line.
            Dim adresse As New ClassAdressList
            adresse.DBName = DbName
            adresse.CreateAdressList(AdressId)
            _Document.TextFelder.InsertString(CType(adresse.GetField("Bezeichnung"), String))
            _Document.TextFelder.InsertString(vbCrLf)
            _Document.TextFelder.InsertString(CType(adresse.GetField("Name1"), String))
            _Document.TextFelder.InsertString(vbCrLf)
            _Document.TextFelder.InsertString(CType(adresse.GetField("Name2"), String))
            _Document.TextFelder.InsertString(vbCrLf)
            _Document.TextFelder.InsertString(CType(adresse.GetField("Strasse"), String))
            _Document.TextFelder.InsertString(vbCrLf)
            _Document.TextFelder.InsertString(CType(adresse.GetField("Plz"), String))
            _Document.TextFelder.InsertString(" ")
            _Document.TextFelder.InsertString(CType(adresse.GetField("Ort"), String))
            _Document.TextFelder.InsertString(vbCrLf)
        End If

    End Sub

#End Region

#Region "Datumsfeld einfügen"

    Private Sub InsertDatumFeld()
        _Document.TextFelder.CreateDataField("Datum")

    End Sub

#End Region

#Region "Datum einfügen"

    Private Sub InsertDatum()
        ' Writes the current date as fixed text in the short date format of the current culture,
        ' unlike InsertDatumFeld which creates a field named Datum.
        _Document.TextFelder.InsertString(Now.ToShortDateString())
    End Sub

#End Region

#Region "TextBausteine einfügen"

    ''' <summary>
    ''' Opens the text block dialog; a non-empty selection is handed over first, as plain text and
    ''' in the control's internal format, so it can be saved as a new block.
    ''' </summary>
    Private Sub InsertTextBaustein()
        Dim _FormSelectTextBaustein As New FormTextBausteine(_Document.Runmode)
        If Me._TextControl.Selection IsNot Nothing AndAlso Me._TextControl.Selection.Length > 0 Then
            Dim xString As Byte() = Nothing
            Me._TextControl.Selection.Save(xString, BinaryStreamType.InternalUnicodeFormat)

            _FormSelectTextBaustein.CreateNewTextbaustein(Me._TextControl.Selection.Text, xString)
        End If

        If _FormSelectTextBaustein.ShowDialog() = DialogResult.OK Then
            Dim curText As cBaseTextbausteine = CType(_FormSelectTextBaustein.GetSelectedItem(), cBaseTextbausteine)

            If curText IsNot Nothing AndAlso curText.Langtext IsNot Nothing Then
                ' The chosen block's Langtext is in the internal Unicode format and replaces the
                ' current selection.
                Me._TextControl.Selection.Load(curText.Langtext, BinaryStreamType.InternalUnicodeFormat)
            End If
        End If
    End Sub

#End Region

#Region "Serienbrief"

    ''' <summary>
    ''' Runs when the serial letter preview button changes state.
    ''' </summary>
    Private Sub CheckPreview()
        ' If preview is switched on while the document has address fields but no address list is
        ' loaded, address selection is started and the button is released instead of showing a
        ' preview; And evaluates both field checks either way.
        If Me.RibbonSerienbriefVorschau.Pressed AndAlso _
      (Me._Document.TextFelder.IsAdressInDocument() And _
      (Me._Document.TextFelder.AdressList Is Nothing OrElse Me._Document.TextFelder.AdressList.Count = 0)) Then
            Me._LastAddressCall = AddressCallType.Selection
            StartAdressen()
            Me.RibbonSerienbriefVorschau.Pressed = False
        Else
            ' Otherwise field contents are shown or hidden to match the button state.
            Me._Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True)
            UpdateGUISerienbrief()
            Me._TextControl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens address selection, either by sending a request to an already running address component
    ''' or by starting it.
    ''' </summary>
    Private Sub StartAdressen()

        Dim answer As String = "IF_RUNNING"
        Dim test As Boolean = False

        If bppost Is Nothing Then bppost = New bp_Post()

        Try
            ' The first message asks whether the address component is running; test stays False if
            ' the call throws, since the exception is ignored.
            bppost.PostSend(enumPOST_SenderType.ClassPost, "ADDRESSWRAPPER", 0, enumPOST_ReceiverType.Client, "ADRESSEN", 0, enumPOST_MessageType.Request, 0, False, Me.Document.GUID, Nothing, answer, enumCLIP_StorageArea.Status, test, True)
        Catch ex As Exception

        End Try

        If test Then
            answer = "STARTSHOW"
            ' The parameters carry the document GUID, the document's address ids, its address
            ' database and the editor's post name, so selected addresses can be routed back to
            ' this editor.
            Dim args As String = ClassAdressStarter.CreateParams(Me.Document.GUID, Me._Document.DocumentInfo.AdressIds, Me._Document.AdressDB, _TextEditorPostName)
            bppost.PostSend(enumPOST_SenderType.ClassPost, "ADDRESSWRAPPER", 0, enumPOST_ReceiverType.Client, "ADRESSEN", 0, enumPOST_MessageType.Request, 0, False, args, Nothing, answer, enumCLIP_StorageArea.Status, False, True)
        Else
            ClassAdressStarter.StartAdressen(Me.Document.GUID, Me._Document.DocumentInfo.AdressIds, Me._Document.AdressDB, _TextEditorPostName)
        End If

    End Sub

    ''' <summary>
    ''' Prints one copy of the document per address in the address list, filling the fields with
    ''' each address in turn.
    ''' </summary>
    Private Sub PrintSerienBrief(Optional ByVal ForceAdressen As Boolean = False)
        ' Address selection is started first when the document has address fields and no list is
        ' loaded, or when ForceAdressen is set.
        If Me._Document.TextFelder.IsAdressInDocument() And _
      ((Me._Document.TextFelder.AdressList Is Nothing OrElse Me._Document.TextFelder.AdressList.Count = 0) Or ForceAdressen) Then
            Me._LastAddressCall = AddressCallType.Selection
            StartAdressen()
        End If

        Dim _PrintDialog As New PrintDialog
        Dim _PrintDocument As New PrintDocument

        Dim _IsNextAllowed As Boolean = True

        'PrintDocument-Instanz dem Dialog zuweisen
        _PrintDialog.Document = _PrintDocument

        'Übergabe von Druckereigenschaften für den Dialogbetrachter
        _PrintDialog.AllowCurrentPage = False
        _PrintDialog.AllowSelection = False
        _PrintDialog.AllowSomePages = True
        _PrintDialog.PrinterSettings.FromPage = 1
        _PrintDialog.PrinterSettings.ToPage = Me._TextControl.Pages
        _PrintDialog.UseEXDialog = True
        'PrintDialog anzeigen
        If _PrintDialog.ShowDialog() = DialogResult.OK Then
            ' Only the print range is copied from the dialog settings to the document that is
            ' printed.
            _PrintDocument.PrinterSettings.PrintRange = _PrintDialog.PrinterSettings.PrintRange
            Me._Document.TextFelder.SetFirst()
            ' The loop starts on the first address and prints at least once; it ends when the list
            ' reports that no further entry may be taken.
            Do
                Me._Document.TextFelder.ShowFieldContents(True, False)
                Me._TextControl.Print(_PrintDocument)
                _IsNextAllowed = Me._Document.TextFelder.AdressList.IsNextAllowed()
                If _IsNextAllowed Then Me._Document.TextFelder.SetNext()
            Loop Until _IsNextAllowed = False
            ' Afterwards the field contents view is switched off again and the serial letter state
            ' is reset.
            Me._Document.TextFelder.ShowFieldContents(False, True)
            SetSerienbriefState(False)
        End If

    End Sub
#End Region

#Region "SaveSettings"
    ''' <summary>
    ''' Returns the usable text width, page width minus left and right margins; e.g. 11906 - 1134 -
    ''' 1134 gives 9638.
    ''' </summary>
    Private Function GetCurrentWidth() As Int32
        Dim _TextBreite As Int32 = CType(Me._TextControl.PageSize.Width - Me._TextControl.PageMargins.Right - Me._TextControl.PageMargins.Left, Int32)
        Try
            ' The current section's format is preferred; if reading it throws, the control-wide
            ' page values computed above are kept.
            _TextBreite = CType(Me._TextControl.Sections.GetItem().Format.PageSize.Width - Me._TextControl.Sections.GetItem().Format.PageMargins.Right - Me._TextControl.Sections.GetItem().Format.PageMargins.Left, Int32)
        Catch
        End Try
        Return _TextBreite
    End Function

    Private Function GetCurrentHeight() As Int32
        Return CType(Me._TextControl.PageSize.Height - Me._TextControl.PageMargins.Top - Me._TextControl.PageMargins.Bottom, Int32)
    End Function

    ''' <summary>
    ''' Opens the save settings dialog with the current width and font and stores each checked group
    ''' as a default.
    ''' </summary>
    Private Sub SaveSettings()
        Dim _TextBreite As Int32 = GetCurrentWidth()

        Dim _SaveSettingsDialog As New FormSaveSettings(Me._TextControl, Me._Document, _TextBreite, Me._TextControl.InputFormat.FontFamily, Me._TextControl.InputFormat.FontSize.Value)
        If _SaveSettingsDialog.ShowDialog() = DialogResult.OK Then
            Me._TextControl.Focus()

            If _SaveSettingsDialog.CheckBoxTextbreite.Checked Then
                ' The width is applied to the open document and also written as the default for
                ' the current run mode.
                Me._Document.DocumentInfo.DefaultTextBreite = _SaveSettingsDialog.GetWidth()
                Me._Document.ApplyWidthInfo()
                Me._Document.DocumentInfo.DefaultSettings.SetDefaultTextBreite(Me._Document.Runmode, Me._Document.DocumentInfo.DefaultTextBreite)
                Me._Document.DocumentInfo.DefaultSettings.WriteBreitenToIni(Me._Document.Runmode)
            End If
            If _SaveSettingsDialog.CheckBoxSchrift.Checked Then
                Me._Document.DocumentInfo.DefaultSettings.SetDefaultFont(Me._Document.Runmode, _SaveSettingsDialog.GetFontName(), _SaveSettingsDialog.GetFontSize())
            End If
            If _SaveSettingsDialog.CheckBoxTabs.Checked Then
                Me._TextControl.Focus()

                ' Tab stops are taken from the paragraph at the selection start; if that lookup
                ' throws, the control's current paragraph format is used.
                Dim _checkPar As Int32 = Me._TextControl.Selection.Start
                Try
                    Me._Document.DocumentInfo.DefaultSettings.DefaultTabPositions = Me._TextControl.Paragraphs.GetItem(_checkPar).Format.TabPositions
                    Me._Document.DocumentInfo.DefaultSettings.DefaultTabTypes = Me._TextControl.Paragraphs.GetItem(_checkPar).Format.TabTypes
                Catch
                    Me._Document.DocumentInfo.DefaultSettings.DefaultTabPositions = Me._TextControl.ParagraphFormat.TabPositions
                    Me._Document.DocumentInfo.DefaultSettings.DefaultTabTypes = Me._TextControl.ParagraphFormat.TabTypes
                End Try

            End If
            ' The default settings are saved whenever the dialog is confirmed, even when no box is
            ' checked.
            Me._Document.DocumentInfo.DefaultSettings.SaveDefaultSettings()
            If _SaveSettingsDialog.CheckBoxStyles.Checked Then
                Me._Document.SaveChangedVorlage()
            End If
        End If
    End Sub
#End Region

#Region "ShowSettings"
    ''' <summary>
    ''' Shows the options dialog; the width is applied to the document on OK, but it is persisted as
    ''' the run mode default only if the dialog asks to save.
    ''' </summary>
    Private Sub ShowSettings()

        Dim _TextBreite As Int32 = CType(Me._TextControl.PageSize.Width - Me._TextControl.PageMargins.Right - Me._TextControl.PageMargins.Left, Int32)
        Try
            _TextBreite = CType(Me._TextControl.Sections.GetItem().Format.PageSize.Width - Me._TextControl.Sections.GetItem().Format.PageMargins.Right - Me._TextControl.Sections.GetItem().Format.PageMargins.Left, Int32)
        Catch
        End Try

        Dim _ShowSettingsDialog As New FormOptionen(Me._Document, _TextBreite)
        If _ShowSettingsDialog.ShowDialog() = DialogResult.OK Then
            Me._Document.DocumentInfo.DefaultTextBreite = _ShowSettingsDialog.GetWidth()
            Me._Document.ApplyWidthInfo()
            If _ShowSettingsDialog.GetSaveSettings() Then
                Me._Document.DocumentInfo.DefaultSettings.SetDefaultTextBreite(Me._Document.Runmode, Me._Document.DocumentInfo.DefaultTextBreite)
                Me._Document.DocumentInfo.DefaultSettings.WriteBreitenToIni(Me._Document.Runmode)
            End If

            ' These image options are only set in memory here; no save of the defaults follows in
            ' this method.
            Me._Document.DocumentInfo.DefaultSettings.ConvertImagesToWmf = _ShowSettingsDialog.GetWmf()
            Me._Document.DocumentInfo.DefaultSettings.ScaleLargeImages = _ShowSettingsDialog.GetScale()
            Me._Document.DocumentInfo.DefaultSettings.InsertImagesAsChar = _ShowSettingsDialog.GetChar()
        End If

    End Sub
#End Region

#Region "Druck Entwurf"
    ''' <summary>
    ''' Prints the document as a draft, with field contents switched off first.
    ''' </summary>
    Private Sub PrintEntwurf()
        Dim _PrintDialog As New PrintDialog
        Dim _PrintDocument As New PrintDocument

        'PrintDocument-Instanz dem Dialog zuweisen
        _PrintDialog.Document = _PrintDocument

        'Übergabe von Druckereigenschaften für den Dialogbetrachter
        _PrintDialog.AllowCurrentPage = False
        _PrintDialog.AllowSelection = False
        _PrintDialog.AllowSomePages = True
        _PrintDialog.PrinterSettings.FromPage = 1
        _PrintDialog.PrinterSettings.ToPage = Me._TextControl.Pages
        _PrintDialog.UseEXDialog = True

        'PrintDialog anzeigen
        If _PrintDialog.ShowDialog() = DialogResult.OK Then
            Me._Document.TextFelder.ShowFieldContents(False, True)
            Me._TextControl.Print(_PrintDocument)
            SetSerienbriefState(False)
        End If
    End Sub
#End Region

#Region "Key Down"
    ''' <summary>
    ''' Shift with F1 to F12 inserts the text block assigned to that key; F12 without Shift replaces
    ''' the word before the cursor; both checks use And, so every part is evaluated.
    ''' </summary>
    Private Sub _TextControl_KeyDown(sender As Object, e As KeyEventArgs) Handles _TextControl.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 And e.Shift Then
            InsertTextBausteinByFKey(e.KeyCode.ToString())
        ElseIf e.KeyCode = Keys.F12 Then
            ReplaceCurrentWordWithTextBaustein()
        End If

        ' Delete with no selection looks at the character after the cursor: an application field
        ' there is removed and the key is consumed; otherwise a normal field there may be removed
        ' and the default delete still runs.
        If e.KeyCode = Keys.Delete And GetTextControlCurrentSelection().Length = 0 Then
            If RemoveApplicationFieldIfCursorIsNear(GetTextControlCurrentSelection.Start + 1) Then
                e.Handled = True
                Exit Sub
            End If
            RemoveFieldIfCursorIsNear(GetTextControlCurrentSelection.Start + 1)
        ElseIf e.KeyCode = Keys.Delete And GetTextControlCurrentSelection().Length > 0 Then
            ' Delete over a selection widens it to whole text fields before the deletion proceeds.
            ExpandSelectionToCompleteTextField()
        End If
    End Sub
#End Region

#Region "Hilfe anzeigen"
    Private Sub ShowHelp()
        Dim _Pfad As String = "PROGRAMM"
        Dim _HelpFilePath As String
        ' The help file is found under the program directory read from the ini settings, in
        ' doc\allgemein.chm.
        _HelpFilePath = ModBpIniNET.WinPfad(_Pfad, False) & "doc\allgemein.chm"
        Help.ShowHelp(Me, _HelpFilePath)
    End Sub
#End Region

#Region "Zeilenumbrüche entfernen"
    ''' <summary>
    ''' After confirmation, replaces every line feed and character 11 break with a space, within the
    ''' selection or, when nothing is selected, in the whole text.
    ''' </summary>
    Private Sub RemoveZeilenEnde()
        If MsgBox("Wollen Sie die Zeilenumbrüche aus dem Text entfernen?", MsgBoxStyle.OkCancel, "Zeilenumbrüche entfernen") = MsgBoxResult.Ok Then
            Dim _Tests As Array = New String() {vbLf, Chr(11)}
            For Each _Test As Char In _Tests
                Dim _StartPos As Int32 = Me._TextControl.Selection.Start
                Dim _EndPos As Int32 = Me._TextControl.Selection.Length + Me._TextControl.Selection.Start
                Dim _SearchStart As Int32 = _StartPos
                Dim _SearchEnd As Int32 = _EndPos
                If Me._TextControl.Selection.Length = 0 Then
                    _SearchStart = 0
                    _SearchEnd = Me._TextControl.Text.Length
                End If
                ' Each search starts at the previous hit plus one; because one character is
                ' replaced by one, positions and _SearchEnd remain valid.
                Dim _Pos As Int32 = Me._TextControl.Find(CType(_Test, String), _SearchStart, TXTextControl.FindOptions.NoMessageBox)
                While _Pos > -1 And _Pos <= _SearchEnd
                    ' The space is written over the current selection, relying on Find having
                    ' selected the match.
                    Me._TextControl.Selection.Text = " "
                    _Pos = Me.TextControl.Find(CType(_Test, String), _Pos + 1, TXTextControl.FindOptions.NoMessageBox)
                End While
                ' The original selection is restored before the next character type is searched.
                Me._TextControl.[Select](_StartPos, _EndPos - _StartPos)
            Next
        End If
    End Sub
#End Region

#Region "Tabellen löschen"
    ''' <summary>
    ''' Converts a table to text with cells separated by tabs and rows by line feeds; a 2 by 2 table
    ''' a, b / c, d becomes "a", tab, "b", LF, "c", tab, "d".
    ''' </summary>
    Private Function TableToString(ByVal TextTable As Table) As String
        Dim contents(TextTable.Rows.Count - 1) As Array
        For i As Int32 = 0 To TextTable.Rows.Count - 1
            Dim rowContents(TextTable.Columns.Count - 1) As String
            contents(i) = rowContents
        Next
        For Each _cell As TableCell In TextTable.Cells
            '         z Zeile              s Spalte - 1       text
            contents(_cell.Row - 1)(_cell.Column - 1) = _cell.Text
        Next
        Dim _Row(TextTable.Rows.Count - 1) As String
        For i As Int32 = 0 To TextTable.Rows.Count - 1
            _Row(i) = Join(CType(contents(i), String()), vbTab)
        Next
        Return Join(_Row, vbLf)
    End Function

    ''' <summary>
    ''' Replaces each table whose first cell starts inside the selection with its text from
    ''' TableToString; with an empty selection only a table starting exactly at the cursor
    ''' qualifies.
    ''' </summary>
    Private Sub ClearTables()
        Dim _StartPos As Int32 = Me._TextControl.Selection.Start
        Dim _EndPos As Int32 = Me._TextControl.Selection.Start + Me._TextControl.Selection.Length
        Dim _List As New ArrayList
        ' Matching tables are collected first and removed in a second loop, so the Tables
        ' collection is not changed while it is being enumerated.
        For Each _Table As Table In Me._TextControl.Tables
            Dim _Table_Start As New InputPosition(_Table.Cells.GetItem(1, 1).Start)
            If _Table_Start.TextPosition >= _StartPos And _Table_Start.TextPosition <= _EndPos Then
                _List.Add(_Table)
            End If
        Next
        For Each _Table As Table In _List
            Dim _Text As String = TableToString(_Table)
            ' Placing the cursor in the table's first cell makes Tables.Remove act on that table.
            Me._TextControl.InputPosition = New InputPosition(_Table.Cells.GetItem(1, 1).Start)
            Me._TextControl.Tables.Remove()
            Me._TextControl.Selection.Start = Me._TextControl.InputPosition.TextPosition
            Me._TextControl.Selection.Length = 0
            ' The text is written at the position where the table was.
            Me._TextControl.Selection.Text = _Text
        Next
    End Sub
#End Region


#Region "StylesSelection"

    ''' <summary>
    ''' Shows the style selection window in import mode, using the main control and the template
    ''' control, and applies each style the user ticked via SetStyleFormat.
    ''' </summary>
    Private Sub ImportStyles()
        Dim _Type As Integer = FormStylesSelection.WindowType.Import
        Dim _Form As New FormStylesSelection(_Type, Me._TextControl, Me.TextControlVorlage)
        If _Form.ShowDialog = DialogResult.OK Then
            Dim _ReturnList As List(Of FormStylesSelection.SelectedStyle) = _Form.GetSelectedStyles()
            For Each _Style As FormStylesSelection.SelectedStyle In _ReturnList
                If _Style.Checked Then
                    SetStyleFormat(_Style.Name, _Style.Type, False)
                End If
            Next
        End If
    End Sub

#End Region

End Class
