Partial Public Class frmStart
	Inherits C1.Win.C1Ribbon.C1RibbonForm

    ' Last open splitter distances of the summary grid, the project tree and the active bar.
    Private fr, fs, ft As Integer

#Region "Properties"

    Public Property bShowNumericEditor() As Boolean
        Get
            Return mvarbShowNumericEditor
        End Get
        Set(ByVal value As Boolean)
            mvarbShowNumericEditor = value
        End Set
    End Property

    ''' <summary>
    ''' Switching it off takes the highlight off the current row at once; switching it on
    ''' highlights from the next change of row.
    ''' </summary>
    Public Property AktuelleZeileHervorheben() As Boolean
        Get
            Return _AktuelleZeileHervorheben
        End Get
        Set(ByVal value As Boolean)
            If value <> _AktuelleZeileHervorheben Then
                If value = False Then
                    zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                End If
                _AktuelleZeileHervorheben = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The number of entries of the recent works menu; a new number rebuilds the menu.
    ''' </summary>
    Public Property MaxLetzteArbeiten() As Integer
        Get
            Return _maxLetzteArbeiten
        End Get
        Set(ByVal value As Integer)
            _maxLetzteArbeiten = value
            init_mnuLASTFIVE()
            Fill_mnuLASTFIVE()
        End Set
    End Property

    ''' <summary>
    ''' True while the element window fills itself from the current row.
    ''' </summary>
    Private ReadOnly Property IsFillingFrmElemente() As Boolean
        Get
            Return frmElementDetails IsNot Nothing AndAlso frmElementDetails.IsFilling
        End Get
    End Property

#End Region

#Region "Load and close"

    Private Sub frmStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        locFromLoad = True
        _Kundennummer = GetKundenNummer()
        ' A call from the start menu passes its action and ids on the command line; frmStart_Shown runs it.
        fill_StartmenueDirectaufrufParams(Command(), _StartmenueDirektaufrufKonstante, _StartmenueDirektaufrufSTRUKTURID, _StartmenueDirektaufrufPRJID,
                                          _StartmenueDirektaufrufPRJNR, _StartmenueDirektaufrufBKBNETID, _StartmenueDirektaufrufBKBNETBEZ)

        entsperrFarbeFlexProj = Color.FromArgb(221, 231, 242)
        entsperrFarbeFlexLos = Color.FromArgb(231, 238, 247)
        entsperrFarbeFlexBauteil = Color.FromArgb(241, 245, 251)
        vglSpaltenFarbeFlex = Color.Blue
        vglSpaltenFarbeFlexAlternate = Color.DarkCyan
        vglSpaltenFarbeFlexAKTUELLE = Color.DarkRed
        colorUeberschriftenLabelGridsBackColor = SystemColors.ControlDark
        colorUeberschriftenLabelGridsForeColor = SystemColors.ControlLightLight
        fontWINGDINGS = New Font("Wingdings", C1FlexGridClassicDetail.Font.Size)
        Dim borderNormal = C1FlexGridClassicDetail.Styles.Normal.Border
        _BorderStandard_C1FlexGridClassicDetail = New clsBorderProperties With {.Color = borderNormal.Color, .BorderDir = borderNormal.Direction, .BorderStyle = borderNormal.Style}
        lastRowsCollectionSelectedLast = New Collections.Generic.Dictionary(Of Integer, Integer)
        ' No preset column layout: without a stored one the grid keeps the columns init_Flex builds.
        sC1FlexGridClassicDetailSpalten_Voreinstellung = ""
        _FlexNumericEditor = New FlexNumericEditor(C1FlexGridClassicDetail)

        ' The options that the options dialog writes.
        getZeileHervorhebenFromINI()
        _AktuelleZeileHervorheben = CBool(Bechwin_Eintrag(GlobalAppName, "AktuelleZeileHervorheben", -1))
        ShowVergleichsprojekteImTVProjekt = CBool(Bechwin_Eintrag(GlobalAppName, "ShowVergleichsprojekte", 0))
        _EPAnpassenBeiEingabeGPSCHAETZ = CBool(Bechwin_Eintrag(GlobalAppName, "EPAnpassenBeiEingabeGPSCHAETZ", 0))
        colOfMnuLetzteArbeiten = New Collection
        _maxLetzteArbeiten = CInt(Bechwin_Eintrag(GlobalAppName, "MaxLASTFIVEAnz", "10"))

        ' Messages of the other programs (element catalogue, AVA, project control ...) arrive here.
        clsPost = New bp_Runtime.bp_Post

        TransForm(Me, C1Ribbon1)
        fill_imlBtnProFilter()
        fill_cmbProFilter("", True)
        init_FlexBudgetPuffer()
        fill_FlexBudgetPuffer()
        Button1_Click(Me, EventArgs.Empty)
        ' A call from the start menu opens on its project and, when it names one, its estimate.
        If _StartmenueDirektaufrufPRJID > 0 Then waehleSchaetzung(_StartmenueDirektaufrufPRJID, _StartmenueDirektaufrufBKBNETID)
        fill_RibbonQat()
        init_mnuLASTFIVE()
        fill_TSCBMoveTo()
        ' The grid's context items that the code looks up by name; the colour markers get their
        ' entries from the ribbon's menu.
        Dim popmnuFarbmerkerSetzen As New ToolStripMenuItem With {.Name = "popmnuFarbmerkerSetzen", .Text = Trt("Farbmerker setzen")}
        Dim popmnuKG700ProzentualZuKG300KG400 As New ToolStripMenuItem With {.Name = "popmnuKG700ProzentualZuKG300KG400", .Text = Trt("KG 700 prozentual zu KG 300/400"), .Visible = False}
        Dim popmnuPreisWahl As New ToolStripMenuItem With {.Name = "popmnuPreisWahl", .Text = Trt("Einheitspreis wählen"), .Visible = False}
        AddHandler popmnuKG700ProzentualZuKG300KG400.Click, AddressOf popmnuKG700ProzentualZuKG300KG400_Click
        AddHandler popmnuPreisWahl.Click, AddressOf popmnuPreisWahl_Click
        ContextMenuFlexDetail.Items.AddRange(New ToolStripItem() {popmnuFarbmerkerSetzen, popmnuKG700ProzentualZuKG300KG400, popmnuPreisWahl})
        CreateSubMenusFor_popmnuFarbmerkerSetzen()
        If bIstEntwicklungNET() Then CreateRibbonButtonSmiley()
        LoadSetting_FRMStartLocationSize()
    End Sub

    Private Sub frmStart_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim nRet As Integer = 0
        projektSpeichern(False, nRet, False, True)
        ' -4: the question to save the project was cancelled.
        If nRet = -4 Then
            e.Cancel = True
            Exit Sub
        End If
        SaveSetting_FRMStartLocationSize()
        DestroyTranslateServer()
        If _FlexNumericEditor IsNot Nothing Then _FlexNumericEditor.CallBeforeDispose()
        clsPost = Nothing
        clsClip = Nothing
        clsMassen = Nothing
        clsStammtexte = Nothing
        clsBaudaten = Nothing
    End Sub

#End Region

#Region "Drop, project filter, imports, quantities and standard texts"

    ''' <summary>
    ''' Drops rows of this or another estimate (the KPLDragAndDrop payload of a drag or of a paste)
    ''' on the row under the point: each row goes under the parent that getCorrectParent gives
    ''' for it, moved within the estimate, copied from another; a row without a parent stays.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_DragDrop(sender As Object, e As DragEventArgs) Handles C1FlexGridClassicDetail.DragDrop
        If e Is Nothing Then Exit Sub
        Dim astr As String = Nothing
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then astr = TryCast(e.Data.GetData(DataFormats.StringFormat), String)
        If astr Is Nothing OrElse Not astr.Contains("<KPLDragAndDrop>") Then
            DropAusQuelle(e, astr)
            Exit Sub
        End If
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub

        Dim xs1 As New System.Xml.Serialization.XmlSerializer(GetType(clsKPLDragAndDrop))
        Dim xtr1 As New System.Xml.XmlTextReader(astr, System.Xml.XmlNodeType.Document, New System.Xml.XmlParserContext(Nothing, Nothing, Nothing, System.Xml.XmlSpace.None))
        xtr1.XmlResolver = Nothing
        Dim oKPLDragAndDropCache As clsKPLDragAndDrop = CType(xs1.Deserialize(xtr1), clsKPLDragAndDrop)
        If oKPLDragAndDropCache Is Nothing Then Exit Sub
        Dim oKPLDragAndDrop As cKPLDragAndDrop = CType(oKPLDragAndDropCache.Items(0), cKPLDragAndDrop)
        If oKPLDragAndDrop Is Nothing Then Exit Sub

        ' The row under the drop point (screen coordinates, as DragOver reads them).
        Dim pt As Point = C1FlexGridClassicDetail.PointToClient(New Point(e.X, e.Y))
        Dim row As Integer = C1FlexGridClassicDetail.HitTest(pt.X, pt.Y).Row
        If row < C1FlexGridClassicDetail.FixedRows OrElse row > C1FlexGridClassicDetail.Rows - 1 Then Exit Sub
        Dim KoBKBNetZiel As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        Dim KoBKBNetDetailZiel As cKoBKBNetDetail = CType(KoBKBNetZiel.KoBKBNetDetailCol(C1FlexGridClassicDetail.get_RowData(row)), cKoBKBNetDetail)
        If KoBKBNetDetailZiel Is Nothing Then Exit Sub

        ' The estimate that the rows come from is loaded when it is not the current one.
        Dim KoBKBNetQuelle As cKoBKBNet = KoBKBNetZiel
        If oKPLDragAndDrop.ProID <> KoProjektAktuell.ID OrElse oKPLDragAndDrop.KoID <> KoBKBNetZiel.ID Then
            Dim KoProjektQuelle As New cKoProjekt
            KoProjektQuelle.ID = oKPLDragAndDrop.ProID
            KoProjektQuelle.Laden(oKPLDragAndDrop.KoID)
            If KoProjektQuelle.ID > 0 AndAlso KoProjektQuelle.KoBKBNetCol IsNot Nothing AndAlso KoProjektQuelle.KoBKBNetCol.Count = 1 Then
                KoBKBNetQuelle = CType(KoProjektQuelle.KoBKBNetCol.Item(1), cKoBKBNet)
                KoBKBNetQuelle.Laden()
            Else
                Exit Sub
            End If
        End If
        ' Rows of another estimate are copied, as DragOver offers them.
        Dim bMove As Boolean = e.Effect = DragDropEffects.Move AndAlso KoBKBNetQuelle Is KoBKBNetZiel

        Dim KoBKBNetDetailNeu As cKoBKBNetDetail = Nothing
        StartCursorAnimation(False)
        Try
            For Each sDetailID As String In oKPLDragAndDrop.DetailIDList.Split(","c)
                Dim KoBKBNetDetailQuelle As cKoBKBNetDetail = CType(KoBKBNetQuelle.KoBKBNetDetailCol("D" & sDetailID), cKoBKBNetDetail)
                Dim KoBKBNetDetailParent As cKoBKBNetDetail = getCorrectParent(KoBKBNetDetailZiel, KoBKBNetDetailQuelle)
                If KoBKBNetDetailParent Is Nothing Then Continue For
                ' Dropped on its new parent the row goes after the parent's last child, dropped
                ' beside a row it goes after that row.
                Dim KoBKBNetDetailPrecessor As cKoBKBNetDetail = KoBKBNetDetailZiel
                If KoBKBNetDetailParent.ID = KoBKBNetDetailZiel.ID Then
                    KoBKBNetDetailPrecessor = KoBKBNetZiel.GetDetailWithMAXLfdNrOfParent(KoBKBNetDetailParent)
                End If
                Dim lPrecessorID As Integer = 0
                Dim lSuccessorID As Integer = 0
                If KoBKBNetDetailPrecessor IsNot Nothing Then
                    lPrecessorID = KoBKBNetDetailPrecessor.ID
                    Dim KoBKBNetDetailSuccessor As cKoBKBNetDetail = KoBKBNetZiel.GetNachbarNext(KoBKBNetDetailPrecessor)
                    If KoBKBNetDetailSuccessor IsNot Nothing Then lSuccessorID = KoBKBNetDetailSuccessor.ID
                End If
                If bMove Then
                    KoBKBNetZiel.moveAst(KoBKBNetDetailQuelle, KoBKBNetDetailParent, lPrecessorID, lSuccessorID)
                    KoBKBNetDetailNeu = KoBKBNetDetailQuelle
                Else
                    KoBKBNetDetailNeu = KoBKBNetZiel.copyAst(KoBKBNetDetailQuelle, KoBKBNetDetailParent, lPrecessorID, lSuccessorID, False, True)
                End If
            Next
            KoBKBNetZiel.NewCalcAll("GPBUDGET", False)
            KoBKBNetZiel.NewCalcAll("GPSCHAETZ", False)
        Finally
            EndCursorAnimation()
        End Try
        ' Cut rows that have been moved are not pasted a second time.
        If bMove Then MOVEorCOPY = ""
        fillFlex(True, KoBKBNetDetailNeu, True)
        RefreshFlex(True)
    End Sub

    ''' <summary>
    ''' The drops of the sources that DragOver takes besides rows: master texts dragged from the
    ''' browser (the clip's drag area names them, "LBS") and SIRADOS building data (MDI text) go to
    ''' the row under the point.
    ''' </summary>
    Private Sub DropAusQuelle(e As DragEventArgs, astr As String)
        If clsClip Is Nothing Then clsClip = New bp_Runtime.bp_Clip
        Dim bLBS As Boolean = clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.CLIP_SYS) = "LBS"
        If Not bLBS AndAlso (astr Is Nothing OrElse CheckDragCache(astr) <> "MDI") Then Exit Sub
        Dim pt As Point = C1FlexGridClassicDetail.PointToClient(New Point(e.X, e.Y))
        Dim row As Integer = C1FlexGridClassicDetail.HitTest(pt.X, pt.Y).Row
        If row >= C1FlexGridClassicDetail.FixedRows Then C1FlexGridClassicDetail.Row = row
        If bLBS Then
            RaiseEvent StammtextPositionenAdded()
            clsClip.Clear(bp_Runtime.enumCLIP_DeleteArea.BP_CLIP_DELETE_OLE)
        Else
            AddSiradosBaudatenPositionen(astr)
        End If
    End Sub

    ''' <summary>
    ''' The project filter dialog with the filter list of the combo and the structure filter; what
    ''' it gives back is set and the project tree refilled.
    ''' </summary>
    Private Sub btnProFilter_Click(sender As Object, e As EventArgs) Handles btnProFilter.Click
        Dim tmpString As String = ""
        For Each objProNrText As Object In cmbProFilter.Items
            tmpString &= objProNrText.ToString() & Chr(158)
        Next
        Dim dlgProjFilt As New frmProjektfilter(bProFilterIsOn, tmpString, cmbProFilter.SelectedIndex, _HutStrukturID)
        dlgProjFilt.ShowDialog()
        ' -1: cancelled; no filter at all: the window was closed.
        If dlgProjFilt.ChoosenStrukturID < 0 OrElse dlgProjFilt.ChoosenFilter Is Nothing Then Exit Sub

        _HutStrukturID = dlgProjFilt.ChoosenStrukturID
        If _HutStrukturID > 0 Then
            lblHutStrukturBez.Text = " " & Trt("Strukturwahl:") & " " & GetHutBezeichnung(_HutStrukturID)
        End If
        TabPageProjekte_Resize(Me, EventArgs.Empty)
        ' The combo offers the stored list again, on the chosen filter; Enter applies it.
        fill_cmbProFilter(dlgProjFilt.ChoosenFilter, True)
        cmbProFilter_KeyUp(cmbProFilter, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Picks the structure whose projects the tree shows (its top node "Projektorganisation"
    ''' shows all), shows it above the tree and refills the tree.
    ''' </summary>
    Private Sub RibbonButtonStrukturfilterKPLStartBearbeiten2_Click(sender As Object, e As EventArgs) Handles RibbonButtonStrukturfilterKPLStartBearbeiten2.Click
        Dim strukturIDReturn As New BPStrukturIdReturn.clsStrukturIdReturn
        If _HutStrukturID > 0 Then strukturIDReturn.StrukturID = _HutStrukturID
        strukturIDReturn.NoMessage = True
        strukturIDReturn.Start_Struktur_Auswahl()
        If Not strukturIDReturn.OK_Pressed Then Exit Sub
        _HutStrukturID = strukturIDReturn.StrukturID
        If GetHutBezeichnung(_HutStrukturID) = Trt("Projektorganisation") Then _HutStrukturID = 0
        If _HutStrukturID > 0 Then
            lblHutStrukturBez.Text = " " & Trt("Strukturwahl:") & " " & GetHutBezeichnung(_HutStrukturID)
        End If
        TabPageProjekte_Resize(Me, EventArgs.Empty)
        mnuAktualisierenProjektbaum_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Switches the structure filter off: the tree shows the projects of every structure again.
    ''' </summary>
    Private Sub btnDelStrukturfilter_Click(sender As Object, e As EventArgs) Handles btnDelStrukturfilter.Click
        _HutStrukturID = 0
        TabPageProjekte_Resize(Me, EventArgs.Empty)
        mnuAktualisierenProjektbaum_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Import from AMADEUS: each chosen XML file becomes an estimate of the project it names (the
    ''' import creates the project when its number is new); the tree then shows the last estimate
    ''' made, as mnuAusBKI_Click does.
    ''' </summary>
    Private Sub AusAMADEUSDatex_Click(sender As Object, e As EventArgs) Handles AusAMADEUSDatex.Click
        Dim iNeueSchaetzung As Integer = 0
        For Each sFileAMADEUS As String In clsAMADEUSImport.ShowAMADEUSProjektBrowser()
            If IO.File.Exists(sFileAMADEUS) = False Then Continue For
            Try
                StartCursorAnimation(False)
                Dim iSchaetzung As Integer = clsAMADEUSImport.CreateSchaetzungFromAMADEUSXMLStr(clsAMADEUSImport.GetAMADEUSXMLStr(sFileAMADEUS))
                If iSchaetzung > 0 Then iNeueSchaetzung = iSchaetzung
            Catch ex As Exception
                EndCursorAnimation()
                MsgBox(Trt("Fehler beim Erstellen einer Schätzung aus AMADEUS!") & vbCrLf & ex.Message, vbInformation Or vbSystemModal, Trt("AMADEUS Import"))
            Finally
                EndCursorAnimation()
            End Try
        Next

        If iNeueSchaetzung > 0 Then
            Dim oBKBNet As New cBaseBKBNet With {.ID = iNeueSchaetzung}
            oBKBNet.Laden()
            zeigeImportierteSchaetzung(oBKBNet.ProjektID, iNeueSchaetzung)
        End If
    End Sub

    ''' <summary>
    ''' A new estimate of the current project from the LVs of a project: the dialog of
    ''' erstelleSchaetzungAusLVs offers the project's own LVs and lets the user choose others; the
    ''' tree then shows the new estimate.
    ''' </summary>
    Private Sub mnuAusLVsInNeueSchaetzung_Click(sender As Object, e As EventArgs) Handles mnuAusLVsInNeueSchaetzung.Click
        If KoProjektAktuell Is Nothing Then Exit Sub
        Dim bAktivSetzen As Boolean = False
        Dim bMitLos As Boolean = False
        Dim bMitBT As Boolean = False
        Dim iNeueSchaetzung As Integer = New clsBPNetKPL().erstelleSchaetzungAusLVs(KoProjektAktuell.ProNr, KoProjektAktuell.ProNr, "", "", bAktivSetzen, "", 0, "", False, "", True, bMitLos, bMitBT, False)
        If iNeueSchaetzung > 0 Then
            zeigeImportierteSchaetzung(KoProjektAktuell.ID, iNeueSchaetzung)
        End If
    End Sub

    ''' <summary>
    ''' Takes the values of the LVs of a project into the current estimate (the dialog of
    ''' importToSchaetzungAusLVs offers the project's own LVs) and shows the estimate again.
    ''' </summary>
    Private Sub mnuAusLVsInBestehendeSchaetzung_Click(sender As Object, e As EventArgs) Handles mnuAusLVsInBestehendeSchaetzung.Click
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub
        With KoProjektAktuell.KoBKBNetAktuell
            If New clsBPNetKPL().importToSchaetzungAusLVs(KoProjektAktuell.ProNr, .NachLBoderDIN, .ID, KoProjektAktuell.ProNr, "", "", True) > 0 Then
                .Laden()
                mnuAktualisieren_Click(Nothing, Nothing)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Import of an SAP work breakdown file (013): it makes or updates the project, its breakdown
    ''' and its cost groups; the tree then shows the project.
    ''' </summary>
    Private Sub SAPImportZenvivo()
        OFDialog.Title = Trt("Auswahl der SAP-Datei für den PSP-Import")
        OFDialog.Multiselect = False
        OFDialog.CheckPathExists = True
        OFDialog.CheckFileExists = True
        OFDialog.Filter = "SAP PSP Dateien (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        OFDialog.FileName = ""
        OFDialog.ShowDialog()
        If OFDialog.FileName.Trim = "" Then Exit Sub

        Dim oSAPImport As New clsSAPTextImport With {.SAP_Textdatei_PfadName = OFDialog.FileName.Trim}
        Dim iProID As Integer = oSAPImport.Start_Import()
        If iProID > 0 Then
            zeigeImportierteSchaetzung(iProID, 0)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the project tree after an import and selects the project parProID and, unless
    ''' parBKBNetID is 0, its estimate parBKBNetID; the user gets the rights on the project's
    ''' estimates, as after the other imports.
    ''' </summary>
    Private Sub zeigeImportierteSchaetzung(parProID As Integer, parBKBNetID As Integer)
        fill_tvProjekte("")
        waehleSchaetzung(parProID, 0)
        If parBKBNetID <= 0 OrElse KoProjektAktuell Is Nothing OrElse KoProjektAktuell.ID <> parProID Then Exit Sub

        Dim sTyp As String = "KS"
        Dim sKey As String = KoProjektAktuell.ProNr & ".BP3KS"
        SetBerechtigungen(lLoggedInUserId, sTyp, sKey, True, True, True, False)
        SetBerechtigungenInDic(sTyp, sKey, True, True, True, Nothing)
        VererbeBerechtigung(sTyp, sKey)
        waehleSchaetzung(parProID, parBKBNetID)
    End Sub

    ''' <summary>
    ''' Selects the project parProID in the tree and, unless parBKBNetID is 0, its estimate
    ''' parBKBNetID.
    ''' </summary>
    Private Sub waehleSchaetzung(parProID As Integer, parBKBNetID As Integer)
        Dim projektNodes As TreeNode() = tvProjekte.Nodes.Find("P" & parProID, False)
        If projektNodes.Length = 0 Then Exit Sub
        tvProjekte.SelectedNode = projektNodes(0)
        If parBKBNetID <= 0 OrElse KoProjektAktuell Is Nothing Then Exit Sub

        Dim oBKBNet As cKoBKBNet = Nothing
        For Each oKoBKBNet As cKoBKBNet In KoProjektAktuell.KoBKBNetCol
            If oKoBKBNet.ID = parBKBNetID Then oBKBNet = oKoBKBNet
        Next
        If oBKBNet Is Nothing Then Exit Sub

        tvProjekte.SelectedNode.Collapse()
        tvProjekte.SelectedNode.Expand()
        Dim katalogNodes As TreeNode() = tvProjekte.SelectedNode.Nodes.Find("X" & oBKBNet.NachLBoderDIN, False)
        If katalogNodes.Length = 0 Then Exit Sub
        katalogNodes(0).Expand()
        Dim schaetzungNodes As TreeNode() = katalogNodes(0).Nodes.Find("K" & parBKBNetID, False)
        If schaetzungNodes.Length > 0 Then tvProjekte.SelectedNode = schaetzungNodes(0)
    End Sub

    ''' <summary>
    ''' Opens the quantity form on the current row of the estimate, or moves the open one to it.
    ''' The quantities of a row are kept in the estimate's file under "KSDETAIL" and the row's
    ''' detail ID; the form answers through the Massen* events of clsMassen.
    ''' </summary>
    Private Sub MassenCall()
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub
        With C1FlexGridClassicDetail
            If .Row < .FixedRows OrElse .RowData(.Row) Is Nothing Then Exit Sub
            Dim sDetailKey As String = CStr(.RowData(.Row))
            If Not KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Contains(sDetailKey) Then Exit Sub
            Dim oDetail As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(sDetailKey), cKoBKBNetDetail)

            If clsMassen Is Nothing Then clsMassen = New bradaVel.bp_Massen
            clsMassen.HWND_ParentForm = Handle.ToInt32()
            clsMassen.sCaption = Trt("Massenberechnung") & ": " & oDetail.Nr & " " & oDetail.Bezeichnung
            clsMassen.sPosNr = oDetail.Nr
            clsMassen.sMasDim = oDetail.Dimension
            clsMassen.cyEP = oDetail.EP
            clsMassen.sWaehrung = KoProjektAktuell.KoBKBNetAktuell.Waehrung

            Dim sPfad As String = WinPfad("BKB", False)
            Dim sDatei As String = KoProjektAktuell.ProNr & ".BP3KS"
            Dim sKennVon As String = "KSDETAIL"
            Dim lIdVon As Integer = oDetail.ID
            Dim lLVIdInPro As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
            Dim lProId As Integer = KoProjektAktuell.ID
            clsMassen.NewFill(sPfad, sDatei, sKennVon, lIdVon, lLVIdInPro, lProId)
        End With
    End Sub

    ''' <summary>
    ''' Creates the master-text browser on first use; it opens in the database last used. The
    ''' positions taken over in it arrive through TakeData.
    ''' </summary>
    Private Sub StammtexteCreate()
        If clsStammtexte Is Nothing Then
            clsStammtexte = New bpClsStammtext.clsBpStamm32
            clsStammtexte.bMitUebernahme = True
            AddHandler clsStammtexte.TakeData, AddressOf clsStammtexte_TakeData
            AddHandler clsStammtexte.Schliessen, AddressOf clsStammtexte_Schliessen
        End If
        If LastStammtextDB <> "" Then clsStammtexte.sLvDbName = LastStammtextDB
    End Sub

    ''' <summary>
    ''' The browser's take-over: the clip table names its database and the chosen text IDs.
    ''' </summary>
    Private Sub clsStammtexte_TakeData(ByRef OLE_Bereich As bp_Runtime.enumCLIP_StorageArea)
        If clsClip Is Nothing Then clsClip = New bp_Runtime.bp_Clip
        If clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.CLIP_ClipTable) = "LBS" Then RaiseEvent StammtextPositionenAdded()
    End Sub

    ''' <summary>
    ''' The browser is closed: it is hidden, and opens next time in the database last used.
    ''' </summary>
    Private Sub clsStammtexte_Schliessen(ByRef bChanged As Boolean)
        LastStammtextDB = clsStammtexte.sLvDbName
        clsStammtexte.bHide()
    End Sub

    Private Sub frmStart_StammtextPositionenAdded() Handles Me.StammtextPositionenAdded
        AddStammtextPositionen()
    End Sub

    ''' <summary>
    ''' Turns the master texts that the clip names (the browser's database and the IDs chosen) into
    ''' positions and headings beside the current position or heading, else below the current row,
    ''' in the order of their SelNr: each with the price of the price column set in the INI and the
    ''' master text as its text source. The grid then shows the new positions marked.
    ''' </summary>
    Private Sub AddStammtextPositionen()
        If InvokeRequired Then
            Invoke(New AddStammtextPositions(AddressOf AddStammtextPositionen))
            Exit Sub
        End If
        If Not bIsKostenschaetzungView OrElse KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing Then Exit Sub
        Dim KoKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        Dim detailParent As cKoBKBNetDetail = KoKoBKBNet.KoBKBNetDetailAktuell
        ' As with the other sources: only below a row without children or with cost groups,
        ' entries or elements.
        If KoKoBKBNet.bHasChildren(detailParent) AndAlso Not (KoKoBKBNet.bHasChildrenOfKennung(detailParent, "DINNR") OrElse
                KoKoBKBNet.bHasChildrenOfKennung(detailParent, "FRENR") OrElse KoKoBKBNet.bHasChildrenOfKennung(detailParent, "ELENR")) Then
            MsgBox(Trt("Hier kann keine 'Position' erstellt werden!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "'" & Trt("Position") & "'" & Trt("einfügen"))
            Exit Sub
        End If

        ' The database is named <LB>_<text source>; the IDs are separated by Chr(158), and only
        ' whole numbers go into the IN lists.
        Dim objdb As String = clsClip.sFile
        Dim szFile As String = FunktionenNET.OhnePfad(objdb, True)
        Dim dbname As String = szFile.Substring(0, szFile.IndexOf("_"c))
        Dim gueltigeIDs As New List(Of String)
        For Each idTeil As String In clsClip.sIDList.Split(Chr(158), ","c)
            Dim idWert As Long
            If Long.TryParse(idTeil.Trim(), idWert) Then gueltigeIDs.Add(idWert.ToString())
        Next
        If gueltigeIDs.Count = 0 Then Exit Sub
        Dim idListe As String = String.Join(",", gueltigeIDs)
        Dim sirCol As Collection = GetObjectResultColl(objdb, GetType(cBaseTEXTE), "ID IN (" & idListe & ")", "SelNr", Nothing, Nothing)
        If sirCol.Count = 0 Then Exit Sub
        Dim varPreisSpalte As Short = getPreisSpalteFromINI()
        Dim preisCol As Collection = GetObjectResultColl(objdb, GetType(bpEleKatDB.cBasePreise), "POSID IN (" & idListe & ") AND SpaltenNummer = " & varPreisSpalte, "POSID", Nothing, Nothing)
        Dim dblMWSt As Double = KoKoBKBNet.MWStLosBauFre
        If dblMWSt = 0 Then dblMWSt = GetMWSTSatz(KoProjektAktuell.ProNr)

        Dim colNeu As New Collection
        For Each met As cBaseTEXTE In sirCol
            Dim preis As Decimal = 0
            For Each pr As bpEleKatDB.cBasePreise In preisCol
                If pr.POSID = met.ID Then
                    preis = pr.Preis
                    Exit For
                End If
            Next
            ' A gross estimate holds its prices with VAT.
            If KoKoBKBNet.BruttoFlag Then preis = preis + preis / 100 * CDec(dblMWSt)

            ' After a position or heading, else as the first child of the row; each new entry is
            ' the place of the next, so the batch keeps its order.
            Dim elternID As Integer
            Dim vorgaengerID As Integer = 0
            Dim nachfolger As cKoBKBNetDetail
            If detailParent.DetailIsPOSITION OrElse detailParent.DetailIsUEBERSCHRIFT OrElse detailParent.DetailIsROOTELEMENT Then
                elternID = KoKoBKBNet.GetParent(detailParent).ID
                vorgaengerID = detailParent.ID
                nachfolger = KoKoBKBNet.GetNachbarNext(detailParent)
            Else
                elternID = detailParent.ID
                nachfolger = KoKoBKBNet.GetFirstChild(detailParent)
            End If
            Dim nachfolgerID As Integer = If(nachfolger Is Nothing, 0, nachfolger.ID)
            Dim textquelleColl As New Collection
            textquelleColl.Add(New cTextQuelleLB(dbname, szFile, met.ID, met.Key, met.SelNr, varPreisSpalte, met.Zeit))

            ' PosKZ "N" is a position; any other text is a heading.
            If met.PosKZ = "N" Then
                Dim bezKey As String = If(met.Key Is Nothing OrElse met.Key = "", met.SelNr.ToString, met.Key)
                detailParent = KoKoBKBNet.insPosition(elternID, vorgaengerID, nachfolgerID, bezKey, met.Kurztext, met.Langtext, dbname, "LB:" & szFile,
                                                      met.DinNr, met.DinNrNeu, met.DinNrNeu06, met.Din18, met.AKSNr, "", preis, met.Dimension, 0, "", textquelleColl, 1)
                colNeu.Add(detailParent)
            Else
                detailParent = KoKoBKBNet.insUeberschrift(elternID, vorgaengerID, nachfolgerID, met.Kurztext, textquelleColl)
            End If
        Next

        KoKoBKBNet.NewCalcAll("GPSCHAETZ", False)
        Dim tvParent As TreeNode = CType(KoKoBKBNet.TvDetailTreeNodeCache.Item("D" & detailParent.ID), TreeNode).Parent
        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
        fillFlexNeu(tvParent, detailParent, False)
        RefreshFlex(True)
        markDeMarkFixedColForDetailsInGrid(C1FlexGridClassicDetail, colNeu, My.Resources.flex_newdetail, False)
    End Sub

    ''' <summary>
    ''' Import of estimates of the former estimate module: the projects that have such estimates
    ''' are offered, frmImportBKBAlt takes over the estimates of the chosen ones; the tree then
    ''' shows the first chosen project.
    ''' </summary>
    Private Sub mnuAusAlterKostenschaetzung_Click(sender As Object, e As EventArgs) Handles mnuAusAlterKostenschaetzung.Click
        Dim sProjektIDs As String = projektAuswahlBKBAlt("ALLE", True)
        If sProjektIDs = "" Then Exit Sub
        Dim frmImport As New frmImportBKBAlt With {.ProjektIDList = sProjektIDs}
        frmImport.ShowDialog()
        Dim iProID As Integer = 0
        If frmImport.OkPressed AndAlso Integer.TryParse(sProjektIDs.Split(","c)(0).Trim, iProID) Then
            zeigeImportierteSchaetzung(iProID, 0)
        End If
    End Sub

    ''' <summary>
    ''' Import of element calculations of version 4.x: a project that has such calculations, then
    ''' its calculations are chosen; each becomes an estimate after elements (ConvertEleKalk), and
    ''' the tree shows the last one made.
    ''' </summary>
    Private Sub mnuAusAlterElementKalkulation_Click(sender As Object, e As EventArgs) Handles mnuAusAlterElementKalkulation.Click
        Dim iProID As Integer = 0
        If Not Integer.TryParse(projektAuswahlKalkulationAlt(False), iProID) OrElse iProID <= 0 Then Exit Sub
        Dim sKalkIDs As String = kalkulationAltAuswahl(iProID, True)
        If sKalkIDs = "" Then Exit Sub

        Dim iNeueSchaetzung As Integer = 0
        Dim frmFortschritt As New frmProgress2
        frmFortschritt.Show()
        For Each sKalkID As String In sKalkIDs.Split(","c)
            Dim iKalkID As Integer = 0
            If Not Integer.TryParse(sKalkID.Trim, iKalkID) OrElse frmFortschritt.Aborted Then Continue For
            Dim oBKBNet As cKoBKBNet = Nothing
            If ConvertEleKalk(iProID, iKalkID, oBKBNet, frmFortschritt) Then iNeueSchaetzung = oBKBNet.ID
        Next
        frmFortschritt.Close()
        If iNeueSchaetzung > 0 Then zeigeImportierteSchaetzung(iProID, iNeueSchaetzung)
    End Sub

#End Region

	End Class
