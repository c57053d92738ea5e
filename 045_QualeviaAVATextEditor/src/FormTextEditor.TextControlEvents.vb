' Connects a TX Text Control editor to a C1 ribbon form. It fills a style gallery from the
' paragraph and inline styles of both the document control and the template control, and mirrors
' the current input format (font, alignment, lists, style name) onto ribbon toggle buttons. It
' also routes keyboard, mouse, drag-and-drop and object events. Content-changing events mark
' _Document dirty and call UpdateGUIState, while field events keep _Document.TextFelder in step
' with the control's TextFields. Key handlers enforce the text-field-only run mode and make Delete
' and Backspace drop whole non-editable fields. _ActiveHeader, set while a header or footer is
' active, decides which Selection GetTextControlCurrentSelection returns.
Imports System.Diagnostics.CodeAnalysis
Imports System
Imports System.Resources
Imports System.Drawing.Printing
Imports System.Drawing
Imports TXTextControl.DocumentServer
Imports TXTextControl.DocumentServer.Fields.Layout
Imports TXTextControl
Imports TXTextControl.SpellChecking
Imports TXTextControl.DataVisualization

Imports bp = bpBase.BpBaseDLL
Imports System.Linq

Partial Friend Class FormTextEditor
	Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Style Gallery"

	''' <summary>
	''' Rebuilds the gallery in four passes: document paragraph styles, document inline styles,
	''' template paragraph styles, then template inline styles. Each pass hands CreateStyleItem its
	''' own number from 1 to 4. Every pass has its own empty Catch, so a failure keeps the items
	''' already added and moves on to the next pass. A name defined in both document and template
	''' shows up twice.
	''' </summary>
	Private Sub PaintStylesGallery()
		' Clearing first keeps repeated calls from piling up duplicate items.
		Me.RibbonGalleryStyles.Items.Clear()

		' --- alle Style aus Datei - Paragraphenstyle ---
		Try
			Dim FormattingStyleEnumerator As TXTextControl.FormattingStyleCollection.FormattingStyleEnumerator = Me._TextControl.ParagraphStyles.GetEnumerator()
			Do While FormattingStyleEnumerator.MoveNext()

				Dim oStyle As FormattingStyle = CType(FormattingStyleEnumerator.Current, FormattingStyle)
				Me.RibbonGalleryStyles.Items.Add(CreateStyleItem(oStyle, 1))
			Loop
		Catch
		End Try

		' --- alle Style aus Datei - Zeitchenstyle ---
		Try
			Dim FormattingStyleEnumerator As TXTextControl.FormattingStyleCollection.FormattingStyleEnumerator = Me._TextControl.InlineStyles.GetEnumerator()
			Do While FormattingStyleEnumerator.MoveNext()

				Dim oStyle As FormattingStyle = CType(FormattingStyleEnumerator.Current, FormattingStyle)
				Me.RibbonGalleryStyles.Items.Add(CreateStyleItem(oStyle, 2))
			Loop
		Catch
		End Try

		' --- alle Style aus Vorlage ---
		Try
			Dim FormattingStyleEnumerator As TXTextControl.FormattingStyleCollection.FormattingStyleEnumerator = Me.TextControlVorlage.ParagraphStyles.GetEnumerator()
			Do While FormattingStyleEnumerator.MoveNext()

				Dim oStyle As FormattingStyle = CType(FormattingStyleEnumerator.Current, FormattingStyle)
				Me.RibbonGalleryStyles.Items.Add(CreateStyleItem(oStyle, 3))
			Loop
		Catch
		End Try

		' Fourth pass: the template control's inline styles, numbered 4.
		Try
			Dim FormattingStyleEnumerator As TXTextControl.FormattingStyleCollection.FormattingStyleEnumerator = Me.TextControlVorlage.InlineStyles.GetEnumerator()
			Do While FormattingStyleEnumerator.MoveNext()

				Dim oStyle As FormattingStyle = CType(FormattingStyleEnumerator.Current, FormattingStyle)
				Me.RibbonGalleryStyles.Items.Add(CreateStyleItem(oStyle, 4))
			Loop
		Catch
		End Try

	End Sub

#End Region

	''' <summary>
	''' A style-name change refreshes both the toggle-button row and the gallery selection, so the
	''' two always reflect the same InputFormat.StyleName.
	''' </summary>
	Private Sub InputFormat_StyleNameChanged(sender As Object, e As EventArgs)
		SelectCurrentStyleItem()
		SelectCurrentGalleryStyleItem()
	End Sub

	Friend Sub SelectCurrentGalleryStyleItem()
		' The lookup is by the style name string; when no gallery item matches, SelectedIndex
		' keeps whatever it held before.
		If Me.RibbonGalleryStyles.Items.Contains(Me._TextControl.InputFormat.StyleName) Then
			Me.RibbonGalleryStyles.SelectedIndex = Me.RibbonGalleryStyles.Items.IndexOf(Me._TextControl.InputFormat.StyleName)
		End If
	End Sub

	''' <summary>
	''' First releases every toggle button, then presses the one whose position in
	''' RibbonStyles.Items equals the current name's index in InputFormat.StyleNames. The two lists
	''' are therefore matched purely by order.
	''' </summary>
	Friend Sub SelectCurrentStyleItem()
		Dim RibbonItem As C1.Win.C1Ribbon.RibbonItem
		For Each RibbonItem In Me.RibbonStyles.Items
			If TypeOf (RibbonItem) Is C1.Win.C1Ribbon.RibbonToggleButton Then
				CType(RibbonItem, C1.Win.C1Ribbon.RibbonToggleButton).Pressed = False
			End If
		Next RibbonItem

		Try
			' With no style names there is nothing to press, and every button stays released from
			' the loop above.
			If Me._TextControl.InputFormat.StyleNames.Count > 0 Then
				Dim formattingStyleNames As New List(Of String)(Me._TextControl.InputFormat.StyleNames)
				' If the name is absent, FindIndex returns -1, and converting that to UInteger
				' throws an OverflowException. The empty Catch then leaves all buttons released,
				' which is the same result as an index beyond RibbonStyles.Items.
				Dim indexStyleName As UInteger = formattingStyleNames.FindIndex(Function(str) str = Me._TextControl.InputFormat.StyleName)
				If TypeOf (Me.RibbonStyles.Items(CInt(indexStyleName))) Is C1.Win.C1Ribbon.RibbonToggleButton Then
					CType(Me.RibbonStyles.Items(CInt(indexStyleName)), C1.Win.C1Ribbon.RibbonToggleButton).Pressed = True
				End If
			End If

		Catch
		End Try

	End Sub

#Region "Public Methods 0"

	''' <summary>
	''' Sets the preview toggle and immediately recomputes the record navigation buttons, so the two
	''' can't get out of step.
	''' </summary>
	Protected Sub SetSerienbriefState(ByVal State As Boolean)
		Me.RibbonSerienbriefVorschau.Pressed = State
		UpdateGUISerienbrief()
	End Sub

	''' <summary>
	''' With preview off, all four navigation buttons are disabled. With it on, TextFelder decides
	''' each one separately, so for example on the first record only Next and Last might be enabled.
	''' </summary>
	Protected Sub UpdateGUISerienbrief()
		If Me.RibbonSerienbriefVorschau.Pressed = False Then
			Me.RibbonFirstDS.Enabled = False
			Me.RibbonPreviousDS.Enabled = False
			Me.RibbonNextDS.Enabled = False
			Me.RibbonLastDS.Enabled = False
		Else
			Me.RibbonFirstDS.Enabled = Me._Document.TextFelder.IsFirstAllowed()
			Me.RibbonPreviousDS.Enabled = Me._Document.TextFelder.IsPrevAllowed()
			Me.RibbonNextDS.Enabled = Me._Document.TextFelder.IsNextAllowed()
			Me.RibbonLastDS.Enabled = Me._Document.TextFelder.IsLastAllowed()
		End If
	End Sub
#End Region

#Region "Public Methods Enable Disable GUI Controls"

	''' <summary>
	''' Presses each alignment and list button only when the matching InputFormat value equals True;
	''' any other value releases it.
	''' </summary>
	Protected Sub UpdateGUIParagraph()
		Me.RibbonAlignLeft.Pressed = Me._TextControl.InputFormat.LeftAligned.Equals(True)
		Me.RibbonAlignRight.Pressed = Me._TextControl.InputFormat.RightAligned.Equals(True)
		Me.RibbonAlignCenter.Pressed = Me._TextControl.InputFormat.Centered.Equals(True)
		Me.RibbonAlignJustify.Pressed = Me._TextControl.InputFormat.Justified.Equals(True)

		Me.RibbonAlignLeft.Pressed = Me._TextControl.InputFormat.LeftAligned.Equals(True)

		Me.RibbonAlignLeft.Pressed = Me._TextControl.InputFormat.LeftAligned.Equals(True)
		Me.RibbonNumbering.Pressed = Me._TextControl.InputFormat.NumberedList.Equals(True)
		Me.RibbonOutlineNumbering.Pressed = Me._TextControl.InputFormat.StructuredList.Equals(True)
		Me.RibbonBullets.Pressed = Me._TextControl.InputFormat.BulletedList.Equals(True)
	End Sub

	Public Sub UpdateGUIFont()
		' IIf evaluates both branches before choosing, and maps a Nothing value to an unpressed
		' button; the same pattern repeats for each font toggle below.
		Me.RibbonBold.Pressed = CBool(IIf(Me._TextControl.InputFormat.Bold Is Nothing, False, Me._TextControl.InputFormat.Bold))
		Me.RibbonItalic.Pressed = CBool(IIf(Me._TextControl.InputFormat.Italic Is Nothing, False, Me._TextControl.InputFormat.Italic))
		Me.RibbonStrikethrough.Pressed = CBool(IIf(Me._TextControl.InputFormat.Strikeout Is Nothing, False, Me._TextControl.InputFormat.Strikeout))
		Me.RibbonSubscript.Pressed = CBool(IIf(Me._TextControl.InputFormat.Subscript Is Nothing, False, Me._TextControl.InputFormat.Subscript))
		Me.RibbonSuperscript.Pressed = CBool(IIf(Me._TextControl.InputFormat.Superscript Is Nothing, False, Me._TextControl.InputFormat.Superscript))
		Me.RibbonUnderline.Pressed = CBool(IIf(Me._TextControl.InputFormat.Underline Is Nothing, False, Me._TextControl.InputFormat.Underline))

		If Me._TextControl.InputFormat.FontFamily IsNot Nothing Then
			Me.RibbonFontFace.Text = Me._TextControl.InputFormat.FontFamily
		Else
			' A missing font family blanks the combo text instead of keeping the previous face.
			Me.RibbonFontFace.Text = ""
		End If

		If Me._TextControl.InputFormat.FontSize IsNot Nothing Then
			' FontSize is in twips, twentieths of a point, so 240 shows as "12". CInt rounds half
			' to even, so 230 (11.5) also shows "12".
			Me.RibbonFontSize.Text = CInt(Me._TextControl.InputFormat.FontSize / 20).ToString()
		Else
			Me.RibbonFontSize.Text = ""
		End If
	End Sub

#End Region


#Region "Public Methods Misc"

	Public Sub UpdateContextualTableTabGroup()
	End Sub


	Public Sub GetSelectedObject()
	End Sub


	Public Sub UpdateContextualTabs()
	End Sub

	''' <summary>
	''' Only enables the save item; nothing in this code disables it again.
	''' </summary>
	Public Sub UpdateSaveStatus()
		Me.RibbonMenuSave.Enabled = True
	End Sub

	Public Sub ShowChartContextMenu()
	End Sub

	Public Sub UpdateContextualObjectTabGroup()
	End Sub

	Public Sub ShowImageContextMenu()
	End Sub


	Public Sub ShowTextFrameContextMenu()
	End Sub

	Public Sub SetDefaultFieldProperties()
	End Sub

	''' <summary>
	''' Sets _UpdateGUI to True only for the duration of the ribbon refresh, then clears it.
	''' </summary>
	Public Sub FontPropertyChanged()
		Me._UpdateGUI = True
		UpdateGUIFont()
		Me._UpdateGUI = False
	End Sub

	Public Sub ParagraphPropertyChanged()
		Me._UpdateGUI = True
		UpdateGUIParagraph()
		Me._UpdateGUI = False
	End Sub

#End Region

#Region "TextControl EventHandler"

	''' <summary>
	''' Attaches the InputFormat and GotFocus handlers, which are wired nowhere else here. VB
	''' relaxed delegate conversion lets the parameterless FontPropertyChanged and
	''' ParagraphPropertyChanged handle these EventHandler events. Calling this twice adds every
	''' handler a second time.
	''' </summary>
	Private Sub AttachTextControlEvents()
		AddHandler Me._TextControl.InputFormat.BoldChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.FontFamilyChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.FontSizeChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.ItalicChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.StrikeoutChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.SubscriptChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.SuperscriptChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.TextBackColorChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.TextColorChanged, AddressOf FontPropertyChanged
		AddHandler Me._TextControl.InputFormat.UnderlineChanged, AddressOf FontPropertyChanged


		' Paragraph-level changes refresh only the alignment and list buttons, not the font
		' controls.
		AddHandler Me._TextControl.InputFormat.JustifiedChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.LeftAlignedChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.LeftFrameLineChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.LineSpacingChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.NumberedListChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.NumberedListFormatChanged, AddressOf ParagraphPropertyChanged
		AddHandler Me._TextControl.InputFormat.RightAlignedChanged, AddressOf ParagraphPropertyChanged

		' Style changes go to a separate handler that syncs both style selectors.
		AddHandler Me._TextControl.InputFormat.StyleNameChanged, AddressOf InputFormat_StyleNameChanged

		' Refreshing on focus catches format changes made while the editor didn't have focus.
		AddHandler Me._TextControl.GotFocus, AddressOf Me.TextControl_GotFocus


	End Sub

	Private Sub TextControl_GotFocus(sender As Object, e As EventArgs)
		UpdateGUIState()
	End Sub

	''' <summary>
	''' Any content change marks the document dirty before the GUI refresh, so the refresh sees the
	''' new dirty state.
	''' </summary>
	Private Sub TextControl_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextControl.Changed
		Me._Document.SetDocumentDirty(True)
		UpdateGUIState()
	End Sub


	''' <summary>
	''' UpdateGUIState runs before _ActiveHeader is set. During that refresh,
	''' GetTextControlCurrentSelection still returns the main text selection.
	''' </summary>
	Private Sub TextControl_HeaderFooterActivated(sender As Object, e As HeaderFooterEventArgs) Handles _TextControl.HeaderFooterActivated
		UpdateGUIState()
		Me._ActiveHeader = e.HeaderFooter
	End Sub

	''' <summary>
	''' The refresh runs while _ActiveHeader still points at the header being left. It is cleared
	''' only afterwards.
	''' </summary>
	Private Sub TextControl_HeaderFooterDeactivated(sender As Object, e As HeaderFooterEventArgs) Handles _TextControl.HeaderFooterDeactivated
		UpdateGUIState()
		Me._ActiveHeader = Nothing
	End Sub

	Private Sub TextControl_InputPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextControl.InputPositionChanged
		UpdateContextualTableTabGroup()
		UpdateGUIState()
	End Sub

	Private Sub TextControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextControl.Click
		GetSelectedObject()
		UpdateContextualTabs()
	End Sub


	''' <summary>
	''' Each shortcut fires only with its exact modifier set. For example, Ctrl+Shift+S does not
	''' save, and Insert toggles overwrite mode only with no modifiers.
	''' </summary>
	Private Sub TextControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _TextControl.KeyDown

		Select Case e.KeyCode
			Case Keys.Insert
				If (e.Control = False) AndAlso (e.Alt = False) AndAlso (e.Shift = False) Then
					' toggle insert-mode
					Me._TextControl.InsertionMode = If(Me._TextControl.InsertionMode = InsertionMode.Overwrite, InsertionMode.Insert, InsertionMode.Overwrite)
				End If

			Case Keys.A
				If (e.Control = True) AndAlso (e.Alt = False) AndAlso (e.Shift = False) Then
					' Select All
					Me._TextControl.SelectAll()
				End If

			Case Keys.S
				If (e.Control = True) AndAlso (e.Alt = False) AndAlso (e.Shift = False) Then
					' Save
					Try
						' A save failure is reported in a message box and the key handling
						' continues.
						Me._Document.Save(False)

					Catch ex As Exception
						MessageBox.Show(ex.Message, "Error saving document", MessageBoxButtons.OK, MessageBoxIcon.Error)
					End Try

				End If

			Case Keys.O
				If (e.Control = True) AndAlso (e.Alt = False) AndAlso (e.Shift = False) Then
					' Open
					If Me._Document.DocumentDirty = True Then
						Return
					End If

					' An empty path is passed to Open, along with False.
					Me._Document.Open("", False)
				End If

		End Select

		' In text-field-only mode, Backspace and Delete are always suppressed. Inside a field,
		' every other key passes through. Outside a field, only the arrow keys and Return pass and
		' everything else is marked handled. The shortcuts above have already run by this point,
		' so Ctrl+A outside a field still selects all.
		If Me._Document.Runmode.IsTextfeldOnly Then
			If e.KeyCode = Keys.Back Then
				e.SuppressKeyPress = True
				Return
			End If
			If e.KeyCode = Keys.Delete Then
				e.SuppressKeyPress = True
				Return
			End If
			' GetItem without arguments returns the field at the current input position, or
			' Nothing when the caret is outside any field.
			If Not IsNothing(Me._TextControl.TextFields.GetItem()) Then
				e.Handled = False
				Return
			End If
			If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Return Then
				e.Handled = False
				Return
			Else
				e.Handled = True
				Return
			End If
		End If

		' In normal mode, Delete with no selection removes a non-editable field under the caret,
		' and a selection is first widened to whole fields at both ends. The key is not
		' suppressed, so the control still performs its own delete afterwards.
		If e.KeyCode = Keys.Delete Then

			If Me._TextControl.Selection.Length = 0 Then
				Me.RemoveFieldIfCursorIsNear(Me._TextControl.Selection.Start)

			ElseIf Me._TextControl.Selection.Length > 0 Then
				Me.ExpandSelectionToCompleteTextField()

			End If
		End If
	End Sub

	''' <summary>
	''' Stores the chart at the input position in _ObjSel; ChartDeleted clears it again.
	''' </summary>
	Private Sub TextControl_ChartClicked(ByVal sender As Object, ByVal e As ChartEventArgs) Handles _TextControl.ChartClicked
		Dim objChart As ChartFrame
		objChart = Me._TextControl.Charts.GetItem()
		Me._ObjSel = objChart
		UpdateContextualTabs()
	End Sub

	Private Sub TextControl_ImageClicked(ByVal sender As Object, ByVal e As ImageEventArgs) Handles _TextControl.ImageClicked
		GetSelectedObject()
		UpdateContextualTabs()
	End Sub


	Private Sub TextControl_ImageDeleted(ByVal sender As Object, ByVal e As ImageEventArgs) Handles _TextControl.ImageDeleted
		GetSelectedObject()
		UpdateContextualTabs()
	End Sub


	Private Sub TextControl_TextFrameClicked(ByVal sender As Object, ByVal e As TextFrameEventArgs) Handles _TextControl.TextFrameClicked
		GetSelectedObject()
		UpdateContextualTabs()
	End Sub

	Private Sub TextControl_TextFrameDeleted(ByVal sender As Object, ByVal e As TextFrameEventArgs) Handles _TextControl.TextFrameDeleted
		GetSelectedObject()
		UpdateContextualTabs()
	End Sub

	Private Sub TextControl_ChartRightClicked(ByVal sender As Object, ByVal e As ChartEventArgs) Handles _TextControl.ChartRightClicked
		ShowChartContextMenu()
	End Sub

	Private Sub TextControl_TextFrameRightClicked(ByVal sender As Object, ByVal e As TextFrameEventArgs) Handles _TextControl.TextFrameRightClicked
		ShowTextFrameContextMenu()
	End Sub

	Private Sub TextControl_TextFrameDeactivated(ByVal sender As Object, ByVal e As TextFrameEventArgs) Handles _TextControl.TextFrameDeactivated
		GetSelectedObject()
		UpdateContextualObjectTabGroup()
	End Sub

	Private Sub TextControl_ImageRightClicked(ByVal sender As Object, ByVal e As ImageEventArgs) Handles _TextControl.ImageRightClicked
		ShowImageContextMenu()
	End Sub

	''' <summary>
	''' The link target is cast to TextField; a target of any other type makes CType throw an
	''' InvalidCastException.
	''' </summary>
	Private Sub TextControl_DocumentLinkClicked(ByVal sender As Object, ByVal e As DocumentLinkEventArgs) Handles _TextControl.DocumentLinkClicked
		CType(e.DocumentLink.DocumentTarget, TextField).ScrollTo()
	End Sub

	Private Sub TextControl_HypertextLinkClicked(ByVal sender As Object, ByVal e As HypertextLinkEventArgs) Handles _TextControl.HypertextLinkClicked
	End Sub

	Private Sub TextControl_ChartDeleted(ByVal sender As Object, ByVal e As ChartEventArgs) Handles _TextControl.ChartDeleted
		Me._ObjSel = Nothing
		UpdateContextualTabs()
	End Sub

	''' <summary>
	''' Double-clicking the vertical ruler opens the control's tab-stop dialog.
	''' </summary>
	Private Sub RulerBarVert_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rulerBarVert.DoubleClick
		Me._TextControl.TabDialog()
	End Sub

	''' <summary>
	''' CanDrop reflects the file check done in DragEnter. With unsaved changes, Yes saves and then
	''' opens, No opens without saving, and Cancel aborts the drop.
	''' </summary>
	Private Sub TextControl_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles _TextControl.DragDrop

		If Me._Document.FileDragDropHandler.CanDrop = False Then
			Return
		End If

		If Me._Document.DocumentDirty Then

			Dim result As DialogResult = MessageBox.Show("Save changes to " & Convert.ToString(Me._Document.DocumentInfo.FileName) & "?", "Question", MessageBoxButtons.YesNoCancel)

			If (result = DialogResult.Yes) Then
				Me._Document.Save(False)

			ElseIf (result = DialogResult.Cancel) Then
				Return

			End If
		End If

		' Only the first dropped file is opened; any others are ignored.
		Dim droppedFiles As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), [String]())
		Me._Document.Open(droppedFiles(0), False)

	End Sub

	Private Sub TextControl_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles _TextControl.DragEnter
		' Resetting before the check keeps the result of an earlier drag from carrying over to
		' this one.
		Me._Document.FileDragDropHandler.Reset()
		Me._Document.FileDragDropHandler.CheckDraggedFiles(DirectCast(e.Data.GetData(DataFormats.FileDrop), [String]()))
	End Sub


	Private Sub TextControl_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles _TextControl.DragOver
		' The effect is set only for droppable content; otherwise it is left as the event supplied
		' it.
		If Me._Document.FileDragDropHandler.CanDrop = True Then
			e.Effect = Me._Document.FileDragDropHandler.GetDragDropEffect(e.AllowedEffect)
		End If
	End Sub


	''' <summary>
	''' Registers the entered field with TextFelder. If the field is an application field or not
	''' editable and the collapsed caret sits at its last position, the caret is pushed out. For
	''' example, a field with Start 5 and Length 3 matches a caret at 7. Fields with
	''' DoubledInputPosition get an explicit outside-field InputPosition, and all others move one
	''' step right to 8.
	''' </summary>
	Private Sub _TextControl_TextFieldEntered(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldEntered
		Me._Document.TextFelder.HandleTextFeld(e.TextField, True)
		If (TypeOf e.TextField Is ApplicationField Or Not e.TextField.Editable) AndAlso (e.TextField.Start + e.TextField.Length - 1 = Me._TextControl.Selection.Start And Me._TextControl.Selection.Length = 0) Then
			If e.TextField.DoubledInputPosition Then
				Me._TextControl.InputPosition = New InputPosition(Me._TextControl.Selection.Start, TextFieldPosition.OutsideTextField)
			Else
				Me._TextControl.Selection.Start += 1
			End If
		End If
	End Sub

	''' <summary>
	''' Leaving a field reports it to TextFelder with False, the counterpart of the True passed on
	''' entry.
	''' </summary>
	Private Sub _TextControl_TextFieldLeft(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldLeft
		Me._Document.TextFelder.HandleTextFeld(e.TextField, False)
	End Sub


	''' <summary>
	''' Scans TextFields for the first field where Start &lt;= TextPosition &lt; Start + Length.
	''' Only a field that TextFelder reports as not editable is removed, and only one field per
	''' call. The code treats field positions as one higher than selection positions. For example, a
	''' field with Start 5 and Length 3 covers positions 5 to 7, and the selection becomes Start 4,
	''' Length 3. The background is made transparent before the field is removed from the control
	''' and from TextFelder.
	''' </summary>
	Private Sub RemoveFieldIfCursorIsNear(TextPosition As Integer)
		Dim objEnumerator As TextFieldCollectionBase.TextFieldEnumerator = Me._TextControl.TextFields.GetEnumerator()

		Do While objEnumerator.MoveNext()
			Dim oField As TextField = CType(objEnumerator.Current, TextField)
			If oField.Start <= TextPosition And oField.Start + oField.Length > TextPosition Then
				If Me._Document.TextFelder.IsFieldEditable(oField) = False Then

					Me._TextControl.Selection.Start = oField.Start - 1
					Me._TextControl.Selection.Length = oField.Length
					Me._TextControl.Selection.TextBackColor = Color.Transparent

					' The ID is read before Remove so TextFelder can still be told which entry to
					' drop.
					Dim intFieldID As Integer = oField.ID
					Me._TextControl.TextFields.Remove(oField)
					Me._Document.TextFelder.RemoveTextFeld(intFieldID)
					Return
				End If
			End If
		Loop

	End Sub


	''' <summary>
	''' Uses the same containment test over ApplicationFields, but changes no selection or color and
	''' leaves TextFelder untouched. True tells the Backspace handler that a field was removed, so
	''' it can swallow the key.
	''' </summary>
	Private Function RemoveApplicationFieldIfCursorIsNear(TextPosition As Integer) As Boolean

		Dim objEnumerator As TextFieldCollectionBase.TextFieldEnumerator = Me._TextControl.ApplicationFields.GetEnumerator()

		Do While objEnumerator.MoveNext()
			Dim oField As ApplicationField = CType(objEnumerator.Current, ApplicationField)
			If oField.Start <= TextPosition And oField.Start + oField.Length > TextPosition Then
				If Me._Document.TextFelder.IsFieldEditable(oField) = False Then

					Me._TextControl.ApplicationFields.Remove(oField)
					Return True

				End If
			End If
		Loop
		Return False
	End Function

	''' <summary>
	''' Does two things during one scan. First, any non-editable field starting at TextPosition + 1
	''' that has DoubledInputPosition and Editable False is made editable. Second, the first field
	''' containing TextPosition that TextFelder reports as not editable widens the passed Selection
	''' in place, and that field is returned. Nothing is returned when no field matches.
	''' </summary>
	Private Function ExpandToField(Selection As TXTextControl.Selection, TextPosition As Integer, DirectionLeft As Boolean) As TextField

		Dim res As TextField = Nothing

		Dim objEnumerator As TextFieldCollectionBase.TextFieldEnumerator = Me._TextControl.TextFields.GetEnumerator()

		Do While objEnumerator.MoveNext()
			Dim oField As TextField = CType(objEnumerator.Current, TextField)
			If (oField.Start = TextPosition + 1) Then
				If (Me._Document.TextFelder.IsFieldEditable(oField) = False) AndAlso (oField.DoubledInputPosition And oField.Editable = False) Then
					oField.Editable = True
				End If
			End If
			If oField.Start <= TextPosition And oField.Start + oField.Length > TextPosition Then
				If Me._Document.TextFelder.IsFieldEditable(oField) = False Then

					' Moving left keeps the selection's end fixed. For example, with Start 10 and
					' Length 5 (end 15) and a field at Start 8, Length 4, the result is Start 7
					' and Length 5 + 3 = 8, ending at 15 again.
					If DirectionLeft Then
						Dim Altstart As Integer = Selection.Start
						Dim Altlngt As Integer = Selection.Length
						Selection.Start = oField.Start - 1
						Selection.Length = Altlngt + (Altstart - Selection.Start)

					Else

						' Moving right keeps the start and stretches the end to the field's end.
						' For example, with Start 10 and a field at Start 14, Length 4, the Length
						' becomes 14 - 10 + 4 = 8.
						Selection.Length = oField.Start - Selection.Start + oField.Length


					End If

					res = oField
					Exit Do

				End If
			End If
		Loop

		Return res

	End Function
	''' <summary>
	''' Ermittelt einen Textbaustein durch Expand nach links oder rechts
	''' </summary>
	Private Sub ExpandSelectionToCompleteTextField()

		' Both ends are read before any expansion. The right-hand search therefore uses the
		' original end even after the left expansion has moved the start, and both fields are
		' removed only after both expansions are done.
		Dim intStart As Integer = Me.GetTextControlCurrentSelection.Start
		Dim intEnd As Integer = Me.GetTextControlCurrentSelection.Start + Me.GetTextControlCurrentSelection.Length

		' Aus dem Start rechts expandieren oder links

		Dim textFieldLeft As TextField = ExpandToField(Me.GetTextControlCurrentSelection, intStart, True)

		Dim textFieldRight As TextField = ExpandToField(Me.GetTextControlCurrentSelection, intEnd, False)


		If textFieldLeft IsNot Nothing Then
			Dim intFieldID As Integer = textFieldLeft.ID
			Me._TextControl.TextFields.Remove(textFieldLeft)
			Me._Document.TextFelder.RemoveTextFeld(intFieldID)
		End If
		If textFieldRight IsNot Nothing Then
			Dim intFieldID As Integer = textFieldRight.ID
			Me._TextControl.TextFields.Remove(textFieldRight)
			Me._Document.TextFelder.RemoveTextFeld(intFieldID)
		End If
	End Sub

	''' <summary>
	''' Returns the active header or footer's selection while one is being edited, and the main text
	''' selection otherwise.
	''' </summary>
	Public Function GetTextControlCurrentSelection() As TXTextControl.Selection
		If Me._ActiveHeader IsNot Nothing Then
			Return ActiveHeader.Selection
		End If
		Return Me._TextControl.Selection
	End Function


	Private Sub TextControl_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles _TextControl.KeyPress
		' muss befor allem anderen stehen, sonst wird automatisch entfernt
		If (e.KeyChar = ControlChars.Tab Or e.KeyChar = ControlChars.Cr) Then
			' Only fields with IDs from 2000 up to 3999 take part. For example, ID 2500 jumps to
			' the next field on Tab or Enter, while ID 4000 does not.
			If (Me._TextControl.TextFields.GetItem IsNot Nothing AndAlso (Me._TextControl.TextFields.GetItem.ID >= 2000 And Me._TextControl.TextFields.GetItem.ID < 4000)) Then
				Me._Document.TextFelder.PositionNextTextFeld()
				e.Handled = True
			End If
		End If


		' In text-field-only mode, characters typed outside a field are swallowed. The early
		' Return also skips the Backspace handling below.
		If Me._Document.Runmode.IsTextfeldOnly Then
			If Not IsNothing(Me._TextControl.TextFields.GetItem()) Then
				e.Handled = False
			Else
				e.Handled = True
				Return
			End If
		End If
		' With no selection, Backspace first tries the application fields. A removed one marks the
		' key handled so no character is deleted. Otherwise a plain non-editable field is dropped
		' and the key goes on to the control. With a selection, the selection is widened to whole
		' fields as for Delete.
		If e.KeyChar = Chr(Keys.Back) Then

			If GetTextControlCurrentSelection.Length = 0 Then
				If Me.RemoveApplicationFieldIfCursorIsNear(Me._TextControl.Selection.Start) Then
					e.Handled = True

				Else

					Me.RemoveFieldIfCursorIsNear(Me._TextControl.Selection.Start)

				End If
			ElseIf GetTextControlCurrentSelection.Length > 0 Then
				ExpandSelectionToCompleteTextField()

			End If
		End If

	End Sub

	''' <summary>
	''' TextChanged, PageChanged, PageFormatChanged and ImageSized all mark the document dirty and
	''' refresh the GUI, just as Changed does.
	''' </summary>
	Private Sub _TextControl_TextChanged(sender As Object, e As EventArgs) Handles _TextControl.TextChanged
		Me._Document.SetDocumentDirty(True)
		Me.UpdateGUIState()
	End Sub

	Private Sub _TextControl_PageChanged(sender As Object, e As EventArgs) Handles _TextControl.PageChanged
		Me._Document.SetDocumentDirty(True)
		Me.UpdateGUIState()
	End Sub

	Private Sub _TextControl_PageFormatChanged(sender As Object, e As EventArgs) Handles _TextControl.PageFormatChanged
		Me._Document.SetDocumentDirty(True)
		Me.UpdateGUIState()
	End Sub

	Private Sub _TextControl_ImageSized(sender As Object, e As ImageEventArgs) Handles _TextControl.ImageSized
		Me._Document.SetDocumentDirty(True)
		Me.UpdateGUIState()
	End Sub

	''' <summary>
	''' A changed field is passed to HandleTextFeld with True, the same call made when a field is
	''' entered.
	''' </summary>
	Private Sub _TextControl_TextFieldChanged(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldChanged
		Me._Document.TextFelder.HandleTextFeld(e.TextField, True)
	End Sub

	''' <summary>
	''' Fields deleted by the control itself are dropped from TextFelder by ID, keeping both lists
	''' aligned.
	''' </summary>
	Private Sub _TextControl_TextFieldDeleted(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldDeleted
		Me._Document.TextFelder.RemoveTextFeld(e.TextField.ID)
	End Sub

	Private Sub TextControl_FormattingStyleListChanged(sender As Object, e As EventArgs) Handles _TextControl.FormattingStyleListChanged
		FormattingStyleListChanged()
	End Sub


	Private Sub TextControl_Zoomed(sender As Object, e As EventArgs) Handles _TextControl.Zoomed
		Me.UpdateZoomCheckBoxes()
	End Sub

	''' <summary>
	''' Clicks on application fields go to ClassCheckboxHandler; other field types are ignored here.
	''' </summary>
	Private Sub TextControl_TextFieldClicked(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldClicked
		If TypeOf e.TextField Is ApplicationField Then
			ClassCheckboxHandler.ApplicationFieldActivate(Me._TextControl, CType(e.TextField, ApplicationField))
		End If
	End Sub

	''' <summary>
	''' Application fields are never added to TextFelder. Other new fields are registered and then
	''' colored against the header-aware current selection.
	''' </summary>
	Private Sub _TextControl_TextFieldCreated(sender As Object, e As TextFieldEventArgs) Handles _TextControl.TextFieldCreated
		If TypeOf e.TextField Is ApplicationField Then
			Return
		End If
		Me._Document.TextFelder.AddTextFeld(e.TextField)
		Me._Document.TextFelder.ColorizeTextField(e.TextField, True, GetTextControlCurrentSelection)
	End Sub

	Private Sub _TextControl_ImageCreated(sender As Object, e As ImageEventArgs) Handles _TextControl.ImageCreated

		' Images created while a document is loading are left untouched and don't mark the
		' document dirty.
		If Me._Document.IsOpening Then
			Return
		End If

		Dim ImageLinkFileId As String = ""
		' A pasted image is cached and its ID goes into Image.Name. Without a clipboard image, or
		' for an image that InsertImage adds from a file, the name gets no cache ID.
		If System.Windows.Forms.Clipboard.ContainsImage AndAlso e.Image IsNot _FileImage Then
			ImageLinkFileId = Me._Document.CacheImage(System.Windows.Forms.Clipboard.GetImage())

		End If

		Dim Image As TXTextControl.Image = e.Image
		' The check runs on the new image before its Name is overwritten with the cache ID or the
		' empty string.
		PerformImageCheck(Image)
		Image.Name = ImageLinkFileId

		' The control is refreshed before the document is marked dirty.
		Me._TextControl.Refresh()

		Me._Document.SetDocumentDirty(True)

	End Sub

#End Region

	Private Enum AddressCallType As Integer
		Insert = 0
		Selection = 1
	End Enum

	Private Enum BreakType As Integer
		NextLine = 0
		Column = 1
		Page = 2
		SectionNextPage = 3
		SectionContinuous = 4
	End Enum

	''' <summary>
	''' Values 1 to 8 follow the EXIF Orientation tag, with 0 used for an unknown orientation.
	''' </summary>
	Public Enum ExifOrientations As Byte

		Unknown = 0
		TopLeft = 1
		TopRight = 2
		BottomRight = 3
		BottomLeft = 4
		LeftTop = 5
		RightTop = 6
		RightBottom = 7
		LeftBottom = 8

	End Enum

	Private Delegate Sub delegateInsertAdresse(DbName As String, AdressId As String)
	Private Delegate Sub delegateInvokeCursor(NewCursor As Cursor)

End Class
