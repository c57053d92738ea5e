' Builds the shared visuals and the phase assignment for the start form: it lays out the header of
' a comparison grid, picks wait cursors by Windows version, and fills the image lists whose string
' keys the tree views, buttons and grids use. The phase menu is built from the current project's
' phases as a context menu and mirrored item by item into a ribbon menu of toggle buttons, both
' wired to click handlers. A click toggles the phase of the current estimate, redraws the icons of
' the selected tree node and its siblings from keys that fill_imlTvProjekte must have loaded, and
' rewrites the phase text in the status bar. The image lists are cleared before each fill, so the
' fill methods can run again without duplicate keys.
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Resets the grid to an empty header layout of three fixed rows and the fixed column, then
    ''' adds the number and designation columns, whose captions go into the third header row (index
    ''' 2).
    ''' </summary>
    Private Sub init_FlexVgl(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        ' The AfterRowColChange handler of the comparison grid is detached before the rebuild and
        ' attached again afterwards. Row changes during the reset therefore raise no handler, and
        ' repeated calls leave one subscription.
        With parFlex
            'Eventhandler austragen
            RemoveHandler C1FlexGridClassicVgl.AfterRowColChange, AddressOf C1FlexGridClassicVgl_AfterRowColChange

            .MergeCells = 5
            ' Setting Rows to 0 first drops every existing row, so the grid restarts with exactly
            ' three empty header rows.
            .Rows = 0
            .Rows = 3
            .FixedRows = 3
            .Cols = 1
            .FixedCols = 1

            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            Dim lRow As Integer = 2

            .Cols += 1
            .ColKey(.Cols - 1) = "DINNummer"
            .TextMatrix(lRow, .Cols - 1) = Trt("Nummer")


            .Cols += 1
            .ColKey(.Cols - 1) = "Bezeichnung"
            .TextMatrix(lRow, .Cols - 1) = Trt("Bezeichnung")


            ' The outline tree is drawn in column 1, the number column, which is also left-aligned
            ' by the next setting.
            .OutlineBar = 5

            .OutlineCol = 1
            .ColAlignment(.ColIndex("DINNummer")) = 1

            'Eventhandler einrichten
            AddHandler C1FlexGridClassicVgl.AfterRowColChange, AddressOf C1FlexGridClassicVgl_AfterRowColChange

            ' Only the two upper header rows merge equal neighbouring cells; the caption row 2
            ' stays unmerged.
            .MergeRow(0) = True
            .MergeRow(1) = True


            'Einstellungen festlegen
            LoadSetting_C1FlexGridClassicNachDINNR()
        End With

    End Sub

    ''' <summary>
    ''' Fills the two-slot animatedCursors array, and each slot's Tag records its index (0 or 1). On
    ''' Windows 7 or later both slots take the system wait cursor, which is already animated;
    ''' otherwise two cursor frames are loaded from embedded resources.
    ''' </summary>
    Private Sub fill_animatedCursors()

        ReDim animatedCursors(1)

        If OSVersionIsWin7orHigher() Then

            'Cursors.WaitCursor sind animiert
            animatedCursors(0) = Cursors.WaitCursor
            animatedCursors(0).Tag = 0

            animatedCursors(1) = Cursors.WaitCursor
            animatedCursors(1).Tag = 1

            ' Exit Sub keeps the resource-based cursors below for systems older than Windows 7.
            Exit Sub
        End If

        'Cursors zufügen Windows XP
        '*******************************************************************************************************************
        'Byte-Array in einen Memory-Stream schreiben für Laden des Cursorobjekts
        Dim bytes As Byte() = My.Resources.wait_cursor1
        ' The Cursor constructor reads the cursor from a stream, so each embedded byte array is
        ' wrapped in a MemoryStream.
        Dim ms As New IO.MemoryStream(bytes)
        animatedCursors(0) = New Cursor(ms)
        animatedCursors(0).Tag = 0

        bytes = My.Resources.wait_cursor2
        ms = New IO.MemoryStream(bytes)
        animatedCursors(1) = New Cursor(ms)
        animatedCursors(1).Tag = 1

    End Sub

    ''' <summary>
    ''' Compares major and minor version numbers: 6.1 returns True in the first branch, 6.2 or any
    ''' major above 6 in the second, and everything else, such as 6.0 or 5.1, returns False.
    ''' </summary>
    Private Function OSVersionIsWin7orHigher() As Boolean

        If System.Environment.OSVersion.Version.Major = 6 AndAlso System.Environment.OSVersion.Version.Minor = 1 Then
            Return True

        ElseIf (System.Environment.OSVersion.Version.Major = 6 AndAlso System.Environment.OSVersion.Version.Minor > 1) OrElse (System.Environment.OSVersion.Version.Major > 6) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Fills the project tree image list. The same keys are loaded for every customer number; only
    ''' the three phase icon pairs come from different bitmaps when the number is 3811.
    ''' </summary>
    Private Sub fill_imlTvProjekte(ByVal parKundennummer As Long)

        Dim bl_Pro As Boolean

        If parKundennummer = 3811 Then
            bl_Pro = True
        Else
            bl_Pro = False
        End If

        ' Clearing first lets the method run again without adding duplicate keys.
        imlTvProjekte.Images.Clear()
        'projekt
        imlTvProjekte.Images.Add("tree_pro_closed", My.Resources.tree_pro_closed)
        imlTvProjekte.Images.Add("tree_pro_open", My.Resources.tree_pro_open)

        imlTvProjekte.Images.Add("tree_aks", My.Resources.tree_aks)
        imlTvProjekte.Images.Add("tree_din81", My.Resources.tree_din81)
        imlTvProjekte.Images.Add("tree_din93", My.Resources.tree_din93)
        imlTvProjekte.Images.Add("tree_din06", My.Resources.tree_din06)
        imlTvProjekte.Images.Add("tree_din18", My.Resources.tree_din18)
        imlTvProjekte.Images.Add("tree_lb", My.Resources.tree_lb)
        imlTvProjekte.Images.Add("tree_elemente", My.Resources.tree_elemente)
        imlTvProjekte.Images.Add("tree_custom", My.Resources.tree_custom)

        ' Keys treeko1 to treeko9 match an estimate's LfdNr 1 to 9 in SetPhaseOfSchaetzung, and an
        ' "a" suffix marks the active estimate.
        imlTvProjekte.Images.Add("treeko1", My.Resources.treeko1)
        imlTvProjekte.Images.Add("treeko2", My.Resources.treeko2)
        imlTvProjekte.Images.Add("treeko3", My.Resources.treeko3)
        imlTvProjekte.Images.Add("treeko4", My.Resources.treeko4)
        imlTvProjekte.Images.Add("treeko5", My.Resources.treeko5)
        imlTvProjekte.Images.Add("treeko6", My.Resources.treeko6)
        imlTvProjekte.Images.Add("treeko7", My.Resources.treeko7)
        imlTvProjekte.Images.Add("treeko8", My.Resources.treeko8)
        imlTvProjekte.Images.Add("treeko9", My.Resources.treeko9)

        imlTvProjekte.Images.Add("treeko1a", My.Resources.treeko1aktiv)
        imlTvProjekte.Images.Add("treeko2a", My.Resources.treeko2aktiv)
        imlTvProjekte.Images.Add("treeko3a", My.Resources.treeko3aktiv)
        imlTvProjekte.Images.Add("treeko4a", My.Resources.treeko4aktiv)
        imlTvProjekte.Images.Add("treeko5a", My.Resources.treeko5aktiv)
        imlTvProjekte.Images.Add("treeko6a", My.Resources.treeko6aktiv)
        imlTvProjekte.Images.Add("treeko7a", My.Resources.treeko7aktiv)
        imlTvProjekte.Images.Add("treeko8a", My.Resources.treeko8aktiv)
        imlTvProjekte.Images.Add("treeko9a", My.Resources.treeko9aktiv)

        ' treekox covers LfdNr values outside 1 to 9, and treekov marks comparison estimates; both
        ' keys are built in SetPhaseOfSchaetzung.
        imlTvProjekte.Images.Add("treekox", My.Resources.treekox)
        imlTvProjekte.Images.Add("treekoxa", My.Resources.treekox)
        imlTvProjekte.Images.Add("treekoa", My.Resources.treekoa)
        imlTvProjekte.Images.Add("treekov", My.Resources.treekov)


        ' The phase keys treekoph1 to treekoph3, with and without "a", must exist in both
        ' branches, because SetPhaseOfSchaetzung builds them for phases 1 to 3.
        If bl_Pro Then
            imlTvProjekte.Images.Add("treekoph1", My.Resources.treekoph1gewo)
            imlTvProjekte.Images.Add("treekoph1a", My.Resources.treekoph1agewo)
            imlTvProjekte.Images.Add("treekoph2", My.Resources.treekoph2gewo)

            imlTvProjekte.Images.Add("treekoph2a", My.Resources.treekoph2agewo)
            imlTvProjekte.Images.Add("treekoph3", My.Resources.treekoph3gewo)
            imlTvProjekte.Images.Add("treekoph3a", My.Resources.treekoph3agewo)

        Else
            imlTvProjekte.Images.Add("treekoph1", My.Resources.treekoph1)
            imlTvProjekte.Images.Add("treekoph1a", My.Resources.treekoph1aktiv)
            imlTvProjekte.Images.Add("treekoph2", My.Resources.treekoph2)

            imlTvProjekte.Images.Add("treekoph2a", My.Resources.treekoph2aktiv)
            imlTvProjekte.Images.Add("treekoph3", My.Resources.treekoph3)
            imlTvProjekte.Images.Add("treekoph3a", My.Resources.treekoph3aktiv)
        End If

    End Sub

    ''' <summary>
    ''' Fills the hierarchy tree images as closed/open key pairs. Most levels use one bitmap for
    ''' both states, while the element levels switch from the blue to the red bitmap when open.
    ''' </summary>
    Private Sub fill_imlTvHierarchie()

        imlTvHierarchie.Images.Clear()

        'begin- TreeView Kalkulation
        'Arbeitsdaten
        imlTvHierarchie.Images.Add("tree_pronr_closed", My.Resources.tree_pro_closed) 'WIE OBEN
        imlTvHierarchie.Images.Add("tree_pronr_open", My.Resources.tree_pro_open) 'WIE OBEN
        imlTvHierarchie.Images.Add("tree_losnr_closed", My.Resources.flex_losnr)
        imlTvHierarchie.Images.Add("tree_losnr_open", My.Resources.flex_losnr)
        imlTvHierarchie.Images.Add("tree_baunr_closed", My.Resources.flex_baunr)
        imlTvHierarchie.Images.Add("tree_baunr_open", My.Resources.flex_baunr)
        imlTvHierarchie.Images.Add("tree_dinnr_closed", My.Resources.flex_dinnr)
        imlTvHierarchie.Images.Add("tree_dinnr_open", My.Resources.flex_dinnr)
        imlTvHierarchie.Images.Add("tree_lb_closed", My.Resources.flex_lb)
        imlTvHierarchie.Images.Add("tree_lb_open", My.Resources.flex_lb)
        imlTvHierarchie.Images.Add("tree_feinelement_closed", My.Resources.flex_elenrfein_blau)
        imlTvHierarchie.Images.Add("tree_feinelement_open", My.Resources.flex_elenrfein_rot)
        imlTvHierarchie.Images.Add("tree_grobelement_closed", My.Resources.flex_elenrgrob_blau)
        imlTvHierarchie.Images.Add("tree_grobelement_open", My.Resources.flex_elenrgrob_rot)
        imlTvHierarchie.Images.Add("tree_makroelement_closed", My.Resources.flex_elenrmak_blau)
        imlTvHierarchie.Images.Add("tree_makroelement_open", My.Resources.flex_elenrmak_rot)
        imlTvHierarchie.Images.Add("tree_gebaeudeelement_closed", My.Resources.flex_elenrgeb_blau)
        imlTvHierarchie.Images.Add("tree_gebaeudeelement_open", My.Resources.flex_elenrgeb_rot)

    End Sub

    ''' <summary>
    ''' Loads the four button images by key: white and yellow variants of the project filter, the
    ''' call into project management and the clearing of the structure filter.
    ''' </summary>
    Private Sub fill_imlBtnProFilter()

        imlBtnProFilter.Images.Clear()
        'PROJEKTFILTER - regeln was angezeigt wird
        imlBtnProFilter.Images.Add("btnprofilter_weiss", My.Resources.btnProFilter_weiss_Image)
        imlBtnProFilter.Images.Add("btnprofilter_gelb", My.Resources.btnProFilter_gelb_Image)
        'AUFRUF - projektverwaltung
        imlBtnProFilter.Images.Add("btnprojektverwaltung", My.Resources.btnCallProjektverwaltung_Image)
        'STRUKTURFILTER löschen
        imlBtnProFilter.Images.Add("btnclearstrukturfilter", My.Resources.btnDelStruktur_Image)

    End Sub

    ''' <summary>
    ''' Fills the grid image list. Most row types have a plain key and a "_markedrow" key, and "fre"
    ''' keys form a further variant of the number, sum and lb images.
    ''' </summary>
    Private Sub fill_imlFlex()

        imlFlex.Images.Clear()

        'begin Flex Kopftexte
        imlFlex.Images.Add("flex_pronr", My.Resources.flex_pronr)
        imlFlex.Images.Add("flex_losnr", My.Resources.flex_losnr)
        imlFlex.Images.Add("flex_baunr", My.Resources.flex_baunr)
        imlFlex.Images.Add("flex_dinnr", My.Resources.flex_dinnr)
        imlFlex.Images.Add("flex_dinnr_markedrow", My.Resources.flex_dinnr_markedrow)
        imlFlex.Images.Add("flex_dinnrfre", My.Resources.flex_dinnrfre)
        imlFlex.Images.Add("flex_dinnrfre_markedrow", My.Resources.flex_dinnrfre_markedrow)
        imlFlex.Images.Add("flex_kgsum", My.Resources.flex_kgsum)
        imlFlex.Images.Add("flex_kgsum_markedrow", My.Resources.flex_kgsum_markedrow)
        imlFlex.Images.Add("flex_kgsumfre", My.Resources.flex_kgsumfre)
        imlFlex.Images.Add("flex_kgsumfre_markedrow", My.Resources.flex_kgsumfre_markedrow)
        imlFlex.Images.Add("flex_lb", My.Resources.flex_lb)
        imlFlex.Images.Add("flex_lb_markedrow", My.Resources.flex_lb_markedrow)
        imlFlex.Images.Add("flex_lbfre", My.Resources.flex_lbfre)
        imlFlex.Images.Add("flex_lbfre_markedrow", My.Resources.flex_lbfre_markedrow)

        imlFlex.Images.Add("flex_frenrpos", My.Resources.flex_frenrpos)

        'Sonstige
        imlFlex.Images.Add("flex_arrow", My.Resources.flex_arrow)
        'Nummern für Hierarchieebenen
        imlFlex.Images.Add("flex_elenrfein_rot", My.Resources.flex_elenrfein_rot)
        imlFlex.Images.Add("flex_elenrgrob_rot", My.Resources.flex_elenrgrob_rot)
        imlFlex.Images.Add("flex_elenrmak_rot", My.Resources.flex_elenrmak_rot)
        imlFlex.Images.Add("flex_elenrgeb_rot", My.Resources.flex_elenrgeb_rot)
        imlFlex.Images.Add("flex_elenrfein_blau", My.Resources.flex_elenrfein_blau)
        imlFlex.Images.Add("flex_elenrgrob_blau", My.Resources.flex_elenrgrob_blau)
        imlFlex.Images.Add("flex_elenrmak_blau", My.Resources.flex_elenrmak_blau)
        imlFlex.Images.Add("flex_elenrgeb_blau", My.Resources.flex_elenrgeb_blau)
        imlFlex.Images.Add("flex_hierarchie_filled", My.Resources.flex_hierarchie_filled)
        imlFlex.Images.Add("flex_hierarchie_empty", My.Resources.flex_hierarchie_empty)

        imlFlex.Images.Add("flex_header", My.Resources.flex_header)

    End Sub

    ''' <summary>
    ''' Rebuilds the phase assignment menu and its ribbon twin from the current project's phases.
    ''' Both menus are cleared before the project check, so without a project they stay empty.
    ''' </summary>
    Private Sub fill_MenuPhasenZuordnen(ByVal parParentMenu As ToolStripMenuItem, ByVal parParentRibbonMenu As C1.Win.C1Ribbon.RibbonMenu)

        Dim bl_Pro As Boolean

        ' The customer number 3811 selects the alternative labels below, in the same way as in
        ' fill_imlTvProjekte.
        If _Kundennummer = 3811 Then
            bl_Pro = True
        Else
            bl_Pro = False
        End If

        parParentMenu.DropDownItems.Clear()

        parParentRibbonMenu.Items.Clear()

        If KoProjektAktuell Is Nothing Then
            Exit Sub
        End If

        With KoProjektAktuell

            Dim colObjects As Collection
            Dim arrMenuItems() As ToolStripItem

            colObjects = .CollOfKPLPhasen
            ' The array is sized for every phase, then trimmed to the filled count. Example:
            ' phases with IDs 0 to 3 give four slots, three are filled (i = 3), and ReDim Preserve
            ' cuts the array to three items.
            ReDim arrMenuItems(colObjects.Count - 1)

            Dim i As Integer = 0
            For Each colObject As cBaseKPLPhase In colObjects
                'ID = 0 ist Standard Zielkostenplan
                If colObject.ID > 0 Then
                    ' A customer phase name equal to the standard name is passed through Trt for
                    ' translation; otherwise the customer's own name is shown as it is.
                    Dim phasenameKunde As String = colObject.PhasenameKunde
                    Dim phasenameStandard As String = colObject.PhasenameStandard
                    Dim phase As String = colObject.PhasenameKunde
                    If phasenameStandard = phasenameKunde Then phase = Trt(phasenameKunde)

                    Dim bmp As Image = Nothing

                    ' Only phases 1 to 3 get an icon; other phases appear without an image.
                    If colObject.Phase >= 1 And colObject.Phase <= 3 Then bmp = New cKoKPLPhase(colObject).SmallImage
                    Dim sTsmRoot As ToolStripMenuItem

                    ' In this branch the labels run in reverse order: phase 1 shows the V3 text,
                    ' phase 2 V2 and phase 3 V1, each followed by the phase name in brackets.
                    If bl_Pro And (colObject.Phase >= 1 And colObject.Phase <= 3) Then
                        Select Case colObject.Phase
                            Case 1
                                sTsmRoot = New ToolStripMenuItem(Trt("V3") & " (" & phase & ")", bmp)
                            Case 2
                                sTsmRoot = New ToolStripMenuItem(Trt("V2") & " (" & phase & ")", bmp)
                            Case 3
                                sTsmRoot = New ToolStripMenuItem(Trt("V1") & " (" & phase & ")", bmp)
                            Case Else
                                sTsmRoot = New ToolStripMenuItem(Trt("Phase ") & colObject.Phase & " (" & phase & ")", bmp)
                        End Select
                    Else
                        ' All other cases show the phase number followed by the name that
                        ' SetLPH2KPLPhasenBez returns for it.
                        sTsmRoot = New ToolStripMenuItem(Trt("Phase ") & colObject.Phase & " (" & SetLPH2KPLPhasenBez(phase, colObject.Phase) & ")", bmp)
                    End If

                    sTsmRoot.Name = "popmnuPhase_" & colObject.Phase
                    ' The Tag holds the phase number, which the click handler converts back to an
                    ' Integer and the ribbon loop below uses as a collection key.
                    sTsmRoot.Tag = colObject.Phase

                    'wenn die Phase schon gesetzt ist, dann soll sie auch gecheckt und mit der richtigen Farbe immer dargestellt werden (von oben nach unten)
                    If .KoBKBNetAktuell IsNot Nothing AndAlso .KoBKBNetAktuell.Phase = colObject.Phase Then
                        Dim bmpP As Image = New cKoKPLPhase(colObject).SmallPressedImage
                        sTsmRoot.Checked = True
                        sTsmRoot.Image = bmpP
                    End If

                    AddHandler sTsmRoot.Click, AddressOf popmnuPhaseXZuordnen_Click

                    'zum Array
                    arrMenuItems(i) = sTsmRoot

                    i = i + 1
                End If
            Next

            If arrMenuItems Is Nothing Then Exit Sub

            ' Trims the unused slots left by phases that were skipped because of ID 0.
            If i < arrMenuItems.Length Then ReDim Preserve arrMenuItems(i - 1)

            If arrMenuItems.Length > 0 Then
                parParentMenu.DropDownItems.AddRange(arrMenuItems)
            End If

            Dim aenderungsart As C1.Win.C1Ribbon.RibbonToggleButton

            ' Every menu item is mirrored into a ribbon toggle button with the same Tag and Text;
            ' Pressed follows Checked.
            For Each mnuItem As ToolStripMenuItem In parParentMenu.DropDownItems
                aenderungsart = New C1.Win.C1Ribbon.RibbonToggleButton With {
                    .Name = "RibbonToggleButtonPhase_" & mnuItem.Tag.ToString
                }

                Dim p As String = mnuItem.Tag.ToString
                ' The Tag string is used as the key into CollOfKPLPhasen, so phases must be keyed
                ' there by their phase number as text.
                With KoProjektAktuell.CollOfKPLPhasen.Item(p)

                    aenderungsart.SmallImage = New cKoKPLPhase(KoProjektAktuell.CollOfKPLPhasen.Item(p)).SmallImage
                    aenderungsart.SmallPressedImage = New cKoKPLPhase(KoProjektAktuell.CollOfKPLPhasen.Item(p)).SmallPressedImage

                End With

                aenderungsart.Tag = mnuItem.Tag

                aenderungsart.Text = mnuItem.Text

                aenderungsart.Pressed = mnuItem.Checked
                AddHandler aenderungsart.Click, AddressOf RibbonToggleButtonPhaseXZuordnen_Click

                parParentRibbonMenu.Items.Add(aenderungsart)
            Next

        End With

    End Sub

    ''' <summary>
    ''' The sender's Tag holds the phase number, and the menu assigns it to the current estimate of
    ''' the current project.
    ''' </summary>
    Private Sub popmnuPhaseXZuordnen_Click(ByVal sender As Object, ByVal e As EventArgs)
        If sender.GetType Is GetType(ToolStripMenuItem) Then
            Dim phase As Integer = sender.Tag
            SetPhaseOfSchaetzung(KoProjektAktuell.KoBKBNetAktuell, phase)
        End If
    End Sub
    ''' <summary>
    ''' Toggles the estimate's phase: assigning the phase it already has resets it to 0, and any
    ''' other value is set. Example: an estimate in phase 2 goes to 0 when phase 2 is chosen and to
    ''' 3 when phase 3 is chosen.
    ''' </summary>
    Private Sub SetPhaseOfSchaetzung(ByVal parKoBKBNet As cKoBKBNet, ByVal parPhase As Integer)

        If parKoBKBNet Is Nothing OrElse parKoBKBNet.KoProjektParent Is Nothing Then
            Exit Sub
        End If

        With parKoBKBNet
            Dim phase As Integer = parPhase
            Dim koProjekt As cKoProjekt = .KoProjektParent
            Dim koBkbNet As cKoBKBNet

            koBkbNet = parKoBKBNet
            With koBkbNet
                If .Phase = phase Then
                    .SetPhase(0)
                    phase = 0
                Else
                    .SetPhase(phase)
                End If

                ' The icons of all siblings of the selected node are redrawn, which assumes that
                ' the selected node is a child and that each node's Name is its key in
                ' KoBKBNetCol.
                With tvProjekte.SelectedNode.Parent
                    Dim tn As TreeNode
                    For Each tn In .Nodes
                        Dim tnKoBkbNet As cKoBKBNet
                        tnKoBkbNet = koProjekt.KoBKBNetCol(tn.Name)
                        With tnKoBkbNet
                            Dim key As String
                            Dim nameAppendixAktiveSch As String = ""
                            If tnKoBkbNet.AktiveSchaetzung Then
                                nameAppendixAktiveSch = "a"
                            End If
                            ' The key is chosen in three steps, and each later step overrides the
                            ' earlier one: first the number-based key, then treekov for a
                            ' comparison estimate, then the phase key. Example: LfdNr 4, active,
                            ' phase 2 gives "treeko4a", which becomes "treekoph2a"; LfdNr 12,
                            ' inactive, without a phase or comparison flag, stays "treekox".
                            If (tnKoBkbNet.LfdNr > 0 And tnKoBkbNet.LfdNr < 10) Then
                                key = "treeko" & tnKoBkbNet.LfdNr & nameAppendixAktiveSch
                            Else
                                key = "treekox" & nameAppendixAktiveSch
                            End If

                            ' treekov has no active variant, so the "a" suffix is dropped for
                            ' comparison estimates unless a phase key replaces it.
                            If tnKoBkbNet.bVergl = -1 Then
                                key = "treekov"
                            End If

                            ' The phase key wins over the comparison flag: an estimate with bVergl
                            ' = -1 in phase 1 shows "treekoph1".
                            If tnKoBkbNet.Phase > 0 And tnKoBkbNet.Phase <= 3 Then
                                key = "treekoph" & tnKoBkbNet.Phase & nameAppendixAktiveSch
                            End If

                            ' The same key serves as the selected image, so the icon does not
                            ' change when the node is selected.
                            tn.ImageKey = key
                            tn.SelectedImageKey = key
                        End With
                    Next

                    ' The other status bar texts are read back unchanged, so SetStatusBarLabels,
                    ' which takes all six texts, rewrites only the phase text.
                    Dim txt_StatusbarLabel_AktDetailAnzeige As String = LBAktDetailAnzeige.Text
                    Dim txt_StatusbarLabel_BruttoNetto As String = LBBruttoNetto.Text
                    Dim txt_StatusbarLabel_AktiveSchaetzung As String = LBAktiveSchaetzung.Text
                    Dim txt_StatusbarLabel_Phase = ""
                    Dim key1 As String
                    ' The phase label stays empty when the estimate is left without a phase above 0.
                    If koProjekt IsNot Nothing AndAlso koBkbNet IsNot Nothing AndAlso phase > 0 Then
                        key1 = phase.ToString
                        txt_StatusbarLabel_Phase = ""
                        ' If the phase number is not a key in the collection, the name stays empty
                        ' and the label becomes "***  - " plus the translated PHASE text and the
                        ' number in brackets.
                        If koProjekt.CollOfKPLPhasen.Contains(key1) Then
                            With CType(koProjekt.CollOfKPLPhasen.Item(key1), cBaseKPLPhase)
                                Dim phasenameKunde As String = .PhasenameKunde
                                Dim phasenameStandard As String = .PhasenameStandard
                                Dim phase1 As String = .PhasenameKunde
                                If phasenameStandard = phasenameKunde Then phase1 = Trt(phasenameKunde)
                                txt_StatusbarLabel_Phase = SetLPH2KPLPhasenBez(phase1, .Phase)
                            End With
                        End If

                        ' Example for phase 2 with the name "Entwurf": the label reads "***
                        ' Entwurf - PHASE (2)  ***", with PHASE passed through Trt.
                        txt_StatusbarLabel_Phase = "*** " & txt_StatusbarLabel_Phase & " - " & Trt("PHASE") & " (" & key1 & ")  ***"
                    End If

                    Dim txt_StatusbarLabel_Lesestatus As String = LBLesestatus.Text
                    Dim txt_StatusbarLabel_Position As String = LBPosition.Text


                    'Statusbar füllen
                    SetStatusBarLabels(txt_StatusbarLabel_AktDetailAnzeige, txt_StatusbarLabel_BruttoNetto, txt_StatusbarLabel_AktiveSchaetzung, txt_StatusbarLabel_Phase, txt_StatusbarLabel_Lesestatus, txt_StatusbarLabel_Position)

                End With

            End With

        End With

    End Sub
End Class
