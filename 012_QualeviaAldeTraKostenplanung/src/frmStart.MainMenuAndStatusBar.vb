' Builds the start form's menus, quick access toolbar and status bar, and switches the form into
' project view. fill_MainMenu loads the customer cost group heads from the database and fills both
' a classic dropdown menu and the ribbon application menu with one entry per group plus a create
' entry. viewProjekt parses the project ID from the selected tree node, loads it into
' modGlobal.KoProjektAktuell and the project control, sets title and status texts through
' SetStatusBarLabels, and finally calls doMenuConfiguration. doMenuConfiguration enables or hides
' toolbar items from the view flags bIsProjektView and bIsZusammenfassungView, and every status or
' menu change is mirrored onto a matching ribbon control.
Imports C1.Win.C1Ribbon

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


    ''' <summary>
    ''' Placed between the application name and the detail text in the window title built by
    ''' viewProjekt.
    ''' </summary>
    Private Const sTreeTrenner As String = "   "


    ''' <summary>
    ''' Same signature as fill_MainMenu, so the method can re-invoke itself on the UI thread through
    ''' this delegate.
    ''' </summary>
    Private Delegate Sub fill_MainMenuInvoke(parParentMenu As ToolStripMenuItem)
    ''' <summary>
    ''' Replaces the contents of parParentMenu and of RibbonMenuNachEigenerDefApplicationMenu with
    ''' the same entries: one per cost group head with an ID above zero, then a separator and a
    ''' create entry. Without any groups only the create entry is added. Both lists are built side
    ''' by side and indexed by the shared counter cnt.
    ''' </summary>
    Private Sub fill_MainMenu(ByVal parParentMenu As ToolStripMenuItem)

        ' Called from a worker thread, the call is marshalled through a control of this form to
        ' the UI thread; Invoke blocks until the rebuild has run there.
        If Me.InvokeRequired Then
            Me.C1FlexGridClassicDetail.Invoke(New fill_MainMenuInvoke(AddressOf fill_MainMenu), parParentMenu)
        Else

            Dim oKoKostenGrpHead As cBaseKostenGrpHead = New cKoKostenGrpHead()
            ' Loads every cKoKostenGrpHead row with VonKunde = True, sorted by Name, from the
            ' database named by the head object's FullDatabaseName. The temporary head object is
            ' used only for that name.
            Dim oKoAllKostenGrpHead As List(Of Qualevia.Allgemein.DB.SingleDBObj) = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(oKoKostenGrpHead.FullDatabaseName, GetType(cKoKostenGrpHead), "VonKunde = True", "Name", Nothing, Nothing)

            Dim mnuMRUneu As ToolStripMenuItem
            Dim RibbonButtonNeuMRU As RibbonButton
            Dim cnt As Integer = 0

            If oKoAllKostenGrpHead.Count > 0 Then
                ' One slot per group plus two for the separator and the create entry. VB array
                ' bounds are upper bounds, so with 3 groups the bound is 3 - 1 + 2 = 4, giving 5
                ' slots.
                Dim items(oKoAllKostenGrpHead.Count - 1 + 2) As ToolStripItem
                Dim RibbonItems(oKoAllKostenGrpHead.Count - 1 + 2) As RibbonItem

                ' The loop variable casts each SingleDBObj to cKoKostenGrpHead, which matches the
                ' type requested in the query above.
                For Each oSingleDBObj As cKoKostenGrpHead In oKoAllKostenGrpHead
                    ' Rows with ID <= 0 are skipped, and cnt advances only for added groups, so
                    ' the separator lands directly after the last group that was added.
                    If oSingleDBObj.ID > 0 Then
                        mnuMRUneu = New ToolStripMenuItem(trt("nach ") & oSingleDBObj.Name)
                        mnuMRUneu.Name = "mnuNeuKostenschaetzungNach" & oSingleDBObj.Name
                        ' Every group entry gets the same click handler; only Name and Tag, both
                        ' built from the group name, differ between the entries.
                        mnuMRUneu.Tag = oSingleDBObj.Name
                        AddHandler mnuMRUneu.Click, AddressOf NeuKostenschaetzungNachEigene_Click
                        items(cnt) = mnuMRUneu

                        RibbonButtonNeuMRU = New RibbonButton(oSingleDBObj.Name)
                        RibbonButtonNeuMRU.Name = "RibbonButtonNeuNach" & oSingleDBObj.Name & "ApplicationMenu"
                        RibbonButtonNeuMRU.Tag = oSingleDBObj.Name
                        AddHandler RibbonButtonNeuMRU.Click, AddressOf RibbonButtonNachEigeneDefinitionApplicationMenu_Click
                        RibbonItems(cnt) = RibbonButtonNeuMRU
                        cnt += 1
                    End If
                Next

                ' The separator takes index cnt in both arrays, right after the last group. Its
                ' empty Tag keeps it apart from group entries, whose Tag holds a name.
                Dim MenuItemSep As ToolStripSeparator
                MenuItemSep = New ToolStripSeparator()
                MenuItemSep.Name = "mnuSepNeuKostenschaetzungNachEigeneAnlegen"
                MenuItemSep.Tag = ""
                items(cnt) = MenuItemSep

                Dim RibbonItemSepNach As RibbonSeparator
                RibbonItemSepNach = New RibbonSeparator()
                RibbonItemSepNach.Name = "RibbonSeparatorNachEigeneApplicationMenu"
                RibbonItemSepNach.Tag = ""
                RibbonItems(cnt) = RibbonItemSepNach

                ' Advances past the separator so the create entry takes the next slot in both
                ' arrays.
                cnt += 1
                mnuMRUneu = New ToolStripMenuItem(trt("Kostengruppe Anlegen ..."))
                mnuMRUneu.Name = "mnuNeuKostenschaetzungNachEigeneAnlegen"
                mnuMRUneu.Tag = ""
                AddHandler mnuMRUneu.Click, AddressOf mnuEigeneKostengruppenBearbeiten_Click
                items(cnt) = mnuMRUneu

                RibbonButtonNeuMRU = New RibbonButton(trt("Kostengruppe Anlegen ..."))
                RibbonButtonNeuMRU.Name = "RibbonButtonKGAnlegenApplicationMenu"
                RibbonButtonNeuMRU.Tag = ""
                AddHandler RibbonButtonNeuMRU.Click, AddressOf RibbonButtonKGAnlegenApplicationMenu_Click
                RibbonItems(cnt) = RibbonButtonNeuMRU
                cnt += 1

                ' Clearing before adding means a repeated call replaces the earlier entries and
                ' does not add a second copy of them.
                parParentMenu.DropDownItems.Clear()
                parParentMenu.DropDownItems.AddRange(items)

                RibbonMenuNachEigenerDefApplicationMenu.Items.Clear()
                ' Ribbon items are added one at a time in the same order as the classic menu, so
                ' both menus list the same entries.
                For Each RibbonItem As RibbonItem In RibbonItems
                    RibbonMenuNachEigenerDefApplicationMenu.Items.Add(RibbonItem)
                Next

            Else

                ' No groups: both arrays have a single slot (upper bound 0), and cnt is still 0,
                ' so the create entry takes index 0.
                Dim items(0) As ToolStripItem
                Dim RibbonItems(0) As RibbonItem

                mnuMRUneu = New ToolStripMenuItem(trt("Kostengruppe Anlegen ..."))
                mnuMRUneu.Name = "mnuNeuKostenschaetzungNachEigeneAnlegen"
                mnuMRUneu.Tag = ""
                AddHandler mnuMRUneu.Click, AddressOf mnuEigeneKostengruppenBearbeiten_Click
                items(cnt) = mnuMRUneu

                RibbonButtonNeuMRU = New RibbonButton(trt("Kostengruppe Anlegen ..."))
                RibbonButtonNeuMRU.Name = "RibbonButtonKGAnlegenApplicationMenu"
                RibbonButtonNeuMRU.Tag = ""
                AddHandler RibbonButtonNeuMRU.Click, AddressOf RibbonButtonKGAnlegenApplicationMenu_Click
                RibbonItems(cnt) = RibbonButtonNeuMRU

                parParentMenu.DropDownItems.Clear()
                parParentMenu.DropDownItems.AddRange(items)

                RibbonMenuNachEigenerDefApplicationMenu.Items.Clear()
                For Each RibbonItem As RibbonItem In RibbonItems
                    RibbonMenuNachEigenerDefApplicationMenu.Items.Add(RibbonItem)
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' The node's Name is expected to be one leading character followed by the numeric project ID;
    ''' Substring(1) drops that character, so a name such as "x42" gives 42. CInt throws if the rest
    ''' is not numeric. RetVal and lngProId hold the same value.
    ''' </summary>
    Private Sub viewProjekt(ByVal parSelTreeNode As Windows.Forms.TreeNode)
        Dim RetVal As Integer

        Dim sTempInfo As String = ""
        ' Hides the comparison projects and the quantities view before the project is shown.
        Call vergleichsProjekteAusblenden(sTempInfo)

        Call MassenHide()

        ' Both progress bars are hidden before SetStatusBarLabels runs, so the width calculation
        ' there reserves no room for PBFortschritt.
        PBFortschritt.Visible = False
        RibbonPBFortschritt.Visible = False

        ' Without a node, only the panel switch, the tab handling and the menu configuration below
        ' run; title and status texts keep their earlier values.
        If Not parSelTreeNode Is Nothing Then

            Dim sTempName As String = parSelTreeNode.Name
            RetVal = CInt(sTempName.Substring(1))
            Dim lngProId As Integer = CInt(sTempName.Substring(1))
            ' The global project is loaded before the permission check, because that check reads
            ' ProNr from the loaded project.
            modGlobal.KoProjektAktuell.ID = lngProId
            modGlobal.KoProjektAktuell.Laden()

            ' The project control reads the same ID. The dirty flag is reset after loading so the
            ' fresh load does not count as an unsaved change.
            Call Axbp_Projekt1.bRead(RetVal, "")

            Axbp_Projekt1.bDirty = False

            Axbp_Projekt1.bHidePreise = False
            ' The project control stays editable only when the user has write permission for area
            ' "PR" on this project number; otherwise it is set read-only.
            If modUserVerwLoginNET.UserHatSchreibBerechtigungFromDic("PR", modGlobal.KoProjektAktuell.ProNr, Nothing) Then
                Axbp_Projekt1.bReadOnly = False
            Else
                Axbp_Projekt1.bReadOnly = True
            End If

            ' The title becomes the translated application name, three spaces and "Projekt: "
            ' followed by the node text.
            Dim LBAktDetailAnzeigeText As String = trt("Projekt: ") & parSelTreeNode.Text
            Me.Text = trt(modKoFunc.GlobalAppName) & frmStart.sTreeTrenner & LBAktDetailAnzeigeText

            Dim LBBruttoNettoText As String = ""
            Dim LBAktiveSchaetzungText As String = ""
            Dim LBPhaseSchaetzungText As String = ""
            Dim LBLesestatusText As String = ""
            Dim LBPositionText As String = ""

            ' Only the detail text is non-empty here, so SetStatusBarLabels hides all other status
            ' labels and their ribbon counterparts.
            SetStatusBarLabels(LBAktDetailAnzeigeText, LBBruttoNettoText, LBAktiveSchaetzungText,
                               LBPhaseSchaetzungText, LBLesestatusText, LBPositionText)

        End If

        ' Project view shows only the project panel; the cost and comparison panels are hidden.
        PanelPro.Show()
        PanelKo.Hide()
        PanelKoVgl.Hide()

        Try
            ' When the tree tab control has a second tab, that tab is disabled and the first tab
            ' is selected. An error is shown only in a development environment and is otherwise
            ' swallowed.
            If TabControlTrees.TabPages.Count > 1 Then
                TabControlTrees.TabPages(1).Enabled = False
                TabControlTrees.TabPages(1).IsAccessible = False
                TabControlTrees.SelectTab(0)
            End If
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET() Then Call MsgBox("frmStart -> viewProjekt -> TabControlTrees: " & ex.Message,
                                                                   MsgBoxStyle.SystemModal, "bIstEntwicklung")
        End Try

        ' Runs last and reads the view flags as they are now; viewProjekt itself does not set
        ' them.
        doMenuConfiguration()

    End Sub

    ''' <summary>
    ''' Clears the quick access toolbar and adds seven fixed entries: six buttons and one menu. Each
    ''' is registered under a fixed key in a local Hashtable, whose Add throws on a duplicate key.
    ''' </summary>
    Private Sub fill_RibbonQat()

        Me.C1Ribbon1.Qat.Items.Clear()
        Dim htRibbonSaveItems As New Hashtable


#Region "Ribbon Quick Access Bar"

        ' The quick access buttons get only a small image and no text, and use the same click
        ' handlers as their application-menu counterparts.
        Dim RibbonButtonBeenden As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonBeendenApplicationMenuLeftQat", RibbonButtonBeenden)
        RibbonButtonBeenden.SmallImage = My.Resources.RibbonButtonBeendenApplicationMenuLeftQat_SmallImage
        AddHandler RibbonButtonBeenden.Click, AddressOf RibbonButtonBeendenApplicationMenuLeft_Click
        RibbonButtonBeenden.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonBeenden)

        Dim RibbonMenuNeuSchaetzungApplicdationMenuQat As New RibbonMenu
        htRibbonSaveItems.Add("RibbonMenuNeuSchaetzungApplicdationMenuQat", RibbonMenuNeuSchaetzungApplicdationMenuQat)
        RibbonMenuNeuSchaetzungApplicdationMenuQat.SmallImage = My.Resources.RibbonMenuNeuSchaetzungApplicdationMenuQat_SmallImage
        RibbonMenuNeuSchaetzungApplicdationMenuQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonMenuNeuSchaetzungApplicdationMenuQat)


        ' The quick access menu takes the entries that the application-menu "new estimate" menu
        ' holds at the time of this call; entries added there later do not appear here unless this
        ' method runs again.
        For Each RibbonItem As RibbonItem In Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items
            RibbonMenuNeuSchaetzungApplicdationMenuQat.Items.Add(RibbonItem)
        Next

        Dim RibbonButtonProjektSpeichernApplicationMenuQat As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonProjektSpeichernApplicationMenuQat", RibbonButtonProjektSpeichernApplicationMenuQat)
        RibbonButtonProjektSpeichernApplicationMenuQat.SmallImage = My.Resources.RibbonButtonProjektSpeichernApplicationMenuQat_SmallImage
        AddHandler RibbonButtonProjektSpeichernApplicationMenuQat.Click, AddressOf RibbonButtonProjektSpeichernApplicationMenu_Click
        RibbonButtonProjektSpeichernApplicationMenuQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonProjektSpeichernApplicationMenuQat)

        Dim RibbonButtonCutSchaetzungAktionenQat As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonCutSchaetzungAktionenQat", RibbonButtonCutSchaetzungAktionenQat)
        RibbonButtonCutSchaetzungAktionenQat.SmallImage = My.Resources.RibbonButtonCutSchaetzungAktionenQat_SmallImage
        AddHandler RibbonButtonCutSchaetzungAktionenQat.Click, AddressOf RibbonButtonCutSchaetzungAktionen_Click
        RibbonButtonCutSchaetzungAktionenQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonCutSchaetzungAktionenQat)

        Dim RibbonButtonCopySchaetzungAktionenQat As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonCopySchaetzungAktionenQat", RibbonButtonCopySchaetzungAktionenQat)
        RibbonButtonCopySchaetzungAktionenQat.SmallImage = My.Resources.RibbonButtonCopySchaetzungAktionenQat_SmallImage
        AddHandler RibbonButtonCopySchaetzungAktionenQat.Click, AddressOf RibbonButtonCopySchaetzungAktionen_Click
        RibbonButtonCopySchaetzungAktionenQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonCopySchaetzungAktionenQat)

        Dim RibbonButtonPasteSchaetzungAktionenQat As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonPasteSchaetzungAktionenQat", RibbonButtonPasteSchaetzungAktionenQat)
        RibbonButtonPasteSchaetzungAktionenQat.SmallImage = My.Resources.RibbonButtonPasteSchaetzungAktionenQat_SmallImage
        AddHandler RibbonButtonPasteSchaetzungAktionenQat.Click, AddressOf RibbonButtonPasteSchaetzungAktionen_Click
        RibbonButtonPasteSchaetzungAktionenQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonPasteSchaetzungAktionenQat)


        Dim RibbonButtonDruckenKPLStartReportsQat As New RibbonButton
        htRibbonSaveItems.Add("RibbonButtonDruckenKPLStartReportsQat", RibbonButtonDruckenKPLStartReportsQat)
        RibbonButtonDruckenKPLStartReportsQat.SmallImage = My.Resources.RibbonButtonDruckenKPLStartReportsQat_SmallImage
        AddHandler RibbonButtonDruckenKPLStartReportsQat.Click, AddressOf RibbonButtonDruckenKPLStartReports_Click
        RibbonButtonDruckenKPLStartReportsQat.CanBeAddedToQat = True
        Me.C1Ribbon1.Qat.Items.Add(RibbonButtonDruckenKPLStartReportsQat)

#End Region
    End Sub

    ''' <summary>
    ''' Each of the six texts drives one classic status bar label and one ribbon label: a non-empty
    ''' text shows both, an empty one hides both and stores the empty text. The detail label's width
    ''' is what is left of the status bar once the other visible labels are taken out.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String,
                                   ByVal parLBBruttoNettoText As String,
                                   ByVal parLBAktiveSchaetzungText As String,
                                   ByVal parLBPhaseSchaetzungText As String,
                                   ByVal parLBLesestatusText As String,
                                   ByVal parLBPositionText As String)

        ' Base margin of 20, widened by the progress bar's width while it is visible.
        Dim intAbstand As Integer = 20
        If Me.PBFortschritt.Visible Then
            intAbstand = intAbstand + Me.PBFortschritt.Width
        End If
        If parLBAktDetailAnzeigeText <> "" Then
            LBAktDetailAnzeige.Visible = True
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
            ' For example, an 800-wide status bar with a hidden progress bar gives 780; a visible
            ' 100-wide BruttoNetto label then reduces it to 680.
            LBAktDetailAnzeige.Width = StatusBar.Width - intAbstand
            Me.RibbonLabelAktDetailAnz.Visible = True
            Me.RibbonLabelAktDetailAnz.Text = parLBAktDetailAnzeigeText
        Else
            LBAktDetailAnzeige.Visible = False
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
            Me.RibbonLabelAktDetailAnz.Visible = False
            Me.RibbonLabelAktDetailAnz.Text = parLBAktDetailAnzeigeText
        End If
        If parLBBruttoNettoText <> "" Then
            LBBruttoNetto.Visible = True
            LBBruttoNetto.Text = parLBBruttoNettoText
            ' The subtraction depends on the detail width having been set above, so the order of
            ' these blocks matters.
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBBruttoNetto.Width

            Me.RibbonLabelBruttoNetto.Visible = True
            ' The ribbon labels for brutto/netto, active estimate, phase and read status each come
            ' with a separator that is shown and hidden along with them.
            Me.RibbonSeparatorBruttoNetto.Visible = True
            Me.RibbonLabelBruttoNetto.Text = parLBBruttoNettoText
        Else
            LBBruttoNetto.Visible = False
            LBBruttoNetto.Text = parLBBruttoNettoText

            Me.RibbonLabelBruttoNetto.Visible = False
            Me.RibbonSeparatorBruttoNetto.Visible = False
            Me.RibbonLabelBruttoNetto.Text = parLBBruttoNettoText
        End If
        If parLBAktiveSchaetzungText <> "" Then
            LBAktiveSchaetzung.Visible = True
            LBAktiveSchaetzung.Text = parLBAktiveSchaetzungText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBAktiveSchaetzung.Width

            Me.RibbonLabelAktiveSchaetzung.Visible = True
            Me.RibbonSeparatorAktiveSchaetzung.Visible = True
            Me.RibbonLabelAktiveSchaetzung.Text = parLBAktiveSchaetzungText
        Else
            LBAktiveSchaetzung.Visible = False
            LBAktiveSchaetzung.Text = parLBAktiveSchaetzungText

            Me.RibbonLabelAktiveSchaetzung.Visible = False
            Me.RibbonSeparatorAktiveSchaetzung.Visible = False
            Me.RibbonLabelAktiveSchaetzung.Text = parLBAktiveSchaetzungText
        End If
        If parLBPhaseSchaetzungText <> "" Then
            LBPhaseSchaetzung.Visible = True
            LBPhaseSchaetzung.Text = parLBPhaseSchaetzungText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPhaseSchaetzung.Width

            Me.RibbonLabelPhaseSchaetzung.Visible = True
            Me.RibbonSeparatorPhaseSchaetzung.Visible = True
            Me.RibbonLabelPhaseSchaetzung.Text = parLBPhaseSchaetzungText
        Else
            LBPhaseSchaetzung.Visible = False
            LBPhaseSchaetzung.Text = parLBPhaseSchaetzungText

            Me.RibbonLabelPhaseSchaetzung.Visible = False
            Me.RibbonSeparatorPhaseSchaetzung.Visible = False
            Me.RibbonLabelPhaseSchaetzung.Text = parLBPhaseSchaetzungText
        End If
        If parLBLesestatusText <> "" Then
            LBLesestatus.Visible = True
            LBLesestatus.Text = parLBLesestatusText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBLesestatus.Width

            Me.RibbonLabelLesestatus.Visible = True
            Me.RibbonSeparatorLesestatus.Visible = True
            Me.RibbonLabelLesestatus.Text = parLBLesestatusText
        Else
            LBLesestatus.Visible = False
            LBLesestatus.Text = parLBLesestatusText

            Me.RibbonLabelLesestatus.Visible = False
            Me.RibbonSeparatorLesestatus.Visible = False
            Me.RibbonLabelLesestatus.Text = parLBLesestatusText
        End If
        ' The position block has no ribbon separator, unlike the three blocks above it.
        If parLBPositionText <> "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width

            Me.RibbonLabelPosition.Visible = True
            Me.RibbonLabelPosition.Text = parLBPositionText
        Else
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText

            Me.RibbonLabelPosition.Visible = False
            Me.RibbonLabelPosition.Text = parLBPositionText
        End If

    End Sub

    ''' <summary>
    ''' Sets toolbar and menu state for one of three views: project view, summary view, or otherwise
    ''' the estimate detail view. On Error Resume Next skips any assignment that fails and continues
    ''' with the next line.
    ''' </summary>
    Private Sub doMenuConfiguration()
        On Error Resume Next

        ' Project view: navigation controls, the detail collapse button and the view menu stay
        ' visible but disabled; the comparison collapse button is hidden; the budget lock is
        ' unchecked and disabled.
        If bIsProjektView = True Then
            TSDDBCollapseGridDetail.Enabled = False
            TSDDBCollapseGridDetail.Visible = True
            TSDDBCollapseGridVgl.Enabled = False
            TSDDBCollapseGridVgl.Visible = False
            TSBMoveFirst.Enabled = False
            TSBMoveFirst.Visible = True
            TSBMovePrev.Enabled = False
            TSBMovePrev.Visible = True
            TSBMoveNext.Enabled = False
            TSBMoveNext.Visible = True
            TSBMoveLast.Enabled = False
            TSBMoveLast.Visible = True
            TSCBMoveTo.Enabled = False
            TSCBMoveTo.Visible = True
            TSLPositioniere.Enabled = False
            TSLPositioniere.Visible = True
            TSDDBAnsicht.Enabled = False
            TSDDBAnsicht.Visible = True
            mnuGesamtschaetzsummeSperren.Checked = False
            mnuGesamtschaetzsummeSperren.Enabled = False
        ElseIf bIsZusammenfassungView = True Then
            TSDDBCollapseGridDetail.Enabled = False
            TSDDBCollapseGridDetail.Visible = False
            TSDDBCollapseGridVgl.Enabled = True
            TSDDBCollapseGridVgl.Visible = True
            TSBMoveFirst.Enabled = False
            TSBMoveFirst.Visible = True
            TSBMovePrev.Enabled = False
            TSBMovePrev.Visible = True
            TSBMoveNext.Enabled = False
            TSBMoveNext.Visible = True
            TSBMoveLast.Enabled = False
            TSBMoveLast.Visible = True
            TSCBMoveTo.Enabled = False
            TSCBMoveTo.Visible = True
            TSLPositioniere.Enabled = False
            TSLPositioniere.Visible = True
            TSDDBAnsicht.Enabled = False
            TSDDBAnsicht.Visible = True
            mnuGesamtschaetzsummeSperren.Checked = False
            mnuGesamtschaetzsummeSperren.Enabled = False
        Else
            TSDDBCollapseGridVgl.Enabled = False
            TSDDBCollapseGridVgl.Visible = False
            TSBMoveFirst.Enabled = True
            TSBMoveFirst.Visible = True
            TSBMovePrev.Enabled = True
            TSBMovePrev.Visible = True
            TSBMoveNext.Enabled = True
            TSBMoveNext.Visible = True
            TSBMoveLast.Enabled = True
            TSBMoveLast.Visible = True
            TSCBMoveTo.Enabled = True
            TSCBMoveTo.Visible = True
            TSLPositioniere.Enabled = True
            TSLPositioniere.Visible = True
            TSDDBAnsicht.Enabled = True
            TSDDBAnsicht.Visible = True

            TSDDBCollapseGridDetail.Enabled = True
            TSDDBCollapseGridDetail.Visible = True

            fill_TSDDBCollapseGridDetailMenu()

            ' The lock is checked only when the current project has a KoBKBNetAktuell whose
            ' GPBudgetGesperrt is set; with no such object it is unchecked.
            mnuGesamtschaetzsummeSperren.Checked = If(modGlobal.KoProjektAktuell.KoBKBNetAktuell IsNot Nothing, modGlobal.KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt, False)
            mnuGesamtschaetzsummeSperren.Enabled = True
        End If

        ' The ribbon checkbox copies the menu item's state after all three branches, so both
        ' controls always show the same value.
        Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte.Checked = mnuGesamtschaetzsummeSperren.Checked
        Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte.Enabled = mnuGesamtschaetzsummeSperren.Enabled
    End Sub

End Class
