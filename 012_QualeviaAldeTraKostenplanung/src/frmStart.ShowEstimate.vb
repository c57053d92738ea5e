' Builds the collapse-level menus for the detail and comparison cost grids, and switches the form
' between a single cost estimate and a comparison overview picked in the project tree.
' viewKostenschaetzung loads the project and estimate named by a "K" node. It deals with a missing
' estimate database, then refreshes the headings and status bar, fills the detail grid and shows
' PanelKo. viewKostenschaetzungVgl does the same for an "X" node: it builds a cKoBKBVgl, fills the
' comparison grid, shows PanelKoVgl and finally calls fill_TSDDBCollapseGridVglMenu. Both menu
' builders number the levels with a running index kept in each item's Tag, and the shared collapse
' click handlers are attached to every such item.
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Ribbon counterparts of TSMIProjektebene, TSMILosebene and TSMIBauteilebene;
    ''' fill_TSDDBCollapseGridDetailMenu enables or disables each one together with its menu item
    ''' and gives both the same Tag.
    ''' </summary>
    Private WithEvents RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonLosebeneAufZuDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton

#Region "Detail-Grid mit Schätzung, Kosten, ..."


    ''' <summary>
    ''' Numbers the levels of the current estimate from the top, skipping absent ones: Projekt, Los
    ''' and Bauteil each take the next index only when present, and the cost-group hierarchy steps
    ''' continue from there. The ToolStrip items and the ribbon entries for the same level always
    ''' get the same Tag.
    ''' </summary>
    Private Sub fill_TSDDBCollapseGridDetailMenu()

        ' Running level index; it is only incremented for levels that exist, so Tags stay
        ' contiguous from 0.
        Dim inx As Integer = 0
        Dim nAnzahlBis As Integer

        Dim oKoBKBNetDetail As cKoBKBNetDetail
        Dim nNeuebKorA As Integer
        Dim nBisLevelTemp As Integer
        Dim nProPhase As Integer
        Dim nAnzahlHierarchieMenuPoits As Integer

        If KoProjektAktuell Is Nothing Then Exit Sub
        If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub

        If KoProjektAktuell.KoBKBNetAktuell.HasProjekt Then
            TSMIProjektebene.Enabled = True
            TSMIProjektebene.Tag = inx
            ' Removing before adding keeps a single subscription when the menu is rebuilt
            ' repeatedly; removing a handler that is not attached does nothing.
            RemoveHandler TSMIProjektebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click
            AddHandler TSMIProjektebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click

            RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Enabled = True
            RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Tag = inx
            RemoveHandler RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            AddHandler RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            inx += 1

        Else
            TSMIProjektebene.Enabled = False
            RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Enabled = False
        End If

        If KoProjektAktuell.KoBKBNetAktuell.HasLos Then
            TSMILosebene.Enabled = True
            TSMILosebene.Tag = inx
            RemoveHandler TSMILosebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click
            AddHandler TSMILosebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click

            RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Enabled = True
            RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Tag = inx
            RemoveHandler RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            AddHandler RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            inx += 1
        Else
            TSMILosebene.Enabled = False
            RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Enabled = False
        End If

        If KoProjektAktuell.KoBKBNetAktuell.HasBauteil Then
            TSMIBauteilebene.Enabled = True
            TSMIBauteilebene.Tag = inx
            RemoveHandler TSMIBauteilebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click
            AddHandler TSMIBauteilebene.Click, AddressOf Me.TSMICollapseDetailGrid_Click

            RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Enabled = True
            RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Tag = inx
            RemoveHandler RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            AddHandler RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
            inx += 1
        Else
            TSMIBauteilebene.Enabled = False
            RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Enabled = False
        End If


        If KoProjektAktuell.KoBKBNetAktuell.HasKostengruppen Then

            ' Default depth of the hierarchy, replaced below for element-based estimates.
            nNeuebKorA = KoProjektAktuell.KoBKBNetAktuell.MaxLevelOfTvDetailTree

            ' For element-based estimates the depth is the highest Level among the included
            ' element details; an empty collection leaves it at 0.
            If KoProjektAktuell.KoBKBNetAktuell.HasElemente Then
                Dim colEingebunden As Hashtable = KoProjektAktuell.KoBKBNetAktuell.getBKBDetailColOfELENREingebunden(Nothing)
                nBisLevelTemp = 0
                For Each oKoBKBNetDetail In colEingebunden.Values
                    nBisLevelTemp = Math.Max(nBisLevelTemp, oKoBKBNetDetail.Level)
                Next

                nNeuebKorA = nBisLevelTemp

            End If

            ' Number of hierarchy entries minus one. Example: Projekt and Los present (inx = 2)
            ' and depth 5 gives 3, so four entries "Hierarchie 1" to "Hierarchie 4" with Tags 2 to
            ' 5.
            nAnzahlBis = nNeuebKorA - inx

            TSMIKostengruppenebene.Enabled = True

            RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Enabled = True

            Dim genericResources As New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
            Dim RibbonItemMenuHierarchie() As System.Windows.Forms.ToolStripItem = Nothing
            ' When the depth is smaller than inx the array stays Nothing, the loop below runs zero
            ' times, and the Else branch further down disables both cost-group menus.
            If nAnzahlBis >= 0 Then ReDim RibbonItemMenuHierarchie(0 To nAnzahlBis)


            nAnzahlHierarchieMenuPoits = nAnzahlBis
            For nProPhase = 0 To nAnzahlHierarchieMenuPoits
                Dim oSubMenuLev As New System.Windows.Forms.ToolStripMenuItem
                oSubMenuLev.Name = "TSMIHierarchie" & CStr(nProPhase + 1)
                oSubMenuLev.Text = Trt("Hierarchie ") & nProPhase + 1
                oSubMenuLev.Tag = inx
                AddHandler oSubMenuLev.Click, AddressOf Me.TSMICollapseDetailGrid_Click
                RibbonItemMenuHierarchie(nProPhase) = oSubMenuLev

                inx += 1

            Next

            ' Both lists are cleared before refilling because the hierarchy items are created anew
            ' on every call.
            TSMIKostengruppenebene.DropDownItems.Clear()
            RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Items.Clear()

            If RibbonItemMenuHierarchie IsNot Nothing Then

                TSMIKostengruppenebene.DropDownItems.AddRange(RibbonItemMenuHierarchie)

                Dim iIndex As Integer = 0
                ' The ribbon buttons are derived from the dropdown items just added, so name, text
                ' and Tag match entry by entry.
                For Each oTSMIHierarchie As System.Windows.Forms.ToolStripMenuItem In TSMIKostengruppenebene.DropDownItems
                    Dim RibbonButtonHierarchie As New C1.Win.C1Ribbon.RibbonButton
                    RibbonButtonHierarchie.Name = "RibbonButtonHierarchie" & CStr(iIndex + 1)
                    RibbonButtonHierarchie.Text = Trt("Hierarchie ") & iIndex + 1
                    RibbonButtonHierarchie.Tag = oTSMIHierarchie.Tag
                    ' Only the first three hierarchy buttons get a small image from the form
                    ' resources.
                    If iIndex + 1 <= 3 Then RibbonButtonHierarchie.SmallImage = CType(genericResources.GetObject(RibbonButtonHierarchie.Name & ".SmallImage"), System.Drawing.Image)
                    AddHandler RibbonButtonHierarchie.Click, AddressOf Me.RibbonButtonCollapseDetailGrid_Click
                    RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Items.Add(RibbonButtonHierarchie)

                    iIndex += 1

                Next oTSMIHierarchie

            Else
                TSMIKostengruppenebene.Enabled = False

                RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Enabled = False
                Exit Sub
            End If


        Else
            TSMIKostengruppenebene.Enabled = False

            RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Enabled = False

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Builds the collapse menu for the comparison grid. The project-level item gets Tag 0 and the
    ''' hierarchy entries continue from 1. Only the first compared project and its first estimate
    ''' are examined, because every path through both loops ends in Exit For.
    ''' </summary>
    Private Sub fill_TSDDBCollapseGridVglMenu(ByVal parKoBKBVgl As cKoBKBVgl)

        Dim inx As Integer = 0
        Dim nNeuebKorA As Integer
        Dim nAnzahlBis As Integer

        Dim nBisLevelTemp As Integer

        Dim oKoBKBNetDetail As cKoBKBNetDetail

        ' With no compared projects the comparison menu items are left as they were.
        If parKoBKBVgl.KoProjektVglCol IsNot Nothing Then
            For Each oKoProjektVgl As cKoProjekt In parKoBKBVgl.KoProjektVglCol
                ' The project-level item is only ever enabled here, never disabled.
                TSMIProjektebeneVgl.Enabled = True
                TSMIProjektebeneVgl.Tag = inx
                inx += 1
                RemoveHandler TSMIProjektebeneVgl.Click, AddressOf Me.TSMICollapseVglGrid_Click
                AddHandler TSMIProjektebeneVgl.Click, AddressOf Me.TSMICollapseVglGrid_Click

                For Each oKoBKBNetVgl As cKoBKBNet In oKoProjektVgl.KoBKBNetCol
                    ' Lets pending window messages run before the totals are recalculated.
                    Application.DoEvents()

                    ' Totals are recomputed from the detail tree's root node so that StrukTiefe
                    ' below reflects the current data.
                    oKoBKBNetVgl.Aktualisiere_SummenNachDIN(CType(oKoBKBNetVgl.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail))

                    'Das ist das höchste Level der Schätzung
                    nNeuebKorA = oKoBKBNetVgl.SummenNachDIN.StrukTiefe

                    If oKoBKBNetVgl.HasElemente Then
                        'Level der Meister-Hierarchie muss nach unten verschoben werden
                        Dim colEingebunden As Hashtable = oKoBKBNetVgl.getBKBDetailColOfELENREingebunden(Nothing)
                        nBisLevelTemp = 0
                        For Each oKoBKBNetDetail In colEingebunden.Values
                            nBisLevelTemp = Math.Max(nBisLevelTemp, oKoBKBNetDetail.Level)
                        Next

                        ' Unlike the detail menu, one is subtracted from the highest element level
                        ' here.
                        nNeuebKorA = nBisLevelTemp - 1

                    End If


                    ' Example: StrukTiefe 4 with inx = 1 gives 3, so four entries with Tags 1 to
                    ' 4.
                    nAnzahlBis = nNeuebKorA - inx


                    ' A negative count disables the cost-group item and empties its dropdown.
                    If nAnzahlBis >= 0 Then

                        TSMIKostengruppenebeneVgl.Enabled = True

                        Dim RibbonItemMenuHierarchie() As System.Windows.Forms.ToolStripItem = Nothing
                        If nAnzahlBis >= 0 Then ReDim RibbonItemMenuHierarchie(0 To nAnzahlBis)

                        For nProPhase As Integer = 0 To nAnzahlBis
                            Dim oSubMenuLev As New System.Windows.Forms.ToolStripMenuItem
                            oSubMenuLev.Name = "TSMIHierarchie" & CStr(nProPhase + 1)
                            oSubMenuLev.Text = Trt("Hierarchie ") & nProPhase + 1
                            oSubMenuLev.Tag = inx
                            AddHandler oSubMenuLev.Click, AddressOf Me.TSMICollapseVglGrid_Click
                            RibbonItemMenuHierarchie(nProPhase) = oSubMenuLev

                            inx += 1

                        Next

                        TSMIKostengruppenebeneVgl.DropDownItems.Clear()
                        If RibbonItemMenuHierarchie IsNot Nothing Then

                            TSMIKostengruppenebeneVgl.DropDownItems.AddRange(RibbonItemMenuHierarchie)


                        Else
                            TSMIKostengruppenebeneVgl.Enabled = False
                            Exit Sub
                        End If

                        Exit For
                    Else
                        TSMIKostengruppenebeneVgl.Enabled = False
                        TSMIKostengruppenebeneVgl.DropDownItems.Clear()

                        Exit For
                    End If

                Next

                Exit For

            Next

        End If
        Exit Sub

    End Sub

#End Region

#Region "Detail-Grid"

    ''' <summary>
    ''' Shows the estimate chosen in the project tree in the detail grid. It first resolves the
    ''' project ID from the node's grandparent and the estimate from the node name. After loading,
    ''' it either handles a missing database or refreshes the headings, menus, status bar and grid,
    ''' and switches to PanelKo.
    ''' </summary>
    Private Sub viewKostenschaetzung(ByVal parSelTreeNode As TreeNode)

        ' Only nodes whose name starts with "K" are estimates; an empty name makes Substring
        ' throw.
        If parSelTreeNode.Name.Substring(0, 1) <> "K" Then Exit Sub

        Dim sKoName As String
        Dim nKoProjektBakAktuell As Integer
        Dim bSchaetzungCheckForceDeletion As Boolean
        Dim bProjektDBMissing As Boolean
        Dim sHint As String
        Dim bReadOnly As Boolean

        Dim sResizeText As String
        Dim sBruttoText As String
        Dim sAktivText As String
        Dim sPhaseText As String
        Dim nPhase As Integer
        Dim sLeseText As String
        Dim sSortTextFirstCol As String

        StartCursorAnimation(False)

        'Bei Schäzungswechsel Vergleichsprojekte ausblenden
        Dim sTempHint As String = ""
        ' Any shown comparison projects are hidden first whenever the estimate changes.
        vergleichsProjekteAusblenden(sTempHint)

        ' The grandparent's name without its first character must parse as the project ID, for
        ' example "P42" gives 42; a non-numeric rest makes CType throw.
        Dim sProjektNameParent As String = parSelTreeNode.Parent.Parent.Name
        sKoName = parSelTreeNode.Name

        nKoProjektBakAktuell = CType(sProjektNameParent.Substring(1), Integer)

        KoProjektAktuell.ID = nKoProjektBakAktuell
        If ShowVergleichsprojekteImTVProjekt Then
            ' When comparison projects are shown in the tree, the project is loaded with this
            ' type.
            KoProjektAktuell.LadenTyp = "no_bVergl"
        End If
        KoProjektAktuell.Laden()
        ' Flags the project for conversion whenever the stored value differs from the upper-cased
        ' project number.
        If KoProjektAktuell.Pro4KonvertierungDB <> KoProjektAktuell.ProNr.ToUpper Then
            KoProjektAktuell.Pro4KonvertierungDB = "DO_KONV_MAS"
        End If
        ' The estimate is looked up in the project's collection by the tree node's name.
        KoProjektAktuell.KoBKBNetAktuell = CType(KoProjektAktuell.KoBKBNetCol(sKoName), cKoBKBNet)

        LblKostenschaetzungName.Text = KoProjektAktuell.ProNr & sTreeTrenner & parSelTreeNode.Text

        bSchaetzungCheckForceDeletion = False
        bProjektDBMissing = False
        Try
            ' A load failure is treated as a missing estimate database and skips the whole display
            ' part below.
            KoProjektAktuell.KoBKBNetAktuell.Laden()

        Catch ex As Exception
            EndCursorAnimation()
            bProjektDBMissing = True

            ' Case-insensitive prefix match on the message; only this error offers deletion, while
            ' other errors just refresh the tree.
            If ex.Message.ToUpper.StartsWith("LastBaseClass_LadenError800".ToUpper) Then


                Dim sHintMessage As String = Trt("Datenbank kann nicht gefunden werden") & ": '" & KoProjektAktuell.KoBKBNetAktuell.DBNameOfDetail & "'. " & vbLf &
                                             Trt("Sollen die Schätzungseinträge zu diesem Projekt gelöscht werden?")


                ' DefaultButton2 makes "No" the default answer.
                If MsgBox(sHintMessage, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Datenbank nicht gefunden")) = MsgBoxResult.Yes Then

                    bSchaetzungCheckForceDeletion = True

                End If


            End If
        End Try

        ' Deletes the entries of every estimate of the project, not just the selected one, through
        ' a fresh cBaseBKBNet carrying each ID.
        If bSchaetzungCheckForceDeletion Then

            For Each oKoBkb As cKoBKBNet In KoProjektAktuell.KoBKBNetCol
                Dim oBasBkb As New cBaseBKBNet
                oBasBkb.ID = oKoBkb.ID
                oBasBkb.Loeschen()
            Next

        End If

        If bProjektDBMissing Then

            ' Moves the selection up to the project node when it is named with "P", otherwise
            ' clears it, and then rebuilds the tree.
            Dim oContainerParent As TreeNode = tvProjekte.SelectedNode.Parent.Parent
            If oContainerParent IsNot Nothing Then
                If oContainerParent.Name.StartsWith("P") Then
                    tvProjekte.SelectedNode = oContainerParent
                Else
                    tvProjekte.SelectedNode = Nothing
                End If
            End If

            mnuAktualisierenProjektbaum_Click(Nothing, Nothing)


        Else

            ' The summary grid is switched off for element-based estimates, and the flag records
            ' that this happened. When a later estimate is not element-based, the handler is
            ' called again to restore the grid and the flag is reset.
            If KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then
                If mnuZusfasGridEin.Checked Then
                    zusfasGridAusWegenElemente = True
                    mnuZusfasGridEin_Click(Nothing, Nothing)
                End If
            Else
                If zusfasGridAusWegenElemente Then
                    mnuZusfasGridEin_Click(Nothing, Nothing)
                End If
                zusfasGridAusWegenElemente = False
            End If

            Me.Text = Trt(GlobalAppName) & sTreeTrenner &
                      Trt("Projekt: ") & KoProjektAktuell.ProNr & " / " & KoProjektAktuell.KoBKBNetAktuell.Bezeichnung


            'Anhand der Währung > Brutto oder Netto anzeigen

            sHint = Trt("NETTO")
            If KoProjektAktuell.KoBKBNetAktuell.BruttoFlag Then sHint = Trt("BRUTTO")

            lblUeberschriftGridDetail.Text = Trt("Schätzungen eingeben") & " in " & KoProjektAktuell.KoBKBNetAktuell.Waehrung &
                                       "   *** " & sHint & " ***"

            If bIstEntwicklungNET() Then
                lblUeberschriftGridDetail.Text += "   -> Entwicklung: ProjektID (" & KoProjektAktuell.ID & "); KoID (" & KoProjektAktuell.KoBKBNetAktuell.ID & ")"
            End If

            lblUeberschriftGridNachDINNR.Text = Trt("Zusammenfassung auf 1.Hierarchiestufe")
            lblUeberschriftGridBudgetBuffer.Text = Trt("Budgetpuffer zur nächsthöheren Hierarchiestufe")

            ' The form's edit mode is handed to the estimate before IsReadOnly is evaluated and
            ' read back afterwards, so the form field holds the estimate's value after the check.
            KoProjektAktuell.KoBKBNetAktuell.nKPL_EDIT_yes1_no2 = nKPL_EDIT_yes1_no2
            bReadOnly = KoProjektAktuell.KoBKBNetAktuell.IsReadOnly
            nKPL_EDIT_yes1_no2 = KoProjektAktuell.KoBKBNetAktuell.nKPL_EDIT_yes1_no2
            If bReadOnly Then
                mnuBearbeiten.Enabled = False
            Else
                mnuBearbeiten.Enabled = True
            End If

            'Statusleiste initialisieren
            sResizeText = LBAktDetailAnzeige.Text
            ' First status bar fill, before the grid is built, without a row counter.
            sBruttoText = CStr(IIf(KoProjektAktuell.KoBKBNetAktuell.BruttoFlag, Trt("*** BRUTTO ***"), Trt("*** NETTO ***")))
            sAktivText = CStr(IIf(KoProjektAktuell.KoBKBNetAktuell.AktiveSchaetzung, "*** " & Trt("AKTIVE SCHÄTZUNG") & " ***", ""))
            sPhaseText = ""
            nPhase = KoProjektAktuell.KoBKBNetAktuell.Phase
            ' Phase 0 or below shows no phase text; a phase key missing from CollOfKPLPhasen still
            ' shows "PHASE (n)" with an empty designation.
            If nPhase > 0 Then
                Dim sPhaseKey As String = nPhase.ToString()
                Dim sPhaseBez As String = ""
                If KoProjektAktuell.CollOfKPLPhasen.Contains(sPhaseKey) Then
                    Dim oPhase As cBaseKPLPhase = CType(KoProjektAktuell.CollOfKPLPhasen(sPhaseKey), cBaseKPLPhase)
                    Dim sNameKunde As String = oPhase.PhasenameKunde
                    Dim sNameStandard As String = oPhase.PhasenameStandard
                    Dim sPhaseName As String = oPhase.PhasenameKunde
                    ' The customer name is only translated when it equals the standard name; a
                    ' customer-specific name is shown as entered.
                    If sNameStandard = sNameKunde Then
                        sPhaseName = Trt(sNameKunde)
                    End If
                    sPhaseBez = SetLPH2KPLPhasenBez(sPhaseName, oPhase.Phase)
                End If
                sPhaseText = "*** " & sPhaseBez & " - " & Trt("PHASE") & " (" & sPhaseKey & ")  ***"
            End If
            sLeseText = CStr(IIf(bReadOnly, "*** " & Trt("LESESTATUS") & " ***", ""))
            sSortTextFirstCol = ""
            SetStatusBarLabels(sResizeText, sBruttoText, sAktivText, sPhaseText, sLeseText, sSortTextFirstCol)

            C1FlexGridClassicDetail.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
            C1FlexGridClassicDetail.ShowCursor = False
            ' The grid cursor is only shown when the estimate has colour markers.
            If KoProjektAktuell.KoBKBNetAktuell.HasAnyFarbmerker Then C1FlexGridClassicDetail.ShowCursor = True
            fillFlex(True, Nothing, True)

            ' The status bar is built again after fillFlex, now from the label text as it stands
            ' after the fill and with a row counter.
            sResizeText = LBAktDetailAnzeige.Text
            sBruttoText = CStr(IIf(KoProjektAktuell.KoBKBNetAktuell.BruttoFlag, Trt("*** BRUTTO ***"), Trt("*** NETTO ***")))
            sAktivText = CStr(IIf(KoProjektAktuell.KoBKBNetAktuell.AktiveSchaetzung, "*** " & Trt("AKTIVE SCHÄTZUNG") & " ***", ""))
            sPhaseText = ""
            nPhase = KoProjektAktuell.KoBKBNetAktuell.Phase
            If nPhase > 0 Then
                Dim sPhaseKey As String = nPhase.ToString()
                Dim sPhaseBez As String = ""
                If KoProjektAktuell.CollOfKPLPhasen.Contains(sPhaseKey) Then
                    Dim oPhase As cBaseKPLPhase = CType(KoProjektAktuell.CollOfKPLPhasen(sPhaseKey), cBaseKPLPhase)
                    Dim sNameKunde As String = oPhase.PhasenameKunde
                    Dim sNameStandard As String = oPhase.PhasenameStandard
                    Dim sPhaseName As String = oPhase.PhasenameKunde
                    If sNameStandard = sNameKunde Then
                        sPhaseName = Trt(sNameKunde)
                    End If
                    sPhaseBez = SetLPH2KPLPhasenBez(sPhaseName, oPhase.Phase)
                End If
                sPhaseText = "*** " & sPhaseBez & " - " & Trt("PHASE") & " (" & sPhaseKey & ")  ***"
            End If
            sLeseText = CStr(IIf(bReadOnly, "*** " & Trt("LESESTATUS") & " ***", ""))
            With C1FlexGridClassicDetail
                ' Position and count of data rows. Example: FixedRows 1, Rows 11, Row 1 gives "1 /
                ' 10".
                sSortTextFirstCol = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)
            End With
            SetStatusBarLabels(sResizeText, sBruttoText, sAktivText, sPhaseText, sLeseText, sSortTextFirstCol)

            PanelPro.Hide()
            PanelKo.Show()
            PanelKoVgl.Hide()

            Try
                ' Tab page 1 is enabled while an estimate is being edited; errors here only
                ' surface in development builds.
                TabControlTrees.TabPages(1).Enabled = True 'Projektbearbeitung laufend
                TabControlTrees.TabPages(1).IsAccessible = True
                If tvProjekte.Visible And tvProjekte.Enabled Then tvProjekte.Focus()
            Catch ex As Exception
                If bIstEntwicklungNET() Then MsgBox("frmStart -> viewKostenschaetzung -> TabControlTrees: " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End Try

            ' Menu state is refreshed after the read-only and summary-grid state is settled.
            doMenuConfiguration()

            EndCursorAnimation()
        End If
    End Sub

#End Region

#Region "Vergleichs-Grid"

    ''' <summary>
    ''' Shows the comparison overview named by an "X" node for the project of its parent node, then
    ''' rebuilds the comparison collapse menu from the same cKoBKBVgl. Any exception ends the method
    ''' silently; the Finally block still refreshes the menus and ends the cursor animation,
    ''' including on the early Exit Sub.
    ''' </summary>
    Private Sub viewKostenschaetzungVgl(ByVal parSelTreeNode As TreeNode)

        Try
            ' Only "X" nodes are comparison overviews; the rest of the name is the overview name
            ' used below.
            If parSelTreeNode.Name.Substring(0, 1) <> "X" Then Exit Sub

            Dim nKoProjektBakAktuell As Integer
            Dim sFullText As String
            Dim oKoBKBVgl As cKoBKBVgl
            Dim sSortTextFirstCol As String

            'Bei Schäzungswechsel Vergleichsprojekte ausblenden
            Dim sTempHint As String = ""
            vergleichsProjekteAusblenden(sTempHint)


            ' Hides the quantity view before the comparison is shown.
            MassenHide()
            Dim sTVProjektÜbersichtName As String = parSelTreeNode.Name.Substring(1)

            If cKoKostenGrpHead.NachElemente = sTVProjektÜbersichtName Then 'el_Nr
            End If

            StartCursorAnimation(False)

            ' Unlike the detail view, the project node is the direct parent here; the name after
            ' its first character is parsed as the ID.
            Dim sProjektNameParent As String = parSelTreeNode.Parent.Name
            nKoProjektBakAktuell = CType(sProjektNameParent.Substring(1), Integer)

            KoProjektAktuell.ID = nKoProjektBakAktuell

            KoProjektAktuell.Laden()


            sFullText = Trt("Projekt: ") & KoProjektAktuell.ProNr & " " & KoProjektAktuell.ProBez &
                        ";" & Trt(" Übersicht: ") & cKoKostenGrpHead.GetAnzeigeNameFromName(sTVProjektÜbersichtName)
            Me.Text = Trt(GlobalAppName) & sTreeTrenner & sFullText

            'Statusleiste initialisieren
            SetStatusBarLabels(sFullText, "", "", "", "", "")

            lblUeberschriftGridVgl.Text = Trt("Vergleich der Schätzungen")

            ' The comparison object is built from the project ID and overview name and is shared
            ' by the grid fill and the collapse menu.
            oKoBKBVgl = New cKoBKBVgl(CType(nKoProjektBakAktuell, Long), sTVProjektÜbersichtName)
            fillFlexVgl(C1FlexGridClassicVgl, oKoBKBVgl, True)

            ' The status bar is rebuilt after the grid fill with the current label text and the
            ' row counter, computed as in the detail view.
            sFullText = LBAktDetailAnzeige.Text
            With C1FlexGridClassicVgl
                sSortTextFirstCol = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)
            End With

            SetStatusBarLabels(sFullText, "", "", "", "", sSortTextFirstCol)

            PanelPro.Hide()
            PanelKo.Hide()
            PanelKoVgl.Show()

            Try
                ' While a comparison is shown, tab page 1 is disabled and the first tab is
                ' selected.
                TabControlTrees.TabPages(1).Enabled = False 'Projektbearbeitung laufend
                TabControlTrees.TabPages(1).IsAccessible = False
                TabControlTrees.SelectTab(0)
            Catch ex As Exception
                If bIstEntwicklungNET() Then MsgBox("frmStart -> viewKostenschaetzungVgl -> TabControlTrees: " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End Try

            ' Built last, so its Tags refer to the grid just filled.
            fill_TSDDBCollapseGridVglMenu(oKoBKBVgl)

            Exit Sub

        Catch ex As Exception
        Finally
            doMenuConfiguration()
            EndCursorAnimation()
        End Try
    End Sub

#End Region

End Class
