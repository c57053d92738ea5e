' Hosts a TX Text Control editor in a C1 ribbon window and reports to a host program through
' bp_Post messages. The constructor wires the control's bars and creates the ClassDocument, whose
' default settings then feed the quick access toolbar, zoom and control characters. Spell checking
' is attached lazily on a background thread that adds a German dictionary and a user dictionary
' kept under the SYSTEM path. Posts that match this document's GUID or the AllgTextNetStarter
' subtype start document initialization (INIT) or deliver addresses, handled according to
' _LastAddressCall. Closing stores window layout and ribbon settings in the ini and posts CLOSED;
' image code loads, rotates, scales and sets export formats for inserted pictures.
Imports TXTextControl.Proofing

Imports C1.Win
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.Base
Imports bp = Qualevia.Allgemein.Base
Imports System.IO
Imports System.Globalization
Imports System.Drawing.Imaging
Imports TXTextControl

Partial Class FormTextEditor
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' An empty name means Post sends nothing, so the host must set ReceiverName before any CLOSED
    ''' message can reach it.
    ''' </summary>
    Private _ReceiverName As String = ""

    Private WithEvents _FormDatenFelder As FormDatenFelder

    Public Property ActiveHeader As HeaderFooter

    ''' <summary>
    ''' Decides what a reply from bp_AddressWrapper does in clsPost_PostReceive: Insert, the
    ''' starting value, inserts one address into the text, and any other value builds a mail-merge
    ''' address list.
    ''' </summary>
    Private _LastAddressCall As AddressCallType = AddressCallType.Insert


    Public Sub CloseForm()
        ' Set before Close so FormTextEditor_FormClosing skips the unsaved-changes question for a
        ' close by the host.
        _CloseForm = True
        Me.Close()
    End Sub

    Public ReadOnly Property TextControl As TextControl
        Get
            Return _TextControl
        End Get
    End Property

    Public ReadOnly Property TextControlVorlage As ServerTextControl
        Get
            Return ServerTextControlTemplate
        End Get
    End Property


    Public Property Document As ClassDocument
        Set(value As ClassDocument)
            _Document = value
        End Set
        Get
            Return _Document
        End Get
    End Property

    Public Property ReceiverName As String
        Set(value As String)
            _ReceiverName = value
        End Set
        Get
            Return _ReceiverName
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' The bars are attached before ClassDocument is created; InitQat, zoom and control
        ' characters read _Document.DocumentInfo.DefaultSettings, so _Document must exist before
        ' those calls.
        _TextControl.RulerBar = _rulerBarVert
        _TextControl.StatusBar = _StatusBar
        _TextControl.VerticalRulerBar = _rulerBarHor
        _TextControl.PageUnit = TXTextControl.MeasuringUnit.Centimeter
        _Document = New ClassDocument(Me, Me._TextControl, Me.ServerTextControlTemplate)
        Me.InitFontControl()
        Me.InitQat(_Document.DocumentInfo.DefaultSettings.QatNames)
        Me.AttachTextControlEvents()

        ' Spelling starts off because no spell checker is attached yet; HandleDictionary attaches
        ' one on demand.
        _TextControl.IsSpellCheckingEnabled = False
        _TextControl.IsHyphenationEnabled = False
        _TextControl.ZoomFactor = _Document.DocumentInfo.DefaultSettings.Zoom
        _TextControl.ControlChars = _Document.DocumentInfo.DefaultSettings.ControlChars
        Me.TextControlVorlage.Create()
    End Sub


    Private Sub HandleDictionary()

        ' A load starts only when no spell checker is attached and no load thread is running, so
        ' repeated calls while loading start no second thread.
        If _TextControl.SpellChecker Is Nothing And Not _DictionaryLoading Then
            Dim thread As New System.Threading.Thread(AddressOf HandleDictionaryNewThread)
            thread.Start()
        End If

        ' Runs at once on the calling thread, even while the load thread has not yet attached the
        ' checker; the thread sets the same state again once the dictionaries are in place.
        _TextControl.IsSpellCheckingEnabled = RibbonSpelling.Pressed

    End Sub

    ''' <summary>
    ''' SetCursor can be called from the dictionary thread, so it hands the change to the UI thread
    ''' through the TextControl's Invoke, while the window exists. After the editor was closed there
    ''' is no window to hand it to, and the cursor is only kept.
    ''' </summary>
    Private Sub SetCursor(ByVal NewCursor As Cursor)
        If InvokeRequired AndAlso IsHandleCreated Then
            Dim delC As New delegateInvokeCursor(AddressOf SetCursor)
            Me._TextControl.Invoke(delC, NewCursor)
        Else
            Me.Cursor = NewCursor
        End If
    End Sub

    Private Sub HandleDictionaryNewThread()
        ' The flag is raised first so HandleDictionary calls made during the load see it and start
        ' nothing.
        _DictionaryLoading = True

        SetCursor(Cursors.WaitCursor)
        ' Spelling stays off while dictionaries are being added, and is switched back on only from
        ' the ribbon state once loading has succeeded.
        _TextControl.IsSpellCheckingEnabled = False
        Try
            _TextControl.SpellChecker = TxSpellChecker1
            HandleUserDictionary()
            _TextControl.IsSpellCheckingEnabled = RibbonSpelling.Pressed
            RibbonSpelling.Enabled = True
        Catch
            ' On any failure spelling is switched off and the ribbon button is unpressed and
            ' disabled, so the user cannot turn on a checker that failed to load.
            Me._TextControl.IsSpellCheckingEnabled = False
            Me.RibbonSpelling.Pressed = False
            Me.RibbonSpelling.Enabled = False

        End Try

        SetCursor(Cursors.Default)

        ' After a successful load SpellChecker is no longer Nothing, so later HandleDictionary
        ' calls only toggle spelling from the ribbon.
        _DictionaryLoading = False
    End Sub

    Private Sub HandleUserDictionary()
        ' The main dictionary folder is the PROGRAMM path from the ini plus dotNet\Dictionaries\.
        Dim CurrentAppPath As String = bp.ModBpIniNET.WinPfad("PROGRAMM") & "dotNet\Dictionaries\"

        ' The main dictionary is added only when the checker holds none, so a second run adds no
        ' duplicate; a .dic file that fails to load is ignored and spelling runs with the user
        ' dictionary alone.
        If TxSpellChecker1.Dictionaries.Count = 0 Then
            Try
                Dim dictionaryDE As New OpenOfficeDictionary(CurrentAppPath & "de_DE_frami.dic")
                TxSpellChecker1.Dictionaries.Add(dictionaryDE)
            Catch
            End Try
        End If

        ' Benutzer-Dictionary anlegen
        Dim Exists As Boolean = False

        ' The user dictionary is recognised by its name only; when one is already attached nothing
        ' below runs.
        For Each Dic As TXTextControl.Proofing.Dictionary In TxSpellChecker1.Dictionaries
            If Dic.Name = "Benutzer-Dictionary" Then
                Exists = True
                Exit For
            End If
        Next

        If Not Exists Then
            ' Without a stored file a new, empty user dictionary is created, attached and saved at
            ' once, so the file exists on the next start; with a file, that file is loaded. Errors
            ' in either branch are swallowed and spelling continues without a user dictionary.
            If Not bp.FunktionenNET.File_IsExist(
                bp.ModBpIniNET.WinPfad("SYSTEM") &
                    "UserDictionaryDE.txd", False) Then
                ' Hinzufügen eines neuen Benutzer-Dictionary  
                Try
                    _UserDictionary = New TXTextControl.Proofing.UserDictionary()
                    _UserDictionary.Name = "Benutzer-Dictionary"
                    _UserDictionary.Language = New CultureInfo("de-DE")

                    Me.TxSpellChecker1.Dictionaries.Add(_UserDictionary)

                    Me.SaveUserDictionary()
                Catch ex As Exception

                End Try
            Else
                ' Hinzufügen eines bereits vorhandenen Benutzer-Dictionary. 
                Try
                    _UserDictionary = New TXTextControl.Proofing.UserDictionary(
                        bp.ModBpIniNET.WinPfad("SYSTEM") &
                           "UserDictionaryDE.txd")
                    _UserDictionary.Language = New CultureInfo("de-DE")
                    _UserDictionary.Name = "Benutzer-Dictionary"
                    Me.TxSpellChecker1.Dictionaries.Add(_UserDictionary)

                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes to the same SYSTEM path that HandleUserDictionary reads; any error, such as no user
    ''' dictionary being attached yet, is ignored and nothing is written.
    ''' </summary>
    Private Sub SaveUserDictionary()
        Try
            _UserDictionary.Save(
                bp.ModBpIniNET.WinPfad("SYSTEM") &
                            "UserDictionaryDE.txd")
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Sends vTag together with the document GUID as sender type AllgTextNetStarter under
    ''' _TextEditorPostName; bppost is created on first use, and send errors are swallowed so
    ''' closing can go on.
    ''' </summary>
    Sub Post(ByVal vTag As String)
        If _ReceiverName = "" Then Exit Sub
        If bppost Is Nothing Then bppost = New bp_Runtime.bp_Post
        Try
            bppost.PostSend _
             (bp_Runtime.enumPOST_SenderType.AllgTextNetStarter, _
               _TextEditorPostName, _
               , _
               , _ReceiverName, , , , ,
               Document.GUID, , vTag)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FinishDocument()
        Post("CLOSED")
    End Sub

    Private Sub SaveIniSettings()
        Try
            ' Takes the live ribbon and control state into DefaultSettings before writing them, so
            ' the next editor starts with this spelling, toolbar, zoom and control-character
            ' setup; errors are ignored so the close is not blocked.
            _Document.DocumentInfo.DefaultSettings.Spelling = RibbonSpelling.Pressed
            _Document.DocumentInfo.DefaultSettings.QatNames = Me.C1Ribbon1.QatItemNames
            _Document.DocumentInfo.DefaultSettings.Zoom = TextControl.ZoomFactor
            _Document.DocumentInfo.DefaultSettings.ControlChars = TextControl.ControlChars
            _Document.DocumentInfo.DefaultSettings.SaveToIni()
        Catch
        End Try
    End Sub


#Region " FormLoad"

    Private Sub FormTextEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        System.Windows.Forms.Application.EnableVisualStyles()
        ' The stored window position and size are applied before the form is first shown.
        Call LoadSetting_FRMStartLocationSize()
        Me._TextControl.ViewMode = TXTextControl.ViewMode.Web
        Call ModAllgTranNet.TransForm(Me, C1Ribbon1)
        ' The quick access toolbar is rebuilt from fixed items here, after TransForm has run on
        ' the form and ribbon.
        Me.fill_RibbonQat()
        ' From now on the host's messages (INIT) and the address manager's replies arrive.
        If bppost Is Nothing Then bppost = New bp_Runtime.bp_Post
    End Sub

    ''' <summary>
    ''' A close by the host (CloseForm) ends the editor as it is. A close by the user asks about
    ''' unsaved changes first: Yes saves, Cancel keeps the editor open. A new letter is saved by the
    ''' host (SAVEDIALOG_EXIT), so the editor is only hidden until the host closes it. An editor that
    ''' really closes keeps its window and [HighEdit] settings in the ini and tells the host CLOSED.
    ''' </summary>
    Private Sub FormTextEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The question comes up only for a close not started by CloseForm and only when the
        ' document is both changed and dirty.
        If Not _CloseForm AndAlso _Document.DocumentChanged AndAlso _Document.DocumentDirty Then
            Select Case MessageBox.Show("Save changes to " & Convert.ToString(_Document.DocumentInfo.FileName) & "?", "Question", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    ' When Save returns False, and also for No, the close goes on as a normal
                    ' close without saving.
                    If _Document.Save(True) Then
                        e.Cancel = True
                        Me.Hide()
                        Exit Sub
                    End If
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' Layout and ini settings are written before CLOSED is posted, and bppost is dropped last,
        ' so no further posts are handled by this form.
        SaveSetting_FRMStartElemente()
        SaveIniSettings()
        FinishDocument()
        bppost = Nothing
    End Sub

    Private Sub fill_RibbonQat()
        ' Any items already in the toolbar are removed first, so the five fixed items below are
        ' not added twice; each button's click is forwarded to the matching main ribbon item.
        Me.C1Ribbon1.Qat.Items.Clear()
        Dim hstLockQatItems As New Hashtable

        Dim RibbonButton_Exit_Qat As New C1.Win.C1Ribbon.RibbonButton
        hstLockQatItems.Add("RibbonButton_Exit_Qat", RibbonButton_Exit_Qat)
        RibbonButton_Exit_Qat.SmallImage = My.Resources.RibbonButton_Exit_Qat_SmallImage
        AddHandler RibbonButton_Exit_Qat.Click, AddressOf RibbonButton_Exit_Qat_Click
        RibbonButton_Exit_Qat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButton_Exit_Qat)

        Dim RibbonButton_Save_Qat As New C1.Win.C1Ribbon.RibbonButton
        hstLockQatItems.Add("RibbonButton_Save_Qat", RibbonButton_Save_Qat)
        RibbonButton_Save_Qat.SmallImage = My.Resources.RibbonButton_Save_Qat_SmallImage
        AddHandler RibbonButton_Save_Qat.Click, AddressOf RibbonButton_Save_Qat_Click
        RibbonButton_Save_Qat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButton_Save_Qat)

        Dim RibbonMenu_Druck_Qat As New C1.Win.C1Ribbon.RibbonMenu
        hstLockQatItems.Add("RibbonMenu_Druck_Qat", RibbonMenu_Druck_Qat)
        RibbonMenu_Druck_Qat.SmallImage = My.Resources.RibbonMenu_Print_Qat_SmallImage
        RibbonMenu_Druck_Qat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonMenu_Druck_Qat)

        ' The print menu offers the same entries as RibbonMenuDruck by adding its items to the
        ' toolbar menu.
        For Each item As C1.Win.C1Ribbon.RibbonItem In RibbonMenuDruck.Items
            RibbonMenu_Druck_Qat.Items.Add(item)
        Next

        Dim RibbonButton_Redo_Qat As New C1.Win.C1Ribbon.RibbonButton
        hstLockQatItems.Add("RibbonButton_Redo_Qat", RibbonButton_Redo_Qat)
        RibbonButton_Redo_Qat.SmallImage = My.Resources.RibbonButton_Redo_Qat_SmallImage
        AddHandler RibbonButton_Redo_Qat.Click, AddressOf RibbonButton_Redo_Qat_Click
        RibbonButton_Redo_Qat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButton_Redo_Qat)

        Dim RibbonButton_Undo_Qat As New C1.Win.C1Ribbon.RibbonButton
        hstLockQatItems.Add("RibbonButton_Undo_Qat", RibbonButton_Undo_Qat)
        RibbonButton_Undo_Qat.SmallImage = My.Resources.RibbonButton_Undo_Qat_SmallImage
        AddHandler RibbonButton_Undo_Qat.Click, AddressOf RibbonButton_Undo_Qat_Click
        RibbonButton_Undo_Qat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButton_Undo_Qat)
    End Sub

    ''' <summary>
    ''' Builds a Click event naming the main ribbon's Exit item, so HandleRibbonEvents runs the same
    ''' code path as the main ribbon button; senders whose type name lacks RibbonButton are ignored.
    ''' </summary>
    Private Sub RibbonButton_Exit_Qat_Click(sender As Object, e As EventArgs)
        If sender IsNot Nothing Then
            If sender.GetType().Name.ToString().Contains("RibbonButton") Then
                Dim CopyEvent As New C1.Win.C1Ribbon.RibbonEventArgs(
                         Me.RibbonExit,
                         C1.Win.C1Ribbon.RibbonEventType.Click)

                HandleRibbonEvents(C1Ribbon1.Qat, CopyEvent)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same forwarding as the Exit button, here to the main ribbon's Save menu item.
    ''' </summary>
    Private Sub RibbonButton_Save_Qat_Click(sender As Object, e As EventArgs)
        If sender IsNot Nothing Then
            If sender.GetType().Name.ToString().Contains("RibbonButton") Then
                Dim CopyEvent As New C1.Win.C1Ribbon.RibbonEventArgs(
                         Me.RibbonMenuSave,
                         C1.Win.C1Ribbon.RibbonEventType.Click)

                HandleRibbonEvents(C1Ribbon1.Qat, CopyEvent)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same forwarding as the Exit button, here to the main ribbon's Redo item.
    ''' </summary>
    Private Sub RibbonButton_Redo_Qat_Click(sender As Object, e As EventArgs)
        If sender IsNot Nothing Then
            If sender.GetType().Name.ToString().Contains("RibbonButton") Then
                Dim CopyEvent As New C1.Win.C1Ribbon.RibbonEventArgs(
                         Me.RibbonRedo,
                         C1.Win.C1Ribbon.RibbonEventType.Click)

                HandleRibbonEvents(C1Ribbon1.Qat, CopyEvent)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same forwarding as the Exit button, here to the main ribbon's Undo item.
    ''' </summary>
    Private Sub RibbonButton_Undo_Qat_Click(sender As Object, e As EventArgs)
        If sender IsNot Nothing Then
            If sender.GetType().Name.ToString().Contains("RibbonButton") Then
                Dim CopyEvent As New C1.Win.C1Ribbon.RibbonEventArgs(
                         Me.RibbonUndo,
                         C1.Win.C1Ribbon.RibbonEventType.Click)

                HandleRibbonEvents(C1Ribbon1.Qat, CopyEvent)

            End If
        End If
    End Sub

#End Region

#Region "Post"

    Private Sub clsPost_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles bppost.PostReceive

        Dim MustShowEditor As Boolean = False

        ' A post is handled when its DB source is this document's GUID or its receiver subtype
        ' matches AllgTextNetStarter regardless of case; all other posts are left untouched.
        If sDB_Source = Document.GUID Or (sReceiverSubType IsNot Nothing AndAlso _
                                            sReceiverSubType.ToUpper() = "AllgTextNetStarter".ToUpper()) Then

            ' Only INIT does work here, passing sDB_IDList to InitDocumentInfo; HIDE, CLOSE and
            ' SAVE are accepted and do nothing.
            Select Case CType(vTag, String)
                Case "HIDE"
                Case "CLOSE"
                Case "SAVE"
                Case "INIT"
                    _Document.InitDocumentInfo(sDB_IDList)

            End Select

            ' Unlike the check above, this subtype comparison is case-sensitive.
            Select Case sReceiverSubType
                Case "bp_AddressWrapper"
                    Select Case _LastAddressCall
                        Case AddressCallType.Insert
                            InsertAdresse(CStr(vTag), sDB_IDList)

                        Case Else
                            ' For a mail merge the tag names the address source and sDB_IDList the
                            ' entries; the document becomes dirty, mail-merge mode is switched on
                            ' and fields show data or names according to the preview button.
                            _Document.AdressDB = CStr(vTag)
                            _Document.CreateAdressList(sDB_IDList)
                            _Document.SetDocumentDirty(True)
                            UpdateGUI()
                            SetSerienbriefState(True)
                            _Document.TextFelder.ShowFieldContents(RibbonSerienbriefVorschau.Pressed, True)


                    End Select

            End Select

            ' Every handled post, whatever its tag or subtype, is reported back to the sender.
            bSendBack = True
        End If

        If MustShowEditor Then
            ' Setting TopMost briefly and then clearing it lifts the window above other windows
            ' without leaving it always on top.
            Me.TopMost = True
            Me.BringToFront()
            Me.TopMost = False
        End If
    End Sub

#End Region

#Region " Settings Setup/Speichern"

    Private Sub LoadSetting_FRMStartLocationSize()
        Dim strWert As String
        ' The layout string is read from section NetTextEditor, key FRMMain; an empty default
        ' gives LoadSettingStringToForm nothing to apply.
        strWert = ModBpIniNET.Bechwin_Eintrag("NetTextEditor", "FRMMain", "")

        Call ModBpIniNET.LoadSettingStringToForm(Me, strWert)

    End Sub

    Private Sub SaveSetting_FRMStartElemente()
        Dim strWert As String

        ' A minimized window is not stored, so the last stored normal layout stays in the ini.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        strWert = ModBpIniNET.BuildSettingsStringOfForm(Me)
        Call ModBpIniNET.Bechwin_Schreiben("NetTextEditor", "FRMMain", strWert)
    End Sub

#End Region


#Region "Symbole"

    Private Sub InsertSymbol()
        _SelectedSymbol = Document.DocumentInfo.DefaultSettings.LastSymbols.GetCurrentSymbol
        ' Without a current recent symbol nothing is inserted.
        If _SelectedSymbol Is Nothing Then
            'Fehler
        Else
            _TextControl.Focus()
            Dim formattetText As IFormattedText = _TextControl.TextParts.GetItem
            If formattetText IsNot Nothing Then
                ' The font and start position are taken before typing, so the inserted character
                ' can be reselected and the old font restored afterwards.
                Dim vorherigerFont As String = formattetText.Selection.FontName
                Dim vorherigeStart As Integer = formattetText.Selection.Start
                formattetText.Selection.FontName = _SelectedSymbol.FontName
                formattetText.Selection.Text = _SelectedSymbol.Character
                Dim nachherigerStart As Integer = formattetText.Selection.Start
                ' Reselects just the new character for TransformInsertedCharacter: with the caret
                ' at 10, the symbol moves the start to 11, so position 10 with length 1 is
                ' selected, and afterwards the caret returns to 11 with nothing selected.
                _TextControl.Selection.Start = vorherigeStart
                _TextControl.Selection.Length = 1
                ClassCheckboxHandler.TransformInsertedCharacter(_TextControl)
                _TextControl.Selection.Start = nachherigerStart
                _TextControl.Selection.Length = 0
                ' Restoring the font keeps text typed after the symbol in the font used before it.
                formattetText.Selection.FontName = vorherigerFont
            End If
        End If


    End Sub
    Private Sub SetSymbol(FontName As String, Text As String)
        ' Records the given symbol as the most recent one and writes the symbol list and font to
        ' the ini before inserting, so InsertSymbol picks up this symbol as the current one.
        _SelectedSymbol = New ClassSymbol(Text, FontName)
        Document.DocumentInfo.DefaultSettings.LastSymbols.SetRecentSymbol(_SelectedSymbol)
        Document.DocumentInfo.DefaultSettings.SymbolFontName = FontName
        Document.DocumentInfo.DefaultSettings.WriteSymbolsToIni()
        InsertSymbol()
    End Sub
    Private Sub SetSymbol()

        Dim FormChooseSymbol As New FormInsertSymbol(Document.DocumentInfo.DefaultSettings.LastSymbols,
                                                     Document.DocumentInfo.DefaultSettings.SymbolFontName,
                                                     Document.DocumentInfo.DefaultSettings.DefaultSymbols)
        ' A dialog closed without OK leaves the recent list, the ini and the text unchanged; after
        ' OK the gallery is refreshed to show the new recent symbol.
        If FormChooseSymbol.ShowDialog = DialogResult.OK Then
            _SelectedSymbol = FormChooseSymbol.GetSelectedSymbol()
            Document.DocumentInfo.DefaultSettings.LastSymbols.SetRecentSymbol(_SelectedSymbol)
            Document.DocumentInfo.DefaultSettings.SymbolFontName = FormChooseSymbol.GetSelectedFontName()
            Document.DocumentInfo.DefaultSettings.WriteSymbolsToIni()
            InsertSymbol()
            UpdateSymbolGallery()
        End If

    End Sub

#End Region

#Region "Bearbeiten"

    Private Sub PerformImageCheck(imageNew As TXTextControl.Image)
        Try
            Dim g As Graphics = Me.CreateGraphics
            Dim horizontalResolution As Single = g.DpiX
            Dim verticalResolution = g.DpiY
            ' Dots per millimetre: at 96 dpi, 96 / 25.4 gives about 3.78.
            Dim x As Double = horizontalResolution / 25.4
            Dim y As Double = verticalResolution / 25.4
            g.Dispose()

            ' Dividing the size by 15 turns twips into pixels at 96 dpi.
            Dim width As Integer = CInt(imageNew.Size.Width / 15)
            Dim height As Integer = CInt(imageNew.Size.Height / 15)

            ' Example: a 9000 by 6000 size gives 600 by 400; at 100 % scaling with a view limit of
            ' 400 wide and 500 high, quoteX is 0.667 and quoteY 1.25, so both scalings become 67
            ' and the aspect ratio is kept.
            If width * (imageNew.HorizontalScaling / 100) > Me.GetCurrentWidth() * x Or
                height * (imageNew.VerticalScaling / 100) > Me.GetCurrentHeight() * y Then

                Dim quoteX As Double = Me.GetCurrentWidth() * x / width
                Dim quoteY As Double = Me.GetCurrentHeight() * y / height
                Dim quote As Double = Math.Min(quoteX, quoteY)

                imageNew.HorizontalScaling = CInt(quote * 100)
                imageNew.VerticalScaling = CInt(quote * 100)
                Me._TextControl.Focus()
                Me.GetTextControlCurrentSelection().Text = " "
                Me.GetTextControlCurrentSelection().Text = ""
            End If

            Dim exportIndex As New ClassImageFilterIndexTx(Me._TextControl.Images.ExportFilters)
            Dim importIndex As New ClassImageFilterIndexTx(Me._TextControl.Images.ImportFilters)

            ' As a character the image flows with the text; otherwise it floats above the text and
            ' moves with its paragraph.
            If Me._Document.DocumentInfo.DefaultSettings.InsertImagesAsChar Then
                imageNew.InsertionMode = TXTextControl.ImageInsertionMode.AsCharacter
            Else
                imageNew.InsertionMode = TXTextControl.ImageInsertionMode.AboveTheText Or TXTextControl.ImageInsertionMode.MoveWithText
            End If

            ' With WMF conversion off, WMF and BMP sources are exported as PNG and JPG as JPG at
            ' quality 80, while other sources keep their export filter, unlike GetNewImage, which
            ' sends them to PNG.
            If Me._Document.DocumentInfo.DefaultSettings.ConvertImagesToWmf Then
                imageNew.ExportFilterIndex = exportIndex.GetFilterIndex(".wmf")
            Else
                If imageNew.FilterIndex = importIndex.GetFilterIndex(".wmf") Or
                    imageNew.FilterIndex = importIndex.GetFilterIndex(".bmp") Then


                    imageNew.ExportFilterIndex = exportIndex.GetFilterIndex(".png")
                End If
                If imageNew.FilterIndex = importIndex.GetFilterIndex(".jpg") Then
                    imageNew.ExportFilterIndex = exportIndex.GetFilterIndex(".jpg")
                    imageNew.ExportCompressionQuality = 80
                End If

            End If

            ' The image data is stored in the document itself, not as a link to the source file;
            ' any error earlier leaves the image with the settings made before it.
            imageNew.SaveMode = TXTextControl.ImageSaveMode.SaveAsData
        Catch
        End Try

    End Sub

    Public Function ImageOrientation(img As System.Drawing.Image) As ExifOrientations

        'return default

        If Not Array.IndexOf(img.PropertyIdList, OrientationId) > -1 Then

            ' Images without an orientation property report Unknown, which HandleExifImage leaves
            ' unrotated.
            Return ExifOrientations.Unknown

        End If

        ' Only the first byte of the property value is read and cast to ExifOrientations.
        Return CType(img.GetPropertyItem(OrientationId).Value(0), ExifOrientations)

    End Function

    ''' <summary>
    ''' Loads the file and turns it upright by mapping each EXIF orientation to a RotateFlipType;
    ''' TopLeft, Unknown and unlisted values leave the pixels as they are. The caller owns the
    ''' returned bitmap.
    ''' </summary>
    Public Function HandleExifImage(sImageFilePath As String) As Bitmap
        Dim flipRotateTypeExif As RotateFlipType = RotateFlipType.RotateNoneFlipNone
        Dim bmpExif As Bitmap = DirectCast(Bitmap.FromFile(sImageFilePath), Bitmap)
        Select Case ImageOrientation(bmpExif)
            Case ExifOrientations.TopLeft
                flipRotateTypeExif = RotateFlipType.RotateNoneFlipNone
                Exit Select
            Case ExifOrientations.TopRight
                flipRotateTypeExif = RotateFlipType.RotateNoneFlipX
                Exit Select
            Case ExifOrientations.BottomRight
                flipRotateTypeExif = RotateFlipType.Rotate180FlipNone
                Exit Select
            Case ExifOrientations.BottomLeft
                flipRotateTypeExif = RotateFlipType.Rotate180FlipX
                Exit Select
            Case ExifOrientations.LeftTop
                flipRotateTypeExif = RotateFlipType.Rotate270FlipX
                Exit Select
            Case ExifOrientations.RightTop
                flipRotateTypeExif = RotateFlipType.Rotate90FlipNone
                Exit Select
            Case ExifOrientations.RightBottom
                flipRotateTypeExif = RotateFlipType.Rotate90FlipX
                Exit Select
            Case ExifOrientations.LeftBottom
                flipRotateTypeExif = RotateFlipType.Rotate270FlipNone
                Exit Select
        End Select

        ' The bitmap is changed in place; an upright image is not touched.
        If Not flipRotateTypeExif = RotateFlipType.RotateNoneFlipNone Then
            bmpExif.RotateFlip(flipRotateTypeExif)
        End If

        Return bmpExif
    End Function

    Private Function GetNewImage(FileName As String, FilterIndex As Integer) As TXTextControl.Image

        Dim ImageExportIndex As New ClassImageFilterIndexTx(_TextControl.Images.ExportFilters)
        Dim ImageImportIndex As New ClassImageFilterIndexTx(_TextControl.Images.ImportFilters)

        Dim objImage As TXTextControl.Image = Nothing
        Try


            ' Cleared first so a non-raster file leaves no bitmap from an earlier call behind.
            _CacheBitmap = Nothing

            ' Raster files go through EXIF rotation and the control gets the rotated bitmap, which
            ' is kept in _CacheBitmap; a name without an extension goes the file and filter route
            ' below.
            If {".jpg", ".jpeg", ".gif", ".png", ".tif", ".tiff"}.Contains(Path.GetExtension(FileName).ToLower()) Then
                Dim bmpExif As Bitmap = HandleExifImage(FileName)
                objImage = New TXTextControl.Image(bmpExif)
                _CacheBitmap = bmpExif
            Else
                If Path.GetExtension(FileName).ToLower() = ".wmf" Then
                    Try
                        ' A .wmf file holding EMF data is built from the metafile object, a true
                        ' WMF from the file and filter index; if the metafile cannot be opened,
                        ' the file route is tried instead.
                        Dim metafile As New Metafile(FileName)
                        If metafile.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
                            objImage = New TXTextControl.Image(metafile)
                        Else
                            objImage = New TXTextControl.Image(FileName, FilterIndex)
                        End If
                        metafile.Dispose()
                    Catch
                        objImage = New TXTextControl.Image(FileName, FilterIndex)
                    End Try
                Else
                    objImage = New TXTextControl.Image(FileName, FilterIndex)
                End If
            End If

            If Me._Document.DocumentInfo.DefaultSettings.InsertImagesAsChar Then
                objImage.InsertionMode = TXTextControl.ImageInsertionMode.AsCharacter
            Else
                objImage.InsertionMode = TXTextControl.ImageInsertionMode.AboveTheText Or TXTextControl.ImageInsertionMode.MoveWithText
            End If

            ' Export format follows the settings: WMF when conversion is on; otherwise JPG sources
            ' stay JPG at quality 80 and every other source is exported as PNG.
            If Me._Document.DocumentInfo.DefaultSettings.ConvertImagesToWmf Then
                objImage.ExportFilterIndex = ImageExportIndex.GetFilterIndex(".wmf")
            Else
                If objImage.FilterIndex = ImageImportIndex.GetFilterIndex(".wmf") Or
                    objImage.FilterIndex = ImageImportIndex.GetFilterIndex(".bmp") Then

                    objImage.ExportFilterIndex = ImageExportIndex.GetFilterIndex(".png")
                ElseIf objImage.FilterIndex = ImageImportIndex.GetFilterIndex(".jpg") Then
                    objImage.ExportFilterIndex = ImageExportIndex.GetFilterIndex(".jpg")
                    objImage.ExportCompressionQuality = 80
                Else
                    objImage.ExportFilterIndex = ImageExportIndex.GetFilterIndex(".png")
                End If
            End If
        Catch
            ' A file that cannot be loaded as an image hands its load error to the caller.
            If objImage Is Nothing Then Throw
        End Try

        ' Reached only with an image, since a failed load is rethrown; an error after loading is
        ' swallowed and the image keeps the settings made up to that point.
        objImage.SaveMode = TXTextControl.ImageSaveMode.SaveAsData

        Return objImage


    End Function

#End Region


End Class
