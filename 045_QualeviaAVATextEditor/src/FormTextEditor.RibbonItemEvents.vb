' Routes every event raised by the form's ribbon to the text control (_TextControl) or to the
' document object (_Document). Items that are not RibbonItem instances only return focus on their
' default action. All other events are dropped while _UpdateGUI is set. Click events are
' dispatched by item ID, SelectedIndexChanged events by the parent color picker's ID, and
' TextChanged events by the font combo box ID. Most branches end by giving keyboard focus back to
' the text control. Option Strict Off is what lets the late-bound it.Tag.StartsWith call and the
' numeric If condition on Selection.Length compile.
Option Strict Off
Option Explicit On

Imports Qualevia.CoreLib
Imports TXTextControl

Partial Friend Class FormTextEditor
	Inherits C1.Win.C1Ribbon.C1RibbonForm
    ''' <summary>
    ''' Allgmeiner Event das Buttons gedrckt wurden
    ''' </summary>
    ''' <param name="sender">Owner des Items</param>
    ''' <param name="e">Eigentliches Event</param>
    ''' <remarks></remarks>
    Private Sub HandleItemEvent(ByVal sender As System.Object, ByVal e As C1.Win.C1Ribbon.RibbonEventArgs) Handles C1Ribbon1.RibbonEvent
        ' Events from objects that are not RibbonItem have no ID to dispatch on. A default action
        ' on one of them only returns focus to the text control, and every other event from them
        ' is ignored.
        If TypeOf e.Item Is C1.Win.C1Ribbon.RibbonItem = False Then
            If e.EventType = C1.Win.C1Ribbon.RibbonEventType.DefaultAction Then
                _TextControl.Focus()
            End If
            Exit Sub
        End If
        ' While _UpdateGUI is True every ribbon event is ignored. This way, ribbon state changed
        ' during that time is not written back into the text control's format.
        If Not _UpdateGUI Then
            Dim it As C1.Win.C1Ribbon.RibbonItem

            'Mehr Tests immer voranstellen
            it = CType(e.Item, C1.Win.C1Ribbon.RibbonItem)
            ' Only Click, SelectedIndexChanged and TextChanged are handled. Other event types on
            ' RibbonItems fall through without effect.
            If e.EventType = C1.Win.C1Ribbon.RibbonEventType.Click Then
                Select Case it.ID
                    ' All four exit buttons close the form and leave the handler at once.
                    Case RibbonExit.Name, RibbonMenuExit.Name, RibbonExitBottom.Name, RibbonButtonBeenden.Name
                        Me.Close()
                        Exit Sub
                    Case RibbonButtonTakeExit.Name
                        ' The form closes only when Document.Save(True) returns False. When it
                        ' returns True, the form stays open.
                        If Not Document.Save(True) Then
                            Me.Close()
                        End If
                    ' File menu commands are delegated to the document object, with no focus
                    ' change afterwards.
                    Case RibbonMenuOpen.Name : _Document.OpenAs()
                    Case RibbonMenuSave.Name : _Document.Save(False)
                    Case RibbonMenuSaveAsFormat.Name : _Document.SaveAsFormat()
                    Case RibbonMenuSaveTexte.Name : _Document.SaveAsTexte()
                    'Bearbeiten
                    Case RibbonFind.Name
                        ' Focus is set on the text control before each editing command, so the
                        ' command works in the text control.
                        _TextControl.Focus()
                        _TextControl.Find()
                    Case RibbonReplace.Name
                        _TextControl.Focus()
                        _TextControl.Replace()
                    Case RibbonCut.Name
                        _TextControl.Focus()
                        _TextControl.Cut()
                    Case RibbonCopy.Name
                        _TextControl.Focus()
                        _TextControl.Copy()
                    Case RibbonPaste.Name, RibbonPasteNormal.Name
                        _TextControl.Focus()
                        _TextControl.Paste()
                    Case RibbonPasteAsText.Name
                        _TextControl.Focus()
                        _TextControl.Paste(ClipboardFormat.Text)

                        'Textstil
                    Case RibbonBold.Name : _TextControl.InputFormat.Bold = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    Case RibbonItalic.Name : _TextControl.InputFormat.Italic = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    Case RibbonUnderline.Name : _TextControl.InputFormat.Underline = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    Case RibbonStrikethrough.Name : _TextControl.InputFormat.Strikeout = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    ' Steps up to the next size in the GetFontSizes list. FontSize is in
                    ' twentieths of a point. For example, 220 becomes 11 points, the first listed
                    ' size above 11 is 12, and 240 is written back. When no listed size is larger,
                    ' the current size (rounded) is written back unchanged. Nothing happens when
                    ' FontSize has no value, for example when the selection mixes sizes.
                    Case RibbonIncreaseFontSize.Name
                        Dim ss As String()
                        ss = _TextControl.InputFormat.GetFontSizes
                        If _TextControl.InputFormat.FontSize.HasValue Then
                            Dim d As Double?
                            Dim y As Integer
                            d = CDbl(_TextControl.InputFormat.FontSize) / 20
                            ' CInt rounds half to even, so a size of 10.5 points gives y = 10
                            ' here.
                            y = CInt(d)
                            For Each n As String In ss
                                ' The first entry greater than y wins. With the list in ascending
                                ' order, this is the next larger size.
                                If CInt(n) > y Then
                                    y = CInt(n)
                                    Exit For
                                End If
                            Next
                            _TextControl.InputFormat.FontSize = y * 20
                            UpdateGUIFont()
                            _TextControl.Focus()
                        End If
                    ' Steps down to the last listed size below the current one. With sizes 8, 9,
                    ' 10, 11, 12, 14 and FontSize 240, y takes the values 8, 9, 10 and 11, and the
                    ' loop stops at 12, so 220 is written. If the first entry is already at or
                    ' above the current size, y keeps the rounded current size.
                    Case RibbonDecreaseFontSize.Name
                        Dim ss() As String
                        ss = _TextControl.InputFormat.GetFontSizes
                        If _TextControl.InputFormat.FontSize.HasValue Then
                            Dim d As Double?
                            Dim y As Integer
                            d = CDbl(_TextControl.InputFormat.FontSize) / 20
                            y = CInt(d)
                            For Each n As String In ss
                                ' The stop test compares against the live FontSize divided by 20,
                                ' not against y. The loop ends at the first entry at or above the
                                ' current size.
                                If CInt(n) >= CInt(_TextControl.InputFormat.FontSize / 20) Then
                                    Exit For
                                End If
                                y = CInt(n)
                                UpdateGUIFont()
                                _TextControl.Focus()
                            Next

                            _TextControl.InputFormat.FontSize = y * 20
                        End If
                    Case RibbonSubscript.Name : _TextControl.InputFormat.Subscript = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    Case RibbonSuperscript.Name : _TextControl.InputFormat.Superscript = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed : _TextControl.Focus()
                    ' A click on the color picker itself applies the picker's current Color. A
                    ' choice made from its dropdown is handled in the SelectedIndexChanged branch.
                    Case RibbonFontColor.Name : _TextControl.InputFormat.TextColor = CType(it, C1.Win.C1Ribbon.RibbonColorPicker).Color : _TextControl.Focus()
                    Case RibbonHighlightColor.Name : _TextControl.InputFormat.TextBackColor = CType(it, C1.Win.C1Ribbon.RibbonColorPicker).Color : _TextControl.Focus()

                    ' Clearing formatting assigns the first entry of StyleNames as the style name.
                    Case RibbonClearFormatting.Name
                        _TextControl.Focus()
                        _TextControl.InputFormat.StyleName = _TextControl.InputFormat.StyleNames(0)
                    Case RibbonClearFormattingTables.Name
                        _TextControl.Focus()
                        _TextControl.InputFormat.StyleName = _TextControl.InputFormat.StyleNames(0)
                        ' Under Option Strict Off a nonzero Length counts as True. Tables are
                        ' cleared only when text is selected, while the style reset above always
                        ' runs.
                        If _TextControl.Selection.Length Then
                            ClearTables()
                        End If
                        'GUI ist gleich
                    Case RibbonSenctenceCase.Name : _TextControl.Focus() : Capitalize(1) : _TextControl.Focus()
                    Case RibbonLowerCase.Name : _TextControl.Focus() : Capitalize(2) : _TextControl.Focus()
                    Case RibbonUpperCase.Name : _TextControl.Focus() : Capitalize(3) : _TextControl.Focus()
                    Case RibbonCapitalizeCase.Name : _TextControl.Focus() : Capitalize(4) : _TextControl.Focus()
                    Case RibbonToggleCase.Name : _TextControl.Focus() : Capitalize(5) : _TextControl.Focus()
                    ' Alignment buttons only ever set their flag to True. They never read a toggle
                    ' state, so pressing one again does not undo it.
                    Case RibbonAlignLeft.Name : _TextControl.InputFormat.LeftAligned = True
                    Case RibbonAlignCenter.Name : _TextControl.InputFormat.Centered = True
                    Case RibbonAlignRight.Name : _TextControl.InputFormat.RightAligned = True
                    Case RibbonAlignJustify.Name : _TextControl.InputFormat.Justified = True
                    ' List toggles write Pressed into the list flag and, unlike the style toggles,
                    ' leave focus where it is.
                    Case RibbonBullets.Name : _TextControl.InputFormat.BulletedList = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed
                    Case RibbonNumbering.Name : _TextControl.InputFormat.NumberedList = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed
                    Case RibbonOutlineNumbering.Name : _TextControl.InputFormat.StructuredList = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed

                    ' _TextControl  Funktion: vergrer den Einzug der ausgewhlten Zeile(n) um die in der Eigenschaft "DefaultTabSize" angegebene Breite.
                    Case RibbonIncreaseIndent.Name : _TextControl.Selection.IncreaseIndent()
                    Case RibbonDecreaseIndent.Name : _TextControl.Selection.DecreaseIndent()
                    ' The Pressed state switches the display of control characters in the text
                    ' control.
                    Case RibbonControlCharacters.Name : _TextControl.ControlChars = CType(it, C1.Win.C1Ribbon.RibbonToggleButton).Pressed
                    Case RibbonTabPositions.Name : _TextControl.TabDialog()
                    Case RibbonUndo.Name : _TextControl.Undo()
                    Case RibbonRedo.Name : _TextControl.Redo()
                    Case RibbonSelectAll.Name : _TextControl.SelectAll() : _TextControl.Focus()
                    Case RibbonZeilenendeDelete.Name : RemoveZeilenEnde() : _TextControl.Focus()
                        'Abstandshalter
                    Case RibbonLinespacing100.Name : _TextControl.InputFormat.LineSpacing = 100
                    Case RibbonLinespacing115.Name : _TextControl.InputFormat.LineSpacing = 115
                    Case RibbonLinespacing150.Name : _TextControl.InputFormat.LineSpacing = 150
                    Case RibbonLinespacing200.Name : _TextControl.InputFormat.LineSpacing = 200
                    Case RibbonLinespacing250.Name : _TextControl.InputFormat.LineSpacing = 250
                    Case RibbonLinespacing300.Name : _TextControl.InputFormat.LineSpacing = 300
                        'Formatvorlagen
                    Case RibbonChangeStyles.Name, RibbonGalleryChangeStyles.Name : _TextControl.FormattingStylesDialog() : _TextControl.Focus()

                    Case RibbonNextInputField.Name
                        _Document.TextFelder.PositionNextTextFeld()
                    Case RibbonSetSymbol.Name, RibbonSetSymbolGallery.Name
                        SetSymbol()
                        _TextControl.Focus()
                    ' Gallery symbol items carry a ClassSymbol in Tag, whose font name and
                    ' character are passed to SetSymbol. Without such a Tag only the focus
                    ' changes.
                    Case RibbonGalleryItem1.Name,
                        RibbonGalleryItem2.Name,
                        RibbonGalleryItem3.Name,
                        RibbonGalleryItem4.Name,
                        RibbonGalleryItem5.Name,
                        RibbonGalleryItem6.Name,
                        RibbonGalleryItem7.Name,
                        RibbonGalleryItem8.Name
                        If it.Tag IsNot Nothing AndAlso TypeOf it.Tag Is ClassSymbol Then SetSymbol(CType(it.Tag, ClassSymbol).FontName, CType(it.Tag, ClassSymbol).Character)
                        _TextControl.Focus()

                    Case RibbonSymbol.Name : InsertSymbol()
                    Case RibbonImage.Name : InsertImageWithDialog()

                    ' The header or footer is opened for editing first, and then
                    ' InsertHeaderFooter runs with False for the header and True for the footer.
                    Case RibbonFormularKopf.Name : EditHF(HeaderFooterType.Header) : ClassHeaderFooterImage.InsertHeaderFooter(Me, False)
                    Case RibbonFormularFuss.Name : EditHF(HeaderFooterType.Footer) : ClassHeaderFooterImage.InsertHeaderFooter(Me, True)
                    Case RibbonInsertPage.Name : InsertPage()
                    Case RibbonInsertPageBreak.Name : InsertBreak(BreakType.Page)
                    Case RibbonTable.Name : InsertTable()

                    Case RibbonInsertDatenFeld.Name : InsertDatenFeld()
                    Case RibbonInsertFeld.Name : InsertFeld()
                    Case RibbonInsertBieterFeld.Name : InsertBieterFeld()
                    Case RibbonDatum.Name : InsertDatum()
                    Case RibbonInsertDatum.Name : InsertDatumFeld()
                    Case RibbonTextBausteine.Name : InsertTextBaustein()
                    ' _LastAddressCall is set before StartAdressen runs. It is Insert here and
                    ' Selection for RibbonStartAdress, so the mode is in place when that method
                    ' starts.
                    Case RibbonAddress.Name : _LastAddressCall = AddressCallType.Insert : StartAdressen()
                    Case RibbonInsertAdresse.Name : InsertAdresseFields()

                    Case RibbonSerienbriefVorschau.Name : CheckPreview()
                    ' Each record navigation button moves the field data to another record. It
                    ' then redraws the field contents using the preview toggle's Pressed state and
                    ' refreshes the mail-merge controls.
                    Case RibbonFirstDS.Name : _Document.TextFelder.SetFirst() : _Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True) : UpdateGUISerienbrief() : _TextControl.Focus()
                    Case RibbonPreviousDS.Name : _Document.TextFelder.SetPrevious() : _Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True) : UpdateGUISerienbrief() : _TextControl.Focus()
                    Case RibbonNextDS.Name : _Document.TextFelder.SetNext() : _Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True) : UpdateGUISerienbrief() : _TextControl.Focus()
                    Case RibbonLastDS.Name : _Document.TextFelder.SetLast() : _Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True) : UpdateGUISerienbrief() : _TextControl.Focus()
                    Case RibbonStartAdress.Name : _LastAddressCall = AddressCallType.Selection : StartAdressen()

                    ' Both print entries for the filled letter pass False, and only the Force
                    ' entry passes True.
                    Case RibbonPrintSerienbrief.Name, RibbonPrintMenuFilled.Name : PrintSerienBrief(False)
                    Case RibbonPrintMenuFilledForce.Name : PrintSerienBrief(True)
                    Case RibbonPrintMenuScratch.Name : PrintEntwurf()

                    Case RibbonVerweise.Name
                        ' FillFlex loads the dialog from the document's text fields. On OK the
                        ' reference IDs are stored as a string in DocumentInfo and the document is
                        ' marked dirty. InitVerweise runs after Cancel as well.
                        Dim frmV As New FormVerweise
                        frmV.FillFlex(_Document.TextFelder)
                        If frmV.ShowDialog = Windows.Forms.DialogResult.OK Then
                            _Document.DocumentInfo.VerweisIds = _Document.TextFelder.Verweise.GetVerweisString
                            _Document.SetDocumentDirty(True)
                        End If
                        _Document.TextFelder.InitVerweise()
                        _TextControl.Focus()

                    Case RibbonPageSettings.Name
                        ' The document is marked dirty only when the section format dialog for
                        ' index 0 returns OK.
                        If _TextControl.SectionFormatDialog(0) = Windows.Forms.DialogResult.OK Then
                            _Document.DocumentDirty = True
                        End If

                    Case RibbonHeader.Name : EditHF(HeaderFooterType.Header)
                    Case RibbonFooter.Name : EditHF(HeaderFooterType.Footer)

                    Case RibbonSpelling.Name : HandleDictionary() : _TextControl.Focus()
                    ' The single-line If covers only the dirty flag. The Focus call on the next
                    ' line runs whatever the dialog returns.
                    Case RibbonLanguage.Name : If _TextControl.LanguageDialog = Windows.Forms.DialogResult.OK Then _Document.DocumentDirty = True
                        _TextControl.Focus()

                    ' UpdateGUI runs after the view mode changes, so the ribbon shows the new
                    ' mode.
                    Case RibbonToggleDraftView.Name : _TextControl.ViewMode = ViewMode.DraftView : UpdateGUI() : _TextControl.Focus()
                    Case RibbonTogglePageView.Name : _TextControl.ViewMode = ViewMode.PageView : UpdateGUI() : _TextControl.Focus()
                    ' Each zoom button writes the number in its name as ZoomFactor.
                    Case RibbonZoom25.Name : _TextControl.ZoomFactor = 25 : _TextControl.Focus()
                    Case RibbonZoom50.Name : _TextControl.ZoomFactor = 50 : _TextControl.Focus()
                    Case RibbonZoom75.Name : _TextControl.ZoomFactor = 75 : _TextControl.Focus()
                    Case RibbonZoom100.Name : _TextControl.ZoomFactor = 100 : _TextControl.Focus()
                    Case RibbonZoom150.Name : _TextControl.ZoomFactor = 150 : _TextControl.Focus()
                    Case RibbonZoom200.Name : _TextControl.ZoomFactor = 200 : _TextControl.Focus()
                    Case RibbonZoom400.Name : _TextControl.ZoomFactor = 400 : _TextControl.Focus()

                    Case RibbonSettings.Name : ShowSettings() : _TextControl.Focus()
                    Case RibbonSettingsSet.Name : SaveSettings() : _TextControl.Focus()

                    Case RibbonButtonImportStyles.Name : ImportStyles()
                    Case RibbonButtonExportStyles.Name : ExportStyles()

                    Case RibbonButtonHelpContents.Name : ShowHelp()

                    Case Else
                        ' Style buttons without a fixed case carry the style index in their ID.
                        ' For example, "RibbonStyle_3" selects StyleNames(3). A suffix that is not
                        ' a number, or an index outside the list, raises an exception that the
                        ' empty Catch discards, so only the focus change remains.
                        If it.ID.StartsWith("RibbonStyle_") Then
                            Try
                                _TextControl.Focus()
                                _TextControl.InputFormat.StyleName = _TextControl.InputFormat.StyleNames(CInt(it.ID.Replace("RibbonStyle_", "")))
                            Catch : End Try
                        End If
                        ' This test runs independently of the ID test above. Under Option Strict
                        ' Off, StartsWith is called late-bound on Tag. A Tag of
                        ' "RibbonGalleryStyle_2" passes the item's Name, index 2 and True to
                        ' SetStyleFormat, and any failure is discarded.
                        If TypeOf it.Tag Is String AndAlso it.Tag.StartsWith("RibbonGalleryStyle_") Then
                            Try
                                _TextControl.Focus()
                                SetStyleFormat(it.Name, CInt(it.Tag.Replace("RibbonGalleryStyle_", "")), True)
                            Catch ex As Exception

                            End Try
                        End If
                End Select
            ElseIf e.EventType = C1.Win.C1Ribbon.RibbonEventType.SelectedIndexChanged Then
                ' For SelectedIndexChanged, the event item is an entry inside a color picker. The
                ' parent's ID chooses the target, and the parent's Color is applied without
                ' changing focus.
                Select Case it.Parent.ID
                    Case RibbonFontColor.Name
                        _TextControl.InputFormat.TextColor = CType(it.Parent, C1.Win.C1Ribbon.RibbonColorPicker).Color
                    Case RibbonHighlightColor.Name
                        _TextControl.InputFormat.TextBackColor = CType(it.Parent, C1.Win.C1Ribbon.RibbonColorPicker).Color
                End Select
            ElseIf e.EventType = C1.Win.C1Ribbon.RibbonEventType.TextChanged Then
                Select Case it.ID
                    ' The font combo box text is assigned as the font family name exactly as typed
                    ' or selected.
                    Case RibbonFontFace.Name : _TextControl.InputFormat.FontFamily = CType(it, C1.Win.C1Ribbon.RibbonComboBox).Text : _TextControl.Focus()
                    ' The combo box text is taken as points and stored as twentieths of a point;
                    ' for example, "10.5" becomes 210. CDbl parses it with the current culture. A
                    ' cleared box or text that is no number changes nothing and keeps the focus.
                    Case RibbonFontSize.Name : If IsNumeric(CType(it, C1.Win.C1Ribbon.RibbonComboBox).Text) Then _TextControl.InputFormat.FontSize = 20 * CDbl(CType(it, C1.Win.C1Ribbon.RibbonComboBox).Text) : _TextControl.Focus()
                End Select
            End If
        End If
    End Sub

End Class
