' Handles the menu, ribbon and child-form events of the main form's cost-estimation view, and
' keeps the detail grid C1FlexGridClassicDetail in step with the element detail form
' (frmElementDetails) and the position long form (globFrmPosLangform). Menu handlers confirm with
' the user, then call form-level routines for deleting rows, zeroing the budget column, backing up
' and restoring projects, and opening the element catalog. Child-form handlers find a grid row by
' the key "D" & ID, recompute EPZuschlag as EPFaktor * EP, write the values into the row and pass
' it to flexDetailAfterEdit as if MENGE had been edited. Navigation handlers move the grid
' selection to the previous or next ELENR row, or to the previous or next FRENR row of type
' POSITION.
Imports OleDbStandIn

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1Ribbon

Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.Allgemein.BPSearchDialogNET
Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports GaebToolBoxV330

Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Module level vars"

#End Region

#Region " Forms / Dialogs "

#End Region

#Region "Controls"

#End Region

    ''' <summary>
    ''' Acts only in the cost-estimation view. A "No" answer only sets bCon to False, so the Try
    ''' block still runs: the cursor animation starts and ends and doMenuConfiguration runs whether
    ''' or not anything is deleted.
    ''' </summary>
    Private Sub mnuLoescheNULLWertZeilen_Click(sender As Object, e As EventArgs) Handles mnuLoescheNULLWertZeilen.Click
        If bIsKostenschaetzungView Then 'R3052
            'R3183 Start
            Dim bCon As Boolean = True
            If MsgBox(Trt("Es werden alle Zeilen mit Schätzwert 0,00 EUR gelöscht. Fortfahren?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, Trt("Zeilen löschen")) = MsgBoxResult.No Then
                bCon = False
            End If
            'R3183 End
            Try
                StartCursorAnimation(False)
                If bCon Then 'R2100 'R3183
                    ' getNULLWerteObjects gathers the rows whose estimate is zero, and
                    ' delPositionen removes them as one collection.
                    Dim colNULLWerte As Collection = getNULLWerteObjects()
                    delPositionen(colNULLWerte, True)
                End If
            Catch ex As Exception
                ' Errors are shown to the user and not rethrown, so the Finally block always
                ' restores the cursor and the menu state.
                MsgBox("Sub mnuLoescheNULLWertZeilen_Click: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
            Finally
                EndCursorAnimation()
                doMenuConfiguration()
            End Try
        End If 'R3052
    End Sub
    Private Sub mnuBudgetAlsSchaetzwertUebernehmen_Click(sender As Object, e As EventArgs) Handles mnuBudgetAlsSchaetzwertUebernehmen.Click
        ' The ribbon entry reuses the popup-menu handler, so both entries share one code path.
        popmnuBudgetAlsSchaetzwertUebernehmen_Click(sender, e)
    End Sub

    Private Sub mnuSchaetzwertAlsBudgetUebernehemen_Click(sender As Object, e As EventArgs) Handles mnuSchaetzwertAlsBudgetUebernehemen.Click
        ' Delegates to the popup-menu handler in the same way as the budget-to-estimate entry.
        popmnuSchaetzwertAlsBudgetUebernehmen_Click(sender, e)
    End Sub

    Private Sub mnuBudgetspalteAuf0Setzen_Click(sender As Object, e As EventArgs) Handles mnuBudgetspalteAuf0Setzen.Click
        ' Needs both a current project and a current BKBNet, otherwise nothing happens.
        If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
            Dim bDo As Boolean = True
            ' A locked budget column asks one extra question. For a locked column the user must
            ' answer Yes twice before setzeGPBudgetNull runs; for an unlocked column one Yes is
            ' enough, and a No at any prompt leaves the values unchanged.
            If KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt Then
                If Not MsgBox(Trt("Budgetspalte ist gesperrt. Trotzdem überschreiben?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("0 -> Budget")) = MsgBoxResult.Yes Then
                    bDo = False
                End If
            End If
            If bDo Then
                If MsgBox(Trt("Budgetwerte werden auf 0 gesetzt!") & vbNewLine _
                          & Trt("Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("0 -> Budget")) = MsgBoxResult.Yes Then
                    setzeGPBudgetNull()
                End If
            End If
        End If
    End Sub
    Private Sub mnuSichernProjekte_Click(sender As Object, e As EventArgs) Handles mnuSichernProjekte.Click
        ' Runs only while a project node is selected. The current project is saved with
        ' projektSpeichern first, so the backup made by sichernProjekte includes pending edits.
        If tvProjekte.SelectedNode Is Nothing = False Then
            Dim i As Integer = 0
            projektSpeichern(True, i, False, False)
            sichernProjekte()
        End If
    End Sub
    Private Sub mnuZuruecksichernProjekte_Click(sender As Object, e As EventArgs) Handles mnuZuruecksichernProjekte.Click
        ' ruecksicherungProjekt has three outcomes: Nothing (nothing is done), an empty string (no
        ' backup was found), or the restored file name, whose extension decides how the project
        ' node is found again.
        Dim strRückGesichert As String = ruecksicherungProjekt()
        If strRückGesichert Is Nothing = False Then
            Dim strPro As String = ""
            If strRückGesichert = "" Then
                'Fehler, kein Backup gefunden
                fill_tvProjekte(cmbProFilter.Text)
                If tvProjekte.Nodes.Count > 0 AndAlso tvProjekte.SelectedNode Is Nothing Then
                    tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                End If
            Else
                ' After a restore the tree is refilled without a filter, so the restored project
                ' can be found even if the active filter would hide it.
                fill_tvProjekte("")
                If strRückGesichert.EndsWith(".BP3KS") Then
                    'Kostenschätzung 
                    strPro = strRückGesichert.Substring(0, strRückGesichert.Length - ".BP3KS".Length)
                    Dim cpro As New cBaseProjekt
                    cpro.ProNr = strPro
                    cpro.Laden()
                    ' Uses the non-short-circuit And, so both sides are evaluated. cpro.ID > 0
                    ' means Laden found the project. Tree node keys have the form "P" & ID.
                    If tvProjekte.Nodes.Count > 0 And cpro.ID > 0 Then
                        Dim strPID As String = "P" & cpro.ID
                        Try
                            ' Nodes.Find returns an empty array when no key matches, so indexing
                            ' (0) throws; the Catch then falls back to the first root node.
                            tvProjekte.SelectedNode = tvProjekte.Nodes.Find(strPID, False)(0)
                            tvProjekte.SelectedNode.Expand()
                        Catch
                            tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                        End Try
                    End If
                ElseIf strRückGesichert.EndsWith(".BP3LV") Or strRückGesichert.EndsWith(".BP3KO") Or strRückGesichert.EndsWith(".BP3OB") Or strRückGesichert.EndsWith(".BP3RB") Or strRückGesichert.EndsWith(".BP3EK") Then
                    If strRückGesichert.EndsWith(".BP3LV") Then
                        ' For .BP3LV names the project number is the text before the first "__",
                        ' e.g. "4711__LV01.BP3LV" gives "4711".
                        Dim intPos As Integer = strRückGesichert.IndexOf("__")
                        strPro = strRückGesichert.Substring(0, intPos)
                    Else
                        ' All of these extensions are six characters long, so the length of
                        ' ".BP3KO" works for .BP3OB, .BP3RB and .BP3EK too, e.g. "4711.BP3RB"
                        ' gives "4711".
                        Dim intLen As Integer = ".BP3KO".Length
                        strPro = strRückGesichert.Substring(0, strRückGesichert.Length - intLen)
                    End If
                    Dim cpro As New cBaseProjekt
                    cpro.ProNr = strPro
                    cpro.Laden()
                    If tvProjekte.Nodes.Count > 0 And cpro.ID > 0 Then
                        Dim strPID As String = "P" & cpro.ID
                        Try
                            tvProjekte.SelectedNode = tvProjekte.Nodes.Find(strPID, False)(0)
                            tvProjekte.SelectedNode.Expand()
                        Catch
                            tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                        End Try
                    End If

                ElseIf tvProjekte.Nodes.Count > 0 AndAlso tvProjekte.SelectedNode Is Nothing Then
                    tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                End If
            End If
        End If
    End Sub

    Private Sub C1Ribbon1_Click(sender As Object, e As EventArgs) Handles C1Ribbon1.Click
        ' The save counter passed by reference is not used afterwards; the click only triggers a
        ' save of the current project.
        Dim intRet As Integer = 0
        projektSpeichern(True, intRet, False, False)
    End Sub

    Private Sub C1Ribbon1_SizeChanged(sender As Object, e As EventArgs) Handles C1Ribbon1.SizeChanged
        ' Reapplies the current layout style whenever the ribbon's size changes.
        changeStyle(bShowClassicStyle)
    End Sub
    Private Sub SplitConMain_SplitterMoving(sender As Object, e As SplitterCancelEventArgs) Handles SplitConMain.SplitterMoving
        ' The splitter can be dragged only in the classic style; otherwise every move is
        ' cancelled.
        If bShowClassicStyle = False Then
            e.Cancel = True
        End If
    End Sub
    Private Sub mnuWindows7Programmansicht_Click(sender As Object, e As EventArgs) Handles mnuWindows7Programmansicht.Click
        ' The flag always ends up False, so this command always applies the non-classic style.
        bShowClassicStyle = Not bShowClassicStyle
        bShowClassicStyle = False
        changeStyle(bShowClassicStyle)
    End Sub

    Private Sub mnuElementeEinfuegenElementkatalog_Click(sender As Object, e As EventArgs) Handles mnuElementeEinfuegenElementkatalog.Click
        '=== Beginn Entwicklungsbereich Module ================================== 
        If bIsKostenschaetzungView Then 'R3052
            '== Toolbox aufrufen
            Dim oBKBNetDetailParent As cKoBKBNetDetail = Nothing
            ' The current detail row, or Nothing when there is no project, BKBNet or current
            ' detail, is what Start_BPEleKatStarter receives below.
            If KoProjektAktuell Is Nothing = False AndAlso KoProjektAktuell.KoBKBNetAktuell Is Nothing = False _
            AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing = False Then
                oBKBNetDetailParent = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
            End If
            Dim oBKBNetDetail As cKoBKBNetDetail = Nothing
            If KoProjektAktuell Is Nothing = False AndAlso KoProjektAktuell.KoBKBNetAktuell Is Nothing = False _
            AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing = False Then
                oBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                Dim bKoMode As Boolean = False
                If oBKBNetDetail.Kennung = "ELENR" Then
                    bKoMode = True
                ElseIf oBKBNetDetail.Kennung = "FRENR" AndAlso oBKBNetDetail.FRENRTyp = "POSITION" Then
                    bKoMode = True
                End If
                If bKoMode Then
                    oBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetParent(oBKBNetDetail)
                End If
            End If
            ' The flag is cleared before the catalog starter is called.
            _ELEMENTErsetzenMode = False
            Start_BPEleKatStarter(True, False, False, "", oBKBNetDetailParent)
        End If
        '=== Ende Entwicklungsbereich Module ==================================== 

    End Sub

    Private Sub frmElementDetails_BeforeElementChanged(sender As Object, parOldElementRoot As cKoBKBNetDetail, parNewElementRoot As cKoBKBNetDetail) Handles frmElementDetails.BeforeElementChanged
        '== Elementdaten aktualisieren, falls geändert
        Dim oFlex As C1FlexGridClassic = C1FlexGridClassicDetail
        ' Writes the leaving element's values back into its grid row only if the detail form has
        ' unsaved edits.
        If frmElementDetails.IsDirty AndAlso parOldElementRoot Is Nothing = False Then
            ' FindRow returns -1 when the key is missing. The bounds check below rejects that
            ' value and also rejects fixed header rows.
            Dim Row As Integer = oFlex.FindRow("D" & parOldElementRoot.ID) 'xxxNET: Kritisch(Räume): Hier als Zeilensuchkriterium bzw. FindRow(0 & ID) -> 0 muss immer stimmen.
            If Row >= oFlex.FixedRows And Row <= oFlex.Rows - 1 Then
                Dim decEP As Decimal = parOldElementRoot.EP
                Dim dblEPFaktor As Double = parOldElementRoot.EPFaktor
                ' The multiplication is done in Double and then converted to Decimal, e.g. EP 100
                ' with factor 1.15 gives an EPZuschlag of 115. The result is also stored on the
                ' element.
                Dim decEPZuschlag As Decimal = dblEPFaktor * decEP
                parOldElementRoot.EPZuschlag = decEPZuschlag
                Dim dblMenge As Double = parOldElementRoot.Menge
                Dim strNR As String = parOldElementRoot.Nr
                Dim strBezeichnung As String = parOldElementRoot.Bezeichnung
                oFlex.SetData(Row, oFlex.ColIndex("NR"), strNR.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("BEZEICHNUNG"), strBezeichnung.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EP"), decEP.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPFaktor"), dblEPFaktor.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPZuschlag"), decEPZuschlag.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("MENGE"), dblMenge.ToString)
                ' Runs the grid's after-edit routine on the MENGE column, the same path used for a
                ' quantity edit. IsDirty is cleared only when the row was found, so edits to an
                ' element that is not in the grid stay flagged.
                Call flexDetailAfterEdit(Row, oFlex.ColIndex("MENGE"), False, False)
                frmElementDetails.IsDirty = False
            End If
        End If
        oFlex = Nothing

    End Sub

    Private Sub frmElementDetails_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmElementDetails.FormClosed
        ' Drops the reference once the detail form closes, so later handlers see that no form is
        ' open.
        Me.frmElementDetails = Nothing
    End Sub
    Private Sub frmElementDetails_MoveToPrevNextElementInSchaetzung(sender As Object, parDirection As String) Handles frmElementDetails.MoveToPrevNextElementInSchaetzung
        Dim row As Integer = C1FlexGridClassicDetail.Row
        Dim rowNew As Integer = row
        With C1FlexGridClassicDetail
            Select Case parDirection
                Case "PREVIOUS"
                    ' Walks upward from the row above the current one and stops at the first ELENR
                    ' row; rows of any other kind are skipped. E.g. current row 6, ELENR at rows 2
                    ' and 9: PREVIOUS selects 2 and NEXT selects 9.
                    For idx As Integer = .Row - 1 To .FixedRows Step -1
                        Dim kk As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(idx)
                        If kk Is Nothing = False AndAlso kk.Kennung = "ELENR" Then
                            rowNew = idx
                            Exit For
                        End If
                    Next
                Case "NEXT"
                    For Idx As Integer = .Row + 1 To .Rows - 1
                        Dim kk As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(Idx)
                        If kk Is Nothing = False AndAlso kk.Kennung = "ELENR" Then
                            rowNew = Idx
                            Exit For
                        End If
                    Next
            End Select
            ' If no matching row exists, rowNew still equals row and the selection stays as it is.
            ' The row is scrolled into view before .Row is set, and setting .Row raises
            ' BeforeRowColChange.
            If Not rowNew = row AndAlso rowNew <= .Rows - 1 And rowNew >= .FixedRows Then
                Flex_MakeRowVisible(C1FlexGridClassicDetail, rowNew)
                .Row = rowNew
            End If
        End With

    End Sub

    Private Sub frmElementDetails_SaveButtonClicked(sender As Object, parElementRoot As cKoBKBNetDetail) Handles frmElementDetails.SaveButtonClicked
        Dim oFlex As C1FlexGridClassic = C1FlexGridClassicDetail
        '== Elementdaten aktualisieren, falls geändert
        If frmElementDetails.IsDirty AndAlso parElementRoot Is Nothing = False Then
            Dim Row As Integer = oFlex.FindRow("D" & parElementRoot.ID) 'xxxNET: Kritisch(Räume): Hier als Zeilensuchkriterium bzw. FindRow(0 & ID) -> 0 muss immer stimmen.
            If Row >= oFlex.FixedRows And Row <= C1FlexGridClassicDetail.Rows - 1 Then
                Dim decEP As Decimal = parElementRoot.EP
                Dim dblEPFaktor As Double = parElementRoot.EPFaktor
                Dim decEPZuschlag As Decimal = dblEPFaktor * decEP
                parElementRoot.EPZuschlag = decEPZuschlag
                Dim dblMenge As Double = parElementRoot.Menge
                Dim strNR As String = parElementRoot.Nr
                Dim strBezeichnung As String = parElementRoot.Bezeichnung
                oFlex.SetData(Row, oFlex.ColIndex("NR"), strNR.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("BEZEICHNUNG"), strBezeichnung.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EP"), decEP.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPFAKTOR"), dblEPFaktor.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPZUSCHLAG"), decEPZuschlag.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("MENGE"), dblMenge.ToString)
                Call flexDetailAfterEdit(Row, oFlex.ColIndex("MENGE"), False, False)
                frmElementDetails.IsDirty = False
            End If
        End If
        oFlex = Nothing
    End Sub

    Private Sub mnuNeueSchaetzungNachELEMENTE_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachELEMENTE.Click
        ' Starts a new cost estimate organised by elements with fixed choices. Only the unit-price
        ' and recommended-price keep flags are True; the hourly rate and price basis are left
        ' empty.
        Dim strNeuePosTyp As String = cKoKostenGrpHead.NachElemente
        Dim strGewünschterBürostundensatz As String = ""
        Dim strGewünschtePreisbasis As String = ""
        Dim bMehrzeiligerText As Boolean = False
        Dim bOhneMenge As Boolean = False
        Dim bEPbebehalten As Boolean = True
        Dim bUVPbehalten As Boolean = True
        Dim bWillkommentext As Boolean = False
        Dim bMehrwertsteuerBehalten As Boolean = False
        neuKostenschaetzung(strNeuePosTyp, strGewünschterBürostundensatz, strGewünschtePreisbasis, bMehrzeiligerText, bOhneMenge, bEPbebehalten, bUVPbehalten, bWillkommentext, bMehrwertsteuerBehalten)
    End Sub

    Private Sub TSCBMoveTo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TSCBMoveTo.SelectedIndexChanged
        ' Mirrors the toolbar combo box selection into the ribbon combo box.
        RibbonComboBoxGeheZuSchaetzungNavigation.SelectedIndex = TSCBMoveTo.SelectedIndex
    End Sub

    Private Sub RibbonComboBoxGeheZuSchaetzungNavigation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RibbonComboBoxGeheZuSchaetzungNavigation.SelectedIndexChanged
        ' Mirrors the ribbon combo box selection back into the toolbar combo box, so both
        ' navigation controls show the same choice.
        TSCBMoveTo.SelectedIndex = RibbonComboBoxGeheZuSchaetzungNavigation.SelectedIndex
    End Sub

    Private Sub C1FlexGridClassicDetail_BeforeRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexGridClassicDetail.BeforeRowColChange
        ' While IsFillingFrmElemente is set, every row or column change is cancelled, so the
        ' selection cannot move while the element form is being filled.
        If IsFillingFrmElemente Then 'R2702 Start
            e.Cancel = True
            Return
        End If
        If _AktuelleZeileHervorheben Then
            ' When the selected row changes, the old row's highlight is removed; fixed header rows
            ' are never highlighted, so they are skipped.
            If e.OldRange.r1 <> e.NewRange.r1 Then
                If e.OldRange.r1 >= C1FlexGridClassicDetail.FixedRows Then
                    zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, e.OldRange.r1, _BorderStandard_C1FlexGridClassicDetail)
                End If
            End If
        End If
    End Sub
#Region "Von ELE kopiert/umgestellt wegen Selectedindexchanged -> Beforerowcolchanged (R2773 06.11.2013)"
    Private Sub frmElementDetails_EventDoDBDKostenelemente(sender As Object, parDBDElement As cKoBKBNetDetail) Handles frmElementDetails.EventDoDBDKostenelemente
        If bIsKostenschaetzungView Then '[03.09.2014]
            If KoProjektAktuell Is Nothing = False AndAlso KoProjektAktuell.KoBKBNetAktuell Is Nothing = False _
                AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing = False Then
                ' If the element raising the event is not the current detail, the grid selection
                ' is moved to its row first, so the routines below work on that element.
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID <> parDBDElement.ID Then
                    With C1FlexGridClassicDetail
                        Dim row As Integer = .FindRow("D" & parDBDElement.ID)
                        If .Row <> row Then
                            .Row = row
                        End If
                    End With
                End If
                '[R2965]
                If parDBDElement.TextQuelle Is Nothing = False _
                AndAlso (parDBDElement.TextQuelle.ToUpper = "DBD-KOSELE" _
                OrElse parDBDElement.TextQuelle.ToUpper = "DBD-BIMELE") Then
                    Try
                        StartCursorAnimation(False)
                        Dim strDBD As String = "DBD"
                        If parDBDElement.TextQuelle.ToUpper = "DBD-BIMELE" Then
                            strDBD = "BIM"
                        End If
                        Call elementDBDKostenelementeEinfBearb(parDBDElement, strDBD)
                        Call updDetailPosition()
                        ' Once editing has finished, the shared DBD element connection is
                        ' disconnected and released.
                        If glob_bpDBDElemente Is Nothing = False Then
                            glob_bpDBDElemente.Disconnect()
                            glob_bpDBDElemente = Nothing
                        End If
                    Catch ex As Exception
                        ' Outside a development build only the exception message is shown.
                        If bIstEntwicklungNET() Then
                            MsgBox("frmElementDetails_EventDoDBDKostenelemente -> Exception: " & ex.Message, MsgBoxStyle.SystemModal, "EventDoDBDKostenelemente")
                        Else
                            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "EventDoDBDKostenelemente")
                        End If
                    Finally
                        EndCursorAnimation()
                    End Try
                End If
            End If
        End If '[03.09.2014]
    End Sub

#End Region
    Private Sub globFrmPosLangform_EventDoSTLBBau(sender As Object, parBKBNetDetailToSTLBBau As cKoBKBNetDetail) Handles globFrmPosLangform.EventDoSTLBBau
        If bIsKostenschaetzungView Then '[03.09.2014]
            If KoProjektAktuell Is Nothing = False AndAlso KoProjektAktuell.KoBKBNetAktuell Is Nothing = False _
               AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing = False Then
                ' Moves the grid selection to the position when it is not already the current
                ' detail, as in the DBD handler.
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID <> parBKBNetDetailToSTLBBau.ID Then
                    With C1FlexGridClassicDetail
                        Dim row As Integer = .FindRow("D" & parBKBNetDetailToSTLBBau.ID)
                        If .Row <> row Then
                            .Row = row
                        End If
                    End With
                End If
                ' Unlike the DBD handler, this check is exact and case-sensitive, so only
                ' "STLB-BAU" is handled.
                If parBKBNetDetailToSTLBBau.TextQuelle = "STLB-BAU" Then
                    Call positionSTLBBauEinfBearb(parBKBNetDetailToSTLBBau)
                    Call updDetailPosition()
                End If
            End If
        End If '[03.09.2014]
    End Sub
    Private Sub globFrmPosLangform_EventDoSTLB(sender As Object, parBKBNetDetailToSTLB As cKoBKBNetDetail) Handles globFrmPosLangform.EventDoSTLB
        If bIsKostenschaetzungView Then '[03.09.2014]
            If KoProjektAktuell Is Nothing = False AndAlso KoProjektAktuell.KoBKBNetAktuell Is Nothing = False _
               AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing = False Then
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID <> parBKBNetDetailToSTLB.ID Then
                    With C1FlexGridClassicDetail
                        Dim row As Integer = .FindRow("D" & parBKBNetDetailToSTLB.ID)
                        If .Row <> row Then
                            .Row = row
                        End If
                    End With
                End If
                ' Only the exact text source "STLB" is handled. A new empty collection is passed
                ' to positionSTLBEinfBearb on every call.
                If parBKBNetDetailToSTLB.TextQuelle = "STLB" Then
                    Dim colSTLBBau As New Collection
                    Call positionSTLBEinfBearb(parBKBNetDetailToSTLB, colSTLBBau)
                    Call updDetailPosition()
                End If
            End If
        End If '[03.09.2014]

    End Sub

    Private Sub globFrmPosLangform_MoveToPrevNextPositionInSchaetzung(sender As Object, parDirection As String) Handles globFrmPosLangform.MoveToPrevNextPositionInSchaetzung
        Dim row As Integer = C1FlexGridClassicDetail.Row
        Dim rowNew As Integer = row
        With C1FlexGridClassicDetail
            Select Case parDirection
                Case "PREVIOUS"
                    ' Same search as the element navigation, but it matches only FRENR rows of
                    ' type POSITION; FRENRTyp is checked for Nothing before it is compared.
                    For idx As Integer = .Row - 1 To .FixedRows Step -1
                        Dim kk As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(idx)
                        If kk Is Nothing = False AndAlso kk.Kennung = "FRENR" AndAlso kk.FRENRTyp Is Nothing = False AndAlso kk.FRENRTyp = "POSITION" Then
                            rowNew = idx
                            Exit For
                        End If
                    Next
                Case "NEXT"
                    For Idx As Integer = .Row + 1 To .Rows - 1
                        Dim kk As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(Idx)
                        If kk Is Nothing = False AndAlso kk.Kennung = "FRENR" AndAlso kk.FRENRTyp Is Nothing = False AndAlso kk.FRENRTyp = "POSITION" Then
                            rowNew = Idx
                            Exit For
                        End If
                    Next
            End Select
            ' Moves only when a matching row was found inside the data rows; otherwise the
            ' selection stays unchanged.
            If Not rowNew = row AndAlso rowNew <= .Rows - 1 And rowNew >= .FixedRows Then
                Flex_MakeRowVisible(C1FlexGridClassicDetail, rowNew)
                .Row = rowNew
            End If
        End With
    End Sub
#Region "Von der Detailmaske kopiert wegen selectedindexchanged -> beforerowcolchanged (R2773 06.11.2013)"
    Private Sub globFrmPosLangform_RABIBeforeNewFill(sender As Object, parOldKoBKBNetDetail As cKoBKBNetDetail, parNewKoBKBNetDetail As cKoBKBNetDetail) Handles globFrmPosLangform.RABIBeforeNewFill
        Dim oFlex As C1FlexGridClassic = C1FlexGridClassicDetail
        ' Runs before the long form loads another position. The user decides whether the leaving
        ' position's edits are kept.
        If globFrmPosLangform.SomethingChanged AndAlso parOldKoBKBNetDetail Is Nothing = False Then
            If MsgBox(Trt("Sollen die Änderungen an der Position gespeichert werden?"), MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Änderungen übernehmen")) = MsgBoxResult.Yes Then
                Dim Row As Integer = oFlex.FindRow("D" & parOldKoBKBNetDetail.ID) 'xxxNET: Kritisch(Räume): Hier als Zeilensuchkriterium bzw. FindRow(0 & ID) -> 0 muss immer stimmen.
                If Row >= oFlex.FixedRows And Row <= oFlex.Rows - 1 Then
                    ' Copies the form's controls into the object first, so EP, EPFaktor and Menge
                    ' below reflect the edits before EPZuschlag is recomputed and the object is
                    ' saved.
                    globFrmPosLangform.ControlsToKlasse(parOldKoBKBNetDetail)
                    '== EP-Zuschlag
                    Dim decEP As Decimal = parOldKoBKBNetDetail.EP
                    Dim dblEPFaktor As Double = parOldKoBKBNetDetail.EPFaktor
                    Dim decEPZuschlag As Decimal = dblEPFaktor * decEP
                    parOldKoBKBNetDetail.EPZuschlag = decEPZuschlag
                    parOldKoBKBNetDetail.Speichern()
                    parOldKoBKBNetDetail.WertChanged = True
                    ' The grid is refreshed after saving, and then the row found before the save
                    ' is overwritten with the object's values.
                    Call RefreshFlex(True)
                    oFlex.SetData(Row, oFlex.ColIndex("EP"), parOldKoBKBNetDetail.EP.ToString)
                    oFlex.SetData(Row, oFlex.ColIndex("EPFaktor"), parOldKoBKBNetDetail.EPFaktor.ToString)
                    oFlex.SetData(Row, oFlex.ColIndex("EPZuschlag"), parOldKoBKBNetDetail.EPZuschlag.ToString)
                    oFlex.SetData(Row, oFlex.ColIndex("MENGE"), parOldKoBKBNetDetail.Menge.ToString)
                    Call flexDetailAfterEdit(Row, oFlex.ColIndex("MENGE"), False, False)
                End If
            End If
            ' The change flag is cleared whatever the answer, so after "No" the edits are
            ' discarded and not asked about again.
            globFrmPosLangform.SomethingChanged = False
        End If
        oFlex = Nothing
    End Sub

#End Region
    Private Sub globFrmPosLangform_RABIFormClosed(sender As Object) Handles globFrmPosLangform.RABIFormClosed
        ' Drops the reference once the long form closes, so later handlers see that no form is
        ' open.
        globFrmPosLangform = Nothing
    End Sub
#Region "Von der Detailmaske kopiert wegen selectedindexchanged -> beforerowcolchanged (R2773 06.11.2013)"
    Private Sub globFrmPosLangform_SaveButtonClickedModeUpdate(sender As Object, parBKBNetDetailPositionToUpd As cKoBKBNetDetail, parCloseForm As Boolean) Handles globFrmPosLangform.SaveButtonClickedModeUpdate
        Dim oFlex As C1FlexGridClassic = C1FlexGridClassicDetail
        ' Unlike RABIBeforeNewFill, this neither asks the user nor calls ControlsToKlasse; it
        ' saves the object exactly as the form passed it.
        If globFrmPosLangform.SomethingChanged AndAlso parBKBNetDetailPositionToUpd Is Nothing = False Then
            Dim Row As Integer = oFlex.FindRow("D" & parBKBNetDetailPositionToUpd.ID) 'xxxNET: Kritisch(Räume): Hier als Zeilensuchkriterium bzw. FindRow(0 & ID) -> 0 muss immer stimmen.
            If Row >= oFlex.FixedRows And Row <= C1FlexGridClassicDetail.Rows - 1 Then
                '== EP-Zuschlag
                Dim decEP As Decimal = parBKBNetDetailPositionToUpd.EP
                Dim dblEPFaktor As Double = parBKBNetDetailPositionToUpd.EPFaktor
                Dim decEPZuschlag As Decimal = dblEPFaktor * decEP
                parBKBNetDetailPositionToUpd.EPZuschlag = decEPZuschlag
                parBKBNetDetailPositionToUpd.Speichern()
                parBKBNetDetailPositionToUpd.WertChanged = True
                Call RefreshFlex(True)
                oFlex.SetData(Row, oFlex.ColIndex("EP"), parBKBNetDetailPositionToUpd.EP.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPFaktor"), parBKBNetDetailPositionToUpd.EPFaktor.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("EPZuschlag"), parBKBNetDetailPositionToUpd.EPZuschlag.ToString)
                oFlex.SetData(Row, oFlex.ColIndex("MENGE"), parBKBNetDetailPositionToUpd.Menge.ToString)
                Call flexDetailAfterEdit(Row, oFlex.ColIndex("MENGE"), False, False)
                ' The change flag is cleared only when the row was found in the grid.
                globFrmPosLangform.SomethingChanged = False
            End If
        End If
        ' The form is closed when requested, even if nothing was saved.
        If parCloseForm Then
            globFrmPosLangform.Close()
        End If
        oFlex = Nothing
    End Sub

#End Region

End Class
