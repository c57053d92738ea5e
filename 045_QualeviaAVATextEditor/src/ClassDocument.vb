' Holds one editor document bound to a form's TextControl and to a ServerTextControl that carries
' the template ("Vorlage"), and runs the open, new, save and save-as flows. Each flow resets the
' form GUI, loads or writes content, then reapplies caption, ini width, tabs and font, page
' position, field lists and checkbox fields in a fixed order. Shared state is the dirty and
' changed flags behind the caption asterisk and save status, the opening flag exposed as
' IsOpening, and a cache of inserted images. ReplaceImagesWithLowResolution uses that cache to
' redraw scaled images before saving, and open, new and save clear it. Calls from other threads
' reach the caption and the document info through Invoke.
Imports BPCoreLib
Imports TXTextControl
Imports Qualevia.Allgemein.Base

Friend Class ClassDocument
#Region "ByVal Parameters"
    ''' <summary>
    ''' These delegates let SetParentText and InitDocumentInfo re-invoke themselves on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub delegateInitDocument(ByVal sParameters As String)
    Private Delegate Sub delegateSetParentText(ByVal Text As String)
#End Region

    ''' <summary>
    ''' Twips per centimetre: 1440 per inch divided by 2.54, rounded.
    ''' </summary>
    Private Const CmToTwips As Integer = 567
    Private _ParentForm As FormTextEditor
    Private _TextControl As TextControl
    Private _TextControlVorlage As ServerTextControl
    Private _DocumentInfo As ClassDocumentInfo
    Private _TextFelder As ClassTextFelder
    Private _RunMode As ClassEditorRunMode
    Private _FileDragDropHandler As ClassFileDragDropHandler
    ''' <summary>
    ''' True while unsaved edits exist; set only through SetDocumentDirty.
    ''' </summary>
    Private _DocumentDirty As Boolean
    ''' <summary>
    ''' Sticky: once the document was marked dirty this stays True until Open or InitNewDoc reset
    ''' it.
    ''' </summary>
    Private _DocumentChanged As Boolean
    ''' <summary>
    ''' Marks a document without a saved file; in Brief mode it makes Save post SAVEDIALOG instead
    ''' of SAVED.
    ''' </summary>
    Private _DocumentNew As Boolean
    ''' <summary>
    ''' True during OpenAs, Open and OpenRTFString.
    ''' </summary>
    Private _DocumentOpening As Boolean
    Private _GUID As String = FunktionenNET.GetNewGUIDasStr()

    ''' <summary>
    ''' Images keyed "Image_n" by CacheImage; emptied on open, on a new document and after each
    ''' image downscale.
    ''' </summary>
    Private _InsertedImages As Collection

    Property GUID() As String
        Get
            Return _GUID
        End Get
        Set(ByVal value As String)
            _GUID = value
        End Set
    End Property

    ReadOnly Property IsOpening() As Boolean
        Get
            Return _DocumentOpening
        End Get
    End Property

    ''' <summary>
    ''' Treats the ini width as thousandths of a centimetre: 16500 / 1000 * 567 = 9355.5, which the
    ''' Integer return rounds to even, 9356.
    ''' </summary>
    Public Function QualeviaIniWidthToTwips(ByVal Width As Integer) As Integer
        Return Width / 1000 * CmToTwips
    End Function

    ''' <summary>
    ''' Same unit read as hundredths of a millimetre: 16500 gives 165, and the Double quotient is
    ''' rounded on return, so 16550 gives 166.
    ''' </summary>
    Public Function QualeviaIniWidthToMM(ByVal Width As Integer) As Integer
        Return Width / 100
    End Function

    ''' <summary>
    ''' Inverse of QualeviaIniWidthToMM: 165 gives 16500.
    ''' </summary>
    Public Function WidthInMMtoQualeviaIni(ByVal Width As Integer) As Integer
        Return Width * 100
    End Function

    ''' <summary>
    ''' Errors from the default settings or the control are swallowed, leaving the previous input
    ''' format.
    ''' </summary>
    Public Sub ApplyFontInfo()
        Try
            _TextControl.InputFormat.FontFamily = _DocumentInfo.DefaultSettings.GetDefaultFont(Me.Runmode)
            _TextControl.InputFormat.FontSize = _DocumentInfo.DefaultSettings.GetDefaultFontSize(Me.Runmode)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fourteen tab types (indices 0 to 13) are copied over the control's current tab type array;
    ''' any exception, for example fewer defaults, ends the method with the remaining steps
    ''' unapplied.
    ''' </summary>
    Public Sub ApplyTabsInfo()
        Try
            Dim TabArt(13) As TabType
            TabArt = _TextControl.ParagraphFormat.TabTypes
            For i As Integer = 0 To 13
                TabArt(i) = _DocumentInfo.DefaultSettings.DefaultTabTypes(i)
            Next i
            _TextControl.ParagraphFormat.TabPositions = _DocumentInfo.DefaultSettings.DefaultTabPositions
            _TextControl.ParagraphFormat.TabTypes = TabArt
            ' With exactly one paragraph, that paragraph's own format gets the same stops as well.
            If _TextControl.Paragraphs.Count = 1 Then
                _TextControl.Paragraphs(1).Format.TabPositions = _DocumentInfo.DefaultSettings.DefaultTabPositions
                _TextControl.Paragraphs(1).Format.TabTypes = TabArt
            End If
        Catch
        End Try
    End Sub
    Public Sub ApplyWidthInfo()
        ' A zero text width keeps the current margins.
        If _DocumentInfo.DefaultTextBreite <> 0 Then
            Try
                ' The right margin is chosen so that page width minus left and right margins
                ' equals the configured width from QualeviaIniWidthToMM; if the section lookup
                ' throws, the same is done on the control's page settings.
                _TextControl.Sections.GetItem.Format.PageMargins.Right = _TextControl.Sections.GetItem.Format.PageSize.Width - _TextControl.Sections.GetItem.Format.PageMargins.Left - QualeviaIniWidthToMM(_DocumentInfo.DefaultTextBreite)
            Catch
                _TextControl.PageMargins.Right = _TextControl.PageSize.Width - _TextControl.PageMargins.Left - QualeviaIniWidthToMM(_DocumentInfo.DefaultTextBreite)
            End Try
        End If
    End Sub

    Protected Sub ApplyDocumentIniInfo()
        ApplyWidthInfo()
        ApplyTabsInfo()
        ApplyFontInfo()
    End Sub

    Protected Sub ApplyPositionPageInfo()
        ' Runs only when data fields are not allowed; the usable text width is measured first and
        ' kept while left and top margins move to 20. Example: page 1000, left 100, right 100
        ' gives width 800, and the right margin becomes 1000 - 20 - 800 = 180.
        If Runmode.IsDatafieldAllowed = False Then
            ' Fallback width from the control's page settings, used if the section lookup below
            ' throws.
            Dim nWidth As Double = _TextControl.PageSize.Width - _TextControl.PageMargins.Right - _TextControl.PageMargins.Left
            Try
                nWidth = _TextControl.Sections.GetItem.Format.PageSize.Width - _TextControl.Sections.GetItem.Format.PageMargins.Right - _TextControl.Sections.GetItem.Format.PageMargins.Left
                _TextControl.Sections.GetItem.Format.PageMargins.Left = 20
                _TextControl.Sections.GetItem.Format.PageMargins.Top = 20
                _TextControl.Sections.GetItem.Format.PageMargins.Right = _TextControl.Sections.GetItem.Format.PageSize.Width - _TextControl.Sections.GetItem.Format.PageMargins.Left - nWidth
            Catch
                _TextControl.PageMargins.Left = 20
                _TextControl.PageMargins.Right = _TextControl.PageSize.Width - _TextControl.PageMargins.Left - nWidth
                _TextControl.PageMargins.Top = 20
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The caption comes from FormCaption, else FileName, else "[Unbenannt]"; ApplyIniInfo False
    ''' keeps the width, tabs and font of a loaded file.
    ''' </summary>
    Public Sub ApplyDocumentInfo(Optional ByVal ApplyIniInfo As Boolean = True)
        If _DocumentInfo.FormCaption <> "" Then
            SetParentText(_DocumentInfo.FormCaption)
        ElseIf _DocumentInfo.FileName <> "" Then
            SetParentText(_DocumentInfo.FileName)
        Else
            SetParentText("[Unbenannt]")
        End If
        If ApplyIniInfo Then
            ApplyDocumentIniInfo()
        End If

        ' A nonzero ParentHwnd makes that window the owner of the form through SetWindowLong.
        If _DocumentInfo.ParentHwnd <> 0 Then
            ClassApiFunctions.SetWindowLong(_ParentForm.Handle, _
                        ClassApiFunctions.WindowLongFlags.GWLP_HWNDPARENT, _
                        CType(_DocumentInfo.ParentHwnd, IntPtr))
        End If
        CreateAdressList(_DocumentInfo.AdressIds)
        _ParentForm.UpdateGUI()

    End Sub
    Public Property AdressDB As String
        Get
            Return _TextFelder.AdressList.DBName
        End Get
        Set(value As String)
            _TextFelder.AdressList.DBName = value
        End Set
    End Property
    Public Sub CreateAdressList(ByVal sIds As String)
        ' Stored in the document info first, so ApplyDocumentInfo builds the same list again
        ' later.
        _DocumentInfo.AdressIds = sIds
        _TextFelder.AdressList.CreateAdressList(sIds)
    End Sub
    ''' <summary>
    ''' Rebinds to another form's controls and pushes the TextControl into the document info and
    ''' text fields, so all three work on the same control.
    ''' </summary>
    Public Sub SetParentForm(ByVal ParentForm As FormTextEditor)
        _ParentForm = ParentForm
        _TextControl = ParentForm.TextControl
        _TextControlVorlage = ParentForm.TextControlVorlage
        _DocumentInfo.TextControl = _TextControl
        _TextFelder.TextControl = _TextControl
    End Sub

    Public Function getParentForm() As FormTextEditor

        Return _ParentForm

    End Function
    Public Sub New(ByVal ParentForm As FormTextEditor, _
                 ByVal TextControl As TextControl, _
                 ByVal ServerTextControl As ServerTextControl)
        _ParentForm = ParentForm
        _TextControl = TextControl
        _TextControlVorlage = ServerTextControl
        ' Me.Runmode here creates the run mode while _DocumentInfo is still Nothing, so the next
        ' line links the new document info afterwards.
        _DocumentInfo = New ClassDocumentInfo(_TextControl, Me.Runmode)
        _RunMode.DocumentInfo = _DocumentInfo
        ' The text fields receive Me so they can reach this document.
        _TextFelder = New ClassTextFelder(_TextControl, Me)

        _FileDragDropHandler = New ClassFileDragDropHandler

        _InsertedImages = New Collection
    End Sub

    ReadOnly Property DocumentInfo() As ClassDocumentInfo
        Get
            Return _DocumentInfo
        End Get
    End Property

    ReadOnly Property Runmode() As ClassEditorRunMode
        Get
            ' Created on first use; DocumentInfo is reassigned on every read because
            ' InitDocumentInfo can replace _DocumentInfo.
            If _RunMode Is Nothing Then
                _RunMode = New ClassEditorRunMode
            End If
            _RunMode.DocumentInfo = _DocumentInfo
            Return _RunMode
        End Get
    End Property

    ReadOnly Property TextFelder() As ClassTextFelder
        Get
            Return _TextFelder
        End Get
    End Property

    ReadOnly Property FileDragDropHandler() As ClassFileDragDropHandler
        Get
            Return _FileDragDropHandler
        End Get
    End Property

    Private Sub SetParentText(ByVal Text As String)
        ' From another thread the call re-enters itself on the form's thread through Invoke.
        If _ParentForm.InvokeRequired Then
            Dim d As New delegateSetParentText(AddressOf SetParentText)
            _ParentForm.Invoke(d, Text)
        Else
            _ParentForm.Text = Text
        End If
    End Sub

    Public Sub SetDocumentDirty(ByVal isDirty As Boolean)
        ' With nothing to undo and clean requested, the flag is cleared and a trailing asterisk
        ' removed from the caption. Marking dirty appends the asterisk once; marking clean while
        ' undo is possible clears the flag but leaves the caption as it is.
        If _TextControl.CanUndo = False And isDirty = False Then
            _DocumentDirty = False
            If _ParentForm.Text.EndsWith("*") Then
                SetParentText(_ParentForm.Text.Remove(_ParentForm.Text.Length - 1, 1))
            End If
        Else
            If isDirty Then
                _DocumentDirty = True
                If _ParentForm.Text.EndsWith("*") = False Then
                    SetParentText(_ParentForm.Text & "*")
                End If
            Else
                _DocumentDirty = False
            End If
        End If
        ' DocumentChanged only ever goes from False to True here.
        _DocumentChanged = _DocumentChanged Or _DocumentDirty

        _ParentForm.UpdateSaveStatus()
    End Sub

    ReadOnly Property DocumentChanged() As Boolean
        Get
            Return _DocumentChanged
        End Get
    End Property

    Property DocumentDirty() As Boolean
        Set(ByVal value As Boolean)
            SetDocumentDirty(value)
        End Set
        Get
            Return _DocumentDirty
        End Get
    End Property

    ''' <summary>
    ''' Maps the numeric file format codes of the document info to TX stream types: 12 gives
    ''' WordprocessingML, and any code not listed, for example 3, falls back to RichTextFormat.
    ''' </summary>
    Private Function GetDocumentFormat(ByVal Vb6FileFormat As Integer) As StreamType
        Dim sRet As StreamType = StreamType.RichTextFormat
        Select Case Vb6FileFormat
            Case 1 'Texte
                sRet = StreamType.PlainText
            Case 4 'HTML
                sRet = StreamType.HTMLFormat
            Case 5 'RTF
                sRet = StreamType.RichTextFormat
            Case 9 'DOC
                sRet = StreamType.MSWord
            Case 12 'DOCX
                sRet = StreamType.WordprocessingML
            Case 77 'TX-Format
                sRet = StreamType.InternalFormat
        End Select
        Return sRet
    End Function

    Public Sub OpenAs()
        _DocumentOpening = True
        Dim AppendText As Boolean = False
        ' Existing text triggers the overwrite question: Cancel aborts, No appends the loaded
        ' content, Yes replaces it.
        If _TextControl.Text.Length > 0 Then
            Dim sMsgBox As MsgBoxResult = MsgBox("Möchten Sie den vorhandenen Text überschreiben?", MsgBoxStyle.YesNoCancel, _ParentForm.Text)
            If sMsgBox = MsgBoxResult.Cancel Then
                _DocumentOpening = False
                Exit Sub
            ElseIf sMsgBox = MsgBoxResult.No Then
                AppendText = True
            End If
        End If

        Dim LoadType As StreamType = GetDocumentFormat(_DocumentInfo.LoadFileFormat)
        LoadType = StreamType.All
        ' In Brief mode the document keeps its new status, so a later Save still posts SAVEDIALOG.
        If Runmode.IsBrief = False Then
            _DocumentNew = False
        End If
        _ParentForm.ResetGUI()
        If AppendText Then
            _TextControl.Append(LoadType)
        Else
            _TextControl.Load(LoadType)
        End If

        ' An empty result is treated as a new document and gets the full ini settings; loaded text
        ' keeps its own formatting and only has its checkbox fields marked.
        If _TextControl.Text.Length = 0 Then
            InitNewDoc()
            ApplyDocumentInfo()
        Else
            ApplyDocumentInfo(False)
            ClassCheckboxHandler.TransFormCheckboxFields(_TextControl)
        End If
        ApplyPositionPageInfo()
        ClearImageCache()
        _TextFelder.CreateFieldsList()
        _TextFelder.ShowFieldContents(False, True)
        _TextControl.Selection.Start = 0
        _TextControl.Selection.Length = 0

        _ParentForm.ResetGUI()
        _TextControl.Focus()
        ' Cleared only at the end, so IsOpening is True during all the steps above.
        _DocumentOpening = False
    End Sub

    Public Sub Open(Optional ByVal sName As String = "", Optional ByVal bNewFile As Boolean = False)
        _DocumentOpening = True
        Try
            ' The template is loaded into the server control before the document itself.
            InitVorlage()
            _ParentForm.ResetGUI()
            Dim LoadType As StreamType = GetDocumentFormat(_DocumentInfo.LoadFileFormat)
            _DocumentNew = False
            ' Sets the caption from the document info without touching width, tabs or font.
            ApplyDocumentInfo(False)
            ' Source order is the explicit sName, then the document info's FileName, else a new
            ' document from the template; bNewFile lets the caller mark a loaded file as new, and
            ' an empty loaded file becomes a new document.
            If sName <> "" Then
                _TextControl.Load(sName, LoadType)
                _DocumentNew = bNewFile
                If _TextControl.Text.Length = 0 Then
                    InitNewDoc()
                End If
            ElseIf _DocumentInfo.FileName <> "" Then
                _TextControl.Load(_DocumentInfo.FileName, LoadType)
                _DocumentNew = bNewFile
                If _TextControl.Text.Length = 0 Then
                    InitNewDoc()
                End If
            Else
                InitNewDoc()
                _DocumentNew = True
            End If
            ApplyPositionPageInfo()
            _TextFelder.CreateFieldsList()
            _TextFelder.ShowFieldContents(False, True)
            ClassCheckboxHandler.TransFormCheckboxFields(_TextControl)
            SetCulture()
            _TextControl.Selection.Start = 0
            _TextControl.Selection.Length = 0
            ClearImageCache()
            _ParentForm.ResetGUI()
            _TextControl.Focus()
            ' Loading does not count as an edit, so both the dirty and the changed flags are reset
            ' last.
            SetDocumentDirty(False)
            _DocumentChanged = False

        Catch ex As Exception

            ' Any failure is shown to the user, and the opening flag below is still cleared.
            MsgBox(ex.Message)
        End Try
        _DocumentOpening = False
    End Sub

    Private Sub SetCulture()
        Try
            ' Reading the culture is only a probe; if it throws, the whole text is selected and
            ' given the de-DE culture.
            Dim myculture = _TextControl.Selection.Culture
        Catch
            _TextControl.Selection.Length = _TextControl.Text.Length
            _TextControl.Selection.Culture = New System.Globalization.CultureInfo("de-DE")
        End Try
    End Sub
    Public Sub OpenRTFString(ByVal s As String)
        _DocumentOpening = True
        Try
            ' Loads RTF from the string itself, not from a file; caption, fields and image cache
            ' are left as they are.
            _TextControl.Load(s, StringStreamType.RichTextFormat)
            _DocumentNew = False
            SetDocumentDirty(False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        _DocumentOpening = False
    End Sub

    ''' <summary>
    ''' Declared as Object so it accepts both the TextControl and the ServerTextControl, calling
    ''' Save late-bound; name and type come from the run mode and failures are ignored.
    ''' </summary>
    Friend Sub SaveVorlage(ByVal TextControl As Object)
        Try
            Dim DocType As TXTextControl.StreamType = Runmode.GetVorlageType()
            Dim sName As String = Runmode.GetVorlageName()
            TextControl.Save(sName, DocType)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies the current document into the server control through an in-memory internal format,
    ''' strips headers, footers and all text, and saves what remains as the template.
    ''' </summary>
    Public Sub SaveChangedVorlage()
        Dim myContent() As Byte = Nothing

        ' kopie anlegen in VorlageTextcontrol 

        _TextControl.Save(myContent, TXTextControl.BinaryStreamType.InternalUnicodeFormat)

        _TextControlVorlage.Load(myContent, TXTextControl.BinaryStreamType.InternalUnicodeFormat)

        ' Header entfernen
        _TextControlVorlage.HeadersAndFooters.Remove(TXTextControl.HeaderFooterType.All)

        _TextControlVorlage.SelectAll()
        _TextControlVorlage.Selection.Text = ""

        ' The template is written only if the text really became empty; otherwise nothing is saved
        ' and the message appears only in design mode.
        If _TextControlVorlage.Selection.Text = "" Then
            SaveVorlage(_TextControlVorlage)
        Else
            If Qualevia.Allgemein.Base.modDebug.IsDesignNET Then
                MsgBox("Fehler beim Speichern der Vorlage")
            End If

        End If


    End Sub

    Public Sub InitNewDoc()
        _ParentForm.ResetGUI()
        _DocumentNew = True
        _TextControl.ResetContents()

        ' If the template file exists the new document starts from it; otherwise the freshly reset
        ' control is saved as the template, so the first new document creates it.
        If FunktionenNET.File_IsExist(Runmode.GetVorlageName, False) Then
            ' A template that fails to load leaves the empty document in place.
            Try
                Dim myVorlageName As String = Runmode.GetVorlageName()

                Dim myVorlageType As TXTextControl.StreamType = Runmode.GetVorlageType
                _TextControl.Load(myVorlageName, myVorlageType)
            Catch ex As Exception

            End Try
        Else
            SaveVorlage(_TextControl)
        End If


        ApplyDocumentInfo()
        ApplyPositionPageInfo()
        ClearImageCache()
        ' A new document starts clean and unchanged.
        SetDocumentDirty(False)
        _DocumentChanged = False
        _ParentForm.FormattingStyleListChanged()
        _ParentForm.SelectCurrentStyleItem()
        _TextFelder.CreateFieldsList()
        _TextControl.Focus()
    End Sub

    Public Function Save(Optional ByVal Closing As Boolean = False) As Boolean
        ' Returns True only for a new document in Brief mode when closing; every other path
        ' returns False.
        Save = False
        _TextFelder.ShowFieldContents(False, True)
        Dim SaveType As StreamType = GetDocumentFormat(_DocumentInfo.SaveFileFormat)
        Dim sSaveName As String = _DocumentInfo.FileName
        ' SpeicherUnter, when set, overrides FileName as the target.
        If _DocumentInfo.SpeicherUnter <> "" Then
            sSaveName = _DocumentInfo.SpeicherUnter
        End If
        ' Scaled inserted images are redrawn at their displayed size before writing; this also
        ' empties the image cache.
        ReplaceImagesWithLowResolution()
        _TextControl.Save(sSaveName, SaveType)
        ' A new Brief document is written but stays dirty and the form is asked to show the save
        ' dialog, with _EXIT when closing; otherwise the form is told it was saved and the dirty
        ' flag is cleared.
        If _DocumentNew And Runmode.IsBrief Then
            If Closing Then
                _ParentForm.Post("SAVEDIALOG_EXIT")
                Save = True
            Else
                _ParentForm.Post("SAVEDIALOG")
            End If
        Else
            _ParentForm.Post("SAVED")
            SetDocumentDirty(False)
        End If
    End Function

    Public Sub SaveAsTexte()
        ' Acts only in Brief mode: an existing document goes straight to the save dialog, while a
        ' new one is saved first and Save then posts SAVEDIALOG itself.
        If _DocumentNew = False And Runmode.IsBrief Then
            _ParentForm.Post("SAVEDIALOG")
        Else
            If Runmode.IsBrief Then
                Save()
            End If
        End If
    End Sub

    Public Sub SaveAsFormat()
        _TextFelder.ShowFieldContents(False, True)
        Dim fileformat As StreamType = GetDocumentFormat(_DocumentInfo.SaveFileFormat)

        Dim sd As New ClassSaveDocumentFileDialog

        ' The file type comes from the dialog's selection, and the chosen name becomes FileName
        ' for later saves.
        If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ReplaceImagesWithLowResolution()
            _TextControl.Save(sd.FileName, sd.SelectedFileType)
            _DocumentInfo.FileName = sd.FileName
            _ParentForm.Post("SAVEDUNDER")
            SetDocumentDirty(False)
        End If

    End Sub


    Private Sub InitVorlage()
        If FunktionenNET.File_IsExist(Runmode.GetVorlageName, False) Then
            Try
                Dim myVorlageName As String = Runmode.GetVorlageName()

                Dim myVorlageType As TXTextControl.StreamType = Runmode.GetVorlageType
                _TextControlVorlage.Load(myVorlageName, myVorlageType)
            Catch ex As Exception

            End Try

        End If
    End Sub


    Public Sub InitDocumentInfo(ByVal sXML As String)
        ' From another thread the call is re-run on the TextControl's thread.
        If _TextControl.InvokeRequired Then
            Dim d As New delegateInitDocument(AddressOf InitDocumentInfo)
            _TextControl.Invoke(d, sXML)
        Else
            ' Replaces the document info object, rebinds it to the control and applies everything
            ' including the ini settings.
            _DocumentInfo = ClassDocumentInfo.FromXML(sXML)
            _DocumentInfo.TextControl = _TextControl
            ApplyDocumentInfo()
        End If
    End Sub

    Public Function CacheImage(ByVal Img As System.Drawing.Image) As String
        ' Keys count up from the current size: with two images cached the next key is "Image_3",
        ' and after ClearImageCache they restart at "Image_1". ReplaceImagesWithLowResolution
        ' finds the original bitmap by matching an image's Name to this key.
        Dim sKey As String = "Image_" & _InsertedImages.Count + 1
        _InsertedImages.Add(Img, sKey)
        Return sKey
    End Function

    Private Sub ReplaceImagesWithLowResolution()
        Dim imagesToReplace As New List(Of ClassImagesToReplace)

        Dim _filterHelper As ClassImageFilterIndexTx
        _filterHelper = New ClassImageFilterIndexTx(_TextControl.Images.ExportFilters)

        Dim txtParts As TextPartCollection.TextPartEnumerator
        txtParts = _TextControl.TextParts.GetEnumerator
        Do While txtParts.MoveNext
            Dim tmpTextPart As TextPart = CType(txtParts.Current, TextPart)
            Dim Images As FrameBaseCollection.FrameBaseEnumerator
            Images = tmpTextPart.Images.GetEnumerator
            Do While Images.MoveNext
                Dim oldImage As TXTextControl.Image = Images.Current
                ' Candidates are images shrunk below 100 percent in either direction, when
                ' ScaleLargeImages is on or the image sits as a character, and whose Name is a
                ' cache key; And binds tighter than Or, so the insertion mode test stands alone.
                If (oldImage.HorizontalScaling < 100 Or oldImage.VerticalScaling < 100) AndAlso (DocumentInfo.DefaultSettings.ScaleLargeImages Or oldImage.InsertionMode And TXTextControl.ImageInsertionMode.AsCharacter) AndAlso oldImage.Name <> "" AndAlso _InsertedImages.Contains(oldImage.Name) Then
                    Dim oImg As Bitmap = _InsertedImages.Item(oldImage.Name)
                    Dim Width As Integer = oImg.Width
                    Dim Height As Integer = oImg.Height
                    ' Size in twips divided by 15 gives pixels at 96 DPI, then the scaling
                    ' percentage applies: 3000 twips at 50 percent gives 3000 / 15 * 50 / 100 =
                    ' 100 pixels.
                    Dim newWidth As Integer = oldImage.Size.Width / 15 * oldImage.HorizontalScaling / 100
                    Dim newHeight As Integer = oldImage.Size.Height / 15 * oldImage.VerticalScaling / 100
                    Dim his As Bitmap = New Bitmap(newWidth, newHeight)
                    Dim myGraphics As Graphics = Graphics.FromImage(his)
                    ' The cached original, not the embedded image, is drawn into the smaller
                    ' bitmap.
                    myGraphics.DrawImage(oImg, 0, 0, newWidth, newHeight)
                    Dim newImage As TXTextControl.Image
                    newImage = New TXTextControl.Image(his)
                    If DocumentInfo.DefaultSettings.InsertImagesAsChar Then
                        newImage.InsertionMode = TXTextControl.ImageInsertionMode.AsCharacter
                    Else
                        newImage.InsertionMode = oldImage.InsertionMode
                    End If
                    ' Filter index and compression quality are carried over from the old image.
                    newImage.FilterIndex = oldImage.FilterIndex
                    newImage.ExportCompressionQuality = oldImage.ExportCompressionQuality
                    newImage.SaveMode = TXTextControl.ImageSaveMode.AllowDifferentResolution
                    Dim oldStart As Integer = oldImage.TextPosition
                    Dim rep As ClassImagesToReplace = New ClassImagesToReplace(oldImage, newImage, oldStart)
                    imagesToReplace.Add(rep)
                End If
            Loop
        Loop

        ' Replacements run after both loops so the image collections are not changed while they
        ' are enumerated; each new image goes to the old one's text position before the old one is
        ' removed.
        If imagesToReplace.Count > 0 Then
            Dim oItem As ClassImagesToReplace
            For Each oItem In imagesToReplace
                _TextControl.Images.Add(oItem.NewImage, oItem.TextPosition)
                _TextControl.Images.Remove(oItem.OldImage)
            Next
            imagesToReplace.Clear()
        End If
        ClearImageCache()
    End Sub

    Private Sub ClearImageCache()
        _InsertedImages.Clear()
    End Sub
End Class
