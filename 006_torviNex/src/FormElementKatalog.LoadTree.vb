Imports System.ComponentModel
Imports bpEleKatDB
Imports bpEleKatBase.bpEleKat
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports bpEleKatBase
Imports BechFlex
Imports BechFlex.BechGridMain
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization

Partial Public Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm
#Const TestProtokolle = False

    'in Cache stehen im ClassContainer die Elemente - z.B.23456
    'ElementKatalog mit dem Key 100 22 45 66, beinhaltet dann die Elementbezeichnung , die Beschreibung ,die elemente aufruflisten usw..
    Private ElementCache As New Collection

    ''' <summary>
    ''' Loads the element catalogue on a background worker and then fills the tree and detail grids
    ''' on the UI thread. LoadElemente runs in DoWork and either deserializes the whole catalogue
    ''' from the binary cache or reads it from the database, reporting progress to the overlay bar.
    ''' RunWorkerCompleted then calls FillTree. FillTree and RefillTree apply the initial filter and
    ''' the initial GUID and Nummer selection. EleKat, written by the worker, is the shared state
    ''' that the grids, the row-change handler and take_it read afterwards, so none of them can work
    ''' before loading has finished.
    ''' </summary>
    Private WithEvents backgroundWorker1 As BackgroundWorker


    ''' <summary>
    ''' A value above 0 is used directly as the index for RibbonComboBoxFilter and switches the
    ''' filter on. 0 or less leaves the tree in its normal fill. FillTree and RefillTree read it
    ''' through the backing field _InitialFilter.
    ''' </summary>
    Public Property InitialFilter As Integer
    ''' <summary>
    ''' After the tree is filled, this is matched against the GUID column. An empty string skips the
    ''' selection.
    ''' </summary>
    Public Property InitialSelectedGUID As String
    ''' <summary>
    ''' Applied after the GUID selection, so when both are set the row found by Nummer ends up
    ''' selected last.
    ''' </summary>
    Public Property InitialSelectedNummer As String

    ''' <summary>
    ''' Setting a receiver enables both take buttons. take_it posts the XML to this name, so the
    ''' buttons stay unusable until a receiver is known.
    ''' </summary>
    Public Property ReceiverName As String
        Get
            Return _ReceiverName
        End Get
        Set(value As String)
            _ReceiverName = value
            RibbonButtonTake.Enabled = True
            RibbonButtonTakeExit.Enabled = True
        End Set
    End Property

    ''' <summary>
    ''' One settings instance shared by both grids; SetUpGrid assigns it.
    ''' </summary>
    Private _Settings As New ClassSettings

    ''' <summary>
    ''' The overlay starts hidden and is brought to front so that it later shows above the grids.
    ''' The constructor calls this, and every other progress method relies on _ProgressBar already
    ''' existing.
    ''' </summary>
    Private Sub CreateProgressBar()
        _ProgressBar = New ProgressBarOverlay
        Me.Controls.Add(_ProgressBar)
        _ProgressBar.Visible = False
        _ProgressBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Centres the bar in the form: for a form 800 wide and a bar 300 wide, Left = 400 - 150 = 250.
    ''' DoEvents lets the overlay paint before the caller goes on.
    ''' </summary>
    Private Sub StartProgressBar(style As ProgressBarStyle)
        _ProgressBar.Visible = False
        _ProgressBar.Value = 0
        _ProgressBar.Left = Me.Width / 2 - _ProgressBar.Width / 2
        _ProgressBar.Top = Me.Height / 2 - _ProgressBar.Height / 2
        _ProgressBar.Visible = True
        'remember to call this
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Only hides the bar. The value is reset by the next StartProgressBar.
    ''' </summary>
    Private Sub EndProgressBar()
        _ProgressBar.Visible = False
    End Sub

    ''' <summary>
    ''' Reached from ReportProgress through the ProgressChanged handler. DoEvents pumps messages so
    ''' the new value is drawn at once.
    ''' </summary>
    Private Sub SetProgressBarValue(value As Integer)
        _ProgressBar.Value = value
        'remember to call this
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The caption stays on the bar until it is changed again.
    ''' </summary>
    Private Sub SetProgressBarValue(text As String, value As Integer)
        _ProgressBar.Caption = text
        _ProgressBar.Value = value
        'remember to call this
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so LoadElemente must not touch controls. An exception thrown there
    ''' ends up in e.Error of RunWorkerCompleted.
    ''' </summary>
    Private Sub backgroundWorker1_DoWork(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs) Handles backgroundWorker1.DoWork

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        LoadElemente()
    End Sub

    ''' <summary>
    ''' Whether or not loading failed, the tree is filled afterwards from whatever EleKat holds. An
    ''' error message is shown first.
    ''' </summary>
    Private Sub backgroundWorker1_RunWorkerCompleted( _
            ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
            Handles backgroundWorker1.RunWorkerCompleted

        If (e.Error IsNot Nothing) Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
        Else
        End If

        ' 90 is the upper end of the 10 to 90 range given to LoadElementeFromDB, so the bar
        ' continues from where loading stopped.
        SetProgressBarValue(Trt("Fülle Anzeige"), 90)
        FillTree()
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Forwards the worker's percentages, for example the 60 reported before deserializing the
    ''' cache.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged( _
        ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles backgroundWorker1.ProgressChanged

        SetProgressBarValue(e.ProgressPercentage)
    End Sub

    ''' <summary>
    ''' Registers the theme, translates the form and prepares the tabs and progress overlay. A
    ''' failed theme registration is only reported when IsDesignNET returns True.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        If RegisterTheme("QualeviaELEKAT") = False Then
            If IsDesignNET() = True Then
                MsgBox(
                    "Beim Laden des passenden Themes zum Elementkatalog ist ein Feher aufgetreten." & vbCrLf &
                    "Möglicherweise fehlt die datei ""QualeviaELEKAT.c1theme"" im PROGRAMM-Pfad Unterverzeichnis ""Styles""." & vbCrLf &
                    "Oder der Name des Themes in der XML-Datei ""QualeviaELEKAT.c1theme"" differiert von ""QualeviaELEKAT"".",
                    MsgBoxStyle.Information, Trt("torviNex.4.5.2"))
            End If
        End If

        ' The context menu is attached only while TransForm runs, so that call reaches it together
        ' with the form and ribbon. Afterwards the tree has no context menu.
        BechFlexTree.ContextMenuStrip = ContextMenuStripTree
        TransForm(Me, C1Ribbon1)
        BechFlexTree.ContextMenuStrip = Nothing


        ' The detail page starts hidden. BeforeRowColChange adds it back once an element row is
        ' chosen.
        TabControlAnsicht.TabPages.Remove(TabPageDetail)

        CreateProgressBar()

    End Sub

    ''' <summary>
    ''' Sends the selected elements as XML to the receiver. It quietly does nothing when the
    ''' selection is invalid or the first selected row is not a ClassInnerElement.
    ''' </summary>
    Private Sub take_it()
        If bppost Is Nothing Then bppost = New bp_Runtime.bp_Post
        Try
            If BechFlexTree.Selection.IsValid = False Then Exit Sub
            If TypeOf (BechFlexTree.GetElement(BechFlexTree.Selection.r1)).Item Is ClassInnerElement = False Then Exit Sub

            Dim ListInnerElemente As List(Of ClassInnerItem) = New List(Of ClassInnerItem)
            ' The level of the first selected row decides which other selected rows are taken.
            Dim selectedLevel As Integer = BechFlexTree.Rows(BechFlexTree.Selection.r1).Node.Level

            ' In row mode only the cursor row is sent. Otherwise every selected row at the same
            ' node level is sent. Example: rows selected at levels 2, 2 and 3 with r1 at level 2
            ' give two elements.
            If BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
                ListInnerElemente.Add((BechFlexTree.GetElement(BechFlexTree.Selection.r1)).Item)
            Else
                For Each R As Row In BechFlexTree.Rows.Selected
                    ' Rows marked "_DummyNode_" in Kurztext are placeholders and are never sent.
                    ' And evaluates all conditions, not stopping at the first false one.
                    If R.Node.Level = selectedLevel And R.Selected = True And R(BechFlexTree.GetCol("Kurztext")) <> "_DummyNode_" Then
                        ListInnerElemente.Add((BechFlexTree.GetElement(R.Index)).Item)
                    End If
                Next
            End If

            Dim XMLString As String
            XMLString = EleKat.SerializeElementsToXML(ListInnerElemente)

            ' Only the XML string carries data; it is addressed to _ReceiverName.
            bppost.PostSend(bp_Runtime.enumPOST_SenderType.enumPOST_Sender_ApplicationExe, STR_ELEMENTENET, 0, bp_Runtime.enumPOST_ReceiverType.enumPOST_Receiver_ApplicationExe, _ReceiverName, 0, bp_Runtime.enumPOST_MessageType.enumPOST_Message_info, 0, False, Nothing, Nothing, XMLString, 0, False, False)

        Catch ex As Exception
            ' Any failure in selecting, serializing or posting ends here with a message box, and
            ' nothing is sent.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares both grids and builds the drop-down editors for the Einheit, KG276, KG276_2018 and
    ''' Preis columns. Each table is loaded with Laden before its combo is bound.
    ''' </summary>
    Private Sub SetUpGrid()

        BechFlexTree.SetUpGrid()
        BechFlexDetail.SetUpGrid()

        BechFlexTree.Settings = _Settings
        BechFlexDetail.Settings = _Settings
        ' The clipboard object is created once and shared by both grids, so cut and paste works
        ' across them.
        If clsClip Is Nothing Then clsClip = New bp_Runtime.bp_Clip
        BechFlexTree.clsClip = clsClip
        BechFlexDetail.clsClip = clsClip

        BechFlexDetail.Cols(BechFlexDetail.GetCol("Einheit")).Editor = _C1ComboDimension
        _Dimensionen = New ClassElementKatalog_DB_Dimensionen
        _Dimensionen.Laden()
        _C1ComboDimension = New C1Combo
        Me.Controls.Add(_C1ComboDimension)
        _C1ComboDimension.DataSource = _Dimensionen.Contents
        For i As Integer = 0 To _C1ComboDimension.Columns.Count - 1
            ' InStr is 1-based and returns 0 when the text is absent. A caption "Dimension" gives
            ' 1 and stays visible, while "ID" gives 0 and is hidden.
            If InStr(_C1ComboDimension.Columns(i).Caption, "Dim") <= 0 Then
                _C1ComboDimension.Splits(0).DisplayColumns(i).Visible = False
            End If

        Next
        _C1ComboDimension.DropDownWidth = 220
        _C1ComboDimension.MaxDropDownItems = 10
        _C1ComboDimension.DisplayMember = "Dimension"
        ' LimitToList False lets the user type a unit that is not in the list.
        _C1ComboDimension.LimitToList = False
        BechFlexDetail.Cols("Einheit").Editor = _C1ComboDimension

        _Din276_06 = New ClassElementKatalog_DB_D276_06
        _Din276_06.Laden()
        _C1ComboDin276_06 = New C1Combo
        Me.Controls.Add(_C1ComboDin276_06)
        _C1ComboDin276_06.DataSource = _Din276_06.Contents
        For i As Integer = 0 To _C1ComboDin276_06.Columns.Count - 1
            ' Only DINNummer, Bezeichnung and MWSt stay visible. Their widths add up to 70 + 164 +
            ' 40 = 274, which fits the drop-down width of 300.
            Select Case _C1ComboDin276_06.Columns(i).Caption
                Case "DINNummer"
                    _C1ComboDin276_06.Splits(0).DisplayColumns(i).Width = 70
                Case "Bezeichnung"
                    _C1ComboDin276_06.Splits(0).DisplayColumns(i).Width = 164
                Case "MWSt"
                    _C1ComboDin276_06.Splits(0).DisplayColumns(i).Width = 40
                Case Else
                    _C1ComboDin276_06.Splits(0).DisplayColumns(i).Visible = False
            End Select
        Next
        _C1ComboDin276_06.DropDownWidth = 300
        _C1ComboDin276_06.MaxDropDownItems = 10
        _C1ComboDin276_06.DisplayMember = "DINNummer"
        _C1ComboDin276_06.LimitToList = False
        BechFlexDetail.Cols("KG276").Editor = _C1ComboDin276_06

        _Din276_18 = New ClassElementKatalog_DB_D276_18
        _Din276_18.Laden()
        _C1ComboDin276_18 = New C1Combo
        Me.Controls.Add(_C1ComboDin276_18)
        _C1ComboDin276_18.DataSource = _Din276_18.Contents
        ' Same layout as the 2006 combo, but bound to the 2018 table and to column KG276_2018.
        For i As Integer = 0 To _C1ComboDin276_18.Columns.Count - 1
            Select Case _C1ComboDin276_18.Columns(i).Caption
                Case "DINNummer"
                    _C1ComboDin276_18.Splits(0).DisplayColumns(i).Width = 70
                Case "Bezeichnung"
                    _C1ComboDin276_18.Splits(0).DisplayColumns(i).Width = 164
                Case "MWSt"
                    _C1ComboDin276_18.Splits(0).DisplayColumns(i).Width = 40
                Case Else
                    _C1ComboDin276_18.Splits(0).DisplayColumns(i).Visible = False
            End Select
        Next
        _C1ComboDin276_18.DropDownWidth = 300
        _C1ComboDin276_18.MaxDropDownItems = 10
        _C1ComboDin276_18.DisplayMember = "DINNummer"
        _C1ComboDin276_18.LimitToList = False
        BechFlexDetail.Cols("KG276_2018").Editor = _C1ComboDin276_18

        ' This combo gets no data source here, only layout and its binding to the Preis column.
        _C1ComboPreise = New C1Combo
        Me.Controls.Add(_C1ComboPreise)
        _C1ComboPreise.DropDownWidth = 220
        _C1ComboPreise.MaxDropDownItems = 3
        _C1ComboPreise.DisplayMember = "Preis"
        _C1ComboPreise.LimitToList = False
        BechFlexDetail.Cols("Preis").Editor = _C1ComboPreise
    End Sub

    ''' <summary>
    ''' Returns False when DateiVorhandenOrStruktur returns 1 for the element database. In that case
    ''' LoadElemente skips the cache, and the cache file is deleted first, with any delete failure
    ''' ignored. In every case the cache database is then checked against its own structure file.
    ''' </summary>
    Private Function CheckIfKatalogExistsAndCreate() As Boolean

        CheckIfKatalogExistsAndCreate = True

        Dim LocalKatDB As New cBaseElementKatalog_Elemente
        If FunktionenNET.DateiVorhandenOrStruktur(LocalKatDB.FullDatabaseName, "ELKAT_Net_Struktur.bp3db") = 1 Then
            CheckIfKatalogExistsAndCreate = False
            Try
                ' Delete a file by using File class static method...
                ' Use a try block to catch IOExceptions, to 
                ' handle the case of the file already being 
                ' opened by another process. 
                System.IO.File.Delete(New cBaseElkat_Cache().FullDatabaseName)
            Catch ex As Exception

            End Try

        End If
        Dim LocalCache As New cBaseElkat_Cache
        FunktionenNET.DateiVorhandenOrStruktur(LocalCache.FullDatabaseName, "ELKAT_Net_Cache_Struktur.bp3db")

    End Function

    ''' <summary>
    ''' Runs on the worker thread. It starts from a fresh catalogue and replaces it from the cache
    ''' when one is returned. If the cache stream is Nothing, even after a True check, it falls back
    ''' to the database.
    ''' </summary>
    Private Sub LoadElemente()

        EleKat = New ClassElementKatalog
        Dim ms As MemoryStream = Nothing
        If CheckIfKatalogExistsAndCreate() = True Then
            ms = ClassElementeDBAccess.LoadElementeCache
        End If

        If ms Is Nothing = False Then
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            backgroundWorker1.ReportProgress(60)
            ' The deserialized object replaces EleKat as a whole, including its ElementCache.
            EleKat = formatter.Deserialize(ms)
            ms.Close()
        Else

            ' Progress from the database load is scaled into 10 to 90.
            EleKat.LoadElementeFromDB(backgroundWorker1, 10, 90)
        End If
        '
        ElementCache = EleKat.ElementCache

    End Sub

    Private Delegate Sub delegateRefillTree(ByVal pBringToFront As Boolean, ByVal pSingelSelectModus As Boolean)
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it queues itself with BeginInvoke and
    ''' returns without waiting.
    ''' </summary>
    Private Sub RefillTree(pBringToFront As Boolean, pSingelSelectModus As Boolean)
        If BechFlexTree.InvokeRequired = True Then
            Dim del As New delegateRefillTree(AddressOf RefillTree)
            BechFlexTree.BeginInvoke(del, New Object() {pBringToFront, pSingelSelectModus})
        Else
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.Activate()

            ' The filter is reapplied only when it differs from the current one. Example:
            ' _InitialFilter 2, combo at index 2 and toggle pressed makes this false, so the
            ' ElseIf refills normally. With the toggle unpressed and no initial filter, nothing is
            ' refilled.
            If _InitialFilter > 0 And (_InitialFilter <> RibbonComboBoxFilter.SelectedIndex Or RibbonToggleButtonFilter.Pressed = False) Then
                RibbonComboBoxFilter.SelectedIndex = _InitialFilter
                RibbonToggleButtonFilter.Pressed = True
                SetFilter()
            ElseIf RibbonToggleButtonFilter.Pressed = True Then
                BechFlexTree.FillNormal()
            End If

            If _InitialSelectedGUID <> "" Then
                SelectElementInTree(_InitialSelectedGUID)
            End If
            If _InitialSelectedNummer <> "" Then
                SelectElementInTreeByNummer(_InitialSelectedNummer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must run after LoadElemente, because both grids receive EleKat and the images before any
    ''' fill.
    ''' </summary>
    Private Sub FillTree()

        BechFlexTree.Images = ImageListElementKatalog
        BechFlexTree.ElementKatalog = EleKat

        BechFlexDetail.Images = ImageListElementKatalog
        BechFlexDetail.ElementKatalog = EleKat

        If _InitialFilter > 0 Then
            RibbonComboBoxFilter.SelectedIndex = _InitialFilter
            RibbonToggleButtonFilter.Pressed = True
            SetFilter()
        Else
            BechFlexTree.FillNormal()
        End If

        If _InitialSelectedGUID <> "" Then
            SelectElementInTree(_InitialSelectedGUID)
        End If
        If _InitialSelectedNummer <> "" Then
            SelectElementInTreeByNummer(_InitialSelectedNummer)
        End If
    End Sub

    Private Sub SelectElementInTree(GUID As String)
        ' The tree tab is activated first so the found row is visible.
        TabControlAnsicht.SelectedIndex = 1
        Dim intRow As Integer = -1
        Dim intColumn As Integer = BechFlexTree.Cols("GUID").Index
        'im ersten Suchschritt den Knoten suchen
        intRow = BechFlexTree.FindRow(GUID, 0, intColumn, True, True, False)
        'wenn gefunden expandieren und Zeile anzeigen
        If intRow > -1 Then
            ' EnsureVisible expands the parent nodes, so a row inside a collapsed branch still
            ' becomes visible.
            BechFlexTree.Rows(intRow).Node.EnsureVisible()
            If BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
                BechFlexTree.Row = intRow
            Else
                BechFlexTree.Rows(intRow).Selected = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same steps as SelectElementInTree, but matched against the Nummer column.
    ''' </summary>
    Private Sub SelectElementInTreeByNummer(Nummer As String)
        TabControlAnsicht.SelectedIndex = 1

        Dim intRow As Integer = -1
        Dim intColumn As Integer = BechFlexTree.Cols("Nummer").Index

        'im ersten Suchschritt den Knoten suchen
        intRow = BechFlexTree.FindRow(Nummer, 0, intColumn, True, True, False)

        'wenn gefunden expandieren und Zeile anzeigen
        If intRow > -1 Then
            BechFlexTree.Rows(intRow).Node.EnsureVisible()
            If BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
                BechFlexTree.Row = intRow
            Else
                BechFlexTree.Rows(intRow).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The work is skipped while Redraw is off, but the ribbon buttons are always updated at the
    ''' end.
    ''' </summary>
    Private Sub BechFlexTree_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles BechFlexTree.BeforeRowColChange
        If Me.BechFlexTree.Redraw Then
            Dim intColIndex As Integer = BechFlexTree.Cols.Item("GUID").Index

            If TabControlAnsicht.SelectedIndex = 1 Then
                If TabControlDetail.TabPages.Contains(TabPageSubDetail) Then TabControlDetail.TabPages.Remove(TabPageSubDetail)

                ' Rows with an empty GUID are skipped. For an element, the details are filled,
                ' while ClassInnerPosition items are left alone. Lookup errors are swallowed.
                If BechFlexTree(e.NewRange.r1, intColIndex) <> "" Then
                    Try
                        If TypeOf (EleKat.GetContainer(BechFlexTree(e.NewRange.r1, intColIndex))).Item Is ClassInnerElement Then
                            If TypeOf (EleKat.GetContainer(BechFlexTree(e.NewRange.r1, intColIndex))).Item Is ClassInnerPosition Then

                            Else
                                fillDetails(BechFlexTree(e.NewRange.r1, intColIndex))
                            End If
                        End If
                    Catch
                    End Try
                End If
            Else
                'Elemente
                If e.NewRange.r1 > 0 AndAlso TabControlAnsicht.TabPages.Count = 1 Then
                    If TypeOf (EleKat.GetContainer(BechFlexTree(e.NewRange.r1, intColIndex))).Item Is ClassInnerElement Then
                        If TypeOf (EleKat.GetContainer(BechFlexTree(e.NewRange.r1, intColIndex))).Item Is ClassInnerPosition Then

                        Else
                            TabControlAnsicht.TabPages.Add(TabPageDetail)
                        End If
                    End If
                End If
            End If


            Try
                ' The newly chosen row gets its active image.
                If e.NewRange.r1 > -1 Then BechFlexTree.setNodeImage((EleKat.GetContainer(BechFlexTree(e.NewRange.r1, intColIndex))).Item, BechFlexTree.Rows(e.NewRange.r1).Node, True)
            Catch
            End Try

            Try
                ' The old row is reset only if it still exists, since rows may have been removed
                ' since it was chosen.
                If e.OldRange.r1 > -1 And BechFlexTree.Rows.Count > e.OldRange.r1 Then BechFlexTree.setNodeImage((EleKat.GetContainer(BechFlexTree(e.OldRange.r1, intColIndex))).Item, BechFlexTree.Rows(e.OldRange.r1).Node, False)
            Catch
            End Try
        End If

        enableRibbonButtonsTree()
    End Sub

    ''' <summary>
    ''' Enables all eight editing buttons, including new position and new heading.
    ''' </summary>
    Private Sub enableRibbonButtonsDetail()
        RibbonButtonNeuePosition.Enabled = True
        RibbonButtonNeuesElement.Enabled = True
        RibbonButtonNeueUeberschrift.Enabled = True
        RibbonButtonCut.Enabled = True
        RibbonButtonPaste.Enabled = True
        RibbonButtonDelete.Enabled = True
        RibbonButtonSaveNewElement.Enabled = True
        RibbonButtonPasteNew.Enabled = True
    End Sub

    ''' <summary>
    ''' While the filter is on, the editing buttons are disabled. New position and new heading are
    ''' always off in the tree view.
    ''' </summary>
    Private Sub enableRibbonButtonsTree()
        If RibbonToggleButtonFilter.Pressed = True Then
            RibbonButtonCut.Enabled = False
            RibbonButtonPaste.Enabled = False
            RibbonButtonDelete.Enabled = False
            RibbonButtonSaveNewElement.Enabled = False
            RibbonButtonNeuesElement.Enabled = False
            RibbonButtonPasteNew.Enabled = False
        Else
            RibbonButtonCut.Enabled = True
            RibbonButtonPaste.Enabled = True
            RibbonButtonDelete.Enabled = True
            RibbonButtonSaveNewElement.Enabled = True
            RibbonButtonNeuesElement.Enabled = True
            RibbonButtonPasteNew.Enabled = True
        End If
        RibbonButtonNeuePosition.Enabled = False
        RibbonButtonNeueUeberschrift.Enabled = False
    End Sub

End Class
