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
        fill_RibbonQat()
        init_mnuLASTFIVE()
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

#Region "Left to [P012B] and [P012C]"

    ' Declared so that their callers compile; the jobs of the two issues write them.

    Private Sub C1FlexGridClassicDetail_DragDrop(sender As Object, e As DragEventArgs)
        Throw New NotImplementedException("[P012B] C1FlexGridClassicDetail_DragDrop")
    End Sub

    Private Sub btnProFilter_Click(sender As Object, e As EventArgs)
        Throw New NotImplementedException("[P012B] btnProFilter_Click")
    End Sub

    Private Sub AusAMADEUSDatex_Click(sender As Object, e As EventArgs)
        Throw New NotImplementedException("[P012C] AusAMADEUSDatex_Click")
    End Sub

    Private Sub mnuAusLVsInNeueSchaetzung_Click(sender As Object, e As EventArgs)
        Throw New NotImplementedException("[P012C] mnuAusLVsInNeueSchaetzung_Click")
    End Sub

    Private Sub mnuAusLVsInBestehendeSchaetzung_Click(sender As Object, e As EventArgs)
        Throw New NotImplementedException("[P012C] mnuAusLVsInBestehendeSchaetzung_Click")
    End Sub

    Private Sub SAPImportZenvivo()
        Throw New NotImplementedException("[P012C] SAPImportZenvivo")
    End Sub

    Private Sub MassenCall()
        Throw New NotImplementedException("[P012C] MassenCall")
    End Sub

    Private Sub StammtexteCreate()
        Throw New NotImplementedException("[P012C] StammtexteCreate")
    End Sub

#End Region

	End Class
