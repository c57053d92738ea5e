' Part of the main form class. It reads a price and its quarter/year label from a price database
' file, and widens grid selections so that an open element's child rows are included. It also
' zeroes or deletes the current cost-estimate entry according to its Kennung and then rebuilds the
' detail grid and the hierarchy tree, and keeps the hierarchy tree and the detail grid in step on
' collapse, expand and select. The remaining handlers show or hide panels by moving splitter
' distances and open the estimate-parameter dialog. Most of these actions return early unless
' bIsKostenschaetzungView is set.
Imports OleDbStandIn
Imports System.Drawing.Printing
Imports BPCoreLibNET.core
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports BPSearchDialog
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1Ribbon
Imports BPStrukturIdReturn.ModBPStruIdReturnNet

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Preise"
    ''' <summary>
    ''' Builds the path from the "LB" directory given by WinPfad, the name passed in and the
    ''' extension ".BP3LB", and queries only if that file exists. The WHERE clause combines the
    ''' entry id and/or key with the price column. For example, parTexteID 12, parStammKey "A'B" and
    ''' column 3 give "POSID = 12 AND [Key] = 'A''B' AND [SpaltenNummer] = 3". The result is
    ''' Decimal.Zero unless the query finds exactly one row.
    ''' </summary>
    Private Function getPreisFromLB(ByVal parLBDBOhneExt As String, ByVal parTexteID As Integer, ByVal parStammKey As String, ByVal parPreisSpalte As Int16, ByRef parOutDatumStr As String) As Decimal
        getPreisFromLB = Decimal.Zero

        ' Without an id above zero or a non-empty key, nothing is queried and zero is returned, so
        ' the price column alone is never used as a filter.
        If parTexteID > 0 OrElse parStammKey <> "" Then
            Dim lbDB As String = ModBpIniNET.WinPfad("LB", False) & parLBDBOhneExt & ".BP3LB"
            If FunktionenNET.UexistNet(lbDB, False, True) Then
                Dim whereStr As String = ""
                If parTexteID > 0 Then whereStr &= "POSID = " & parTexteID.ToString
                If parStammKey <> "" Then
                    If whereStr <> "" Then whereStr &= " AND "
                    ' Single quotes are doubled so that a key containing an apostrophe stays
                    ' inside the SQL string literal.
                    whereStr &= "[Key] = '" & parStammKey.Replace("'", "''") & "'"
                End If
                If whereStr <> "" Then whereStr &= " AND "
                whereStr &= "[SpaltenNummer] = " & CStr(parPreisSpalte)
                Dim strSQLSelect As String = "SELECT Preis, Datum FROM Preise INNER JOIN [TEXTE] ON [TEXTE].ID = Preise.POSID WHERE " & whereStr
                Dim bpDT As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(lbDB, strSQLSelect)
                ' Zero matches and several matches are both treated as "no price", so an ambiguous
                ' lookup yields zero rather than an arbitrary row.
                If bpDT.Count = 1 Then
                    ' The row hashtables are read with upper-case column names, so each key is
                    ' upper-cased before lookup.
                    getPreisFromLB = CDec(bpDT.Item(0).Item("Preis".ToUpper))
                    ' The date text is cleared only when a price was found; on every other path
                    ' the caller's parOutDatumStr keeps its previous value.
                    parOutDatumStr = ""
                    If Not IsDBNull(bpDT.Item(0).Item("Datum".ToUpper)) Then
                        Dim Datum As Date = CDate(bpDT.Item(0).Item("Datum".ToUpper))
                        ' The label is the quarter number from DateToQuarter, a slash, then the
                        ' four-part year value of the date; a NULL date leaves the label empty.
                        parOutDatumStr = DateToQuarter(Datum).ToString & "/" & Datum.Year.ToString
                    End If
                End If
            End If
        End If
    End Function

#End Region 'Preise

#Region "Grid-Helper"

    ''' <summary>
    ''' Only in by-column or free selection mode: the selection corners are normalised first,
    ''' because a drag upward or leftward returns LastRow/LastCol smaller than FirstRow/FirstCol. If
    ''' rows 7 to 5 were selected, the range becomes 5 to 7; if GetChildRowsSepByKomma then returns
    ''' "8,9,10" for row 7, the selection is extended to row 10 across the same columns.
    ''' </summary>
    Private Sub doCompleteSelectionBySelectionModeFree()

        With C1FlexGridClassicDetail
            If .SelectionMode = SelModeSettings.flexSelectionByColumn Or .SelectionMode = SelModeSettings.flexSelectionFree Then
                Dim FirstRow As Integer = 0
                Dim FirstCol As Integer = 0
                Dim LastRow As Integer = 0
                Dim LastCol As Integer = 0
                .GetSelection(FirstRow, FirstCol, LastRow, LastCol)

                Dim minFirstRow As Integer = 0
                Dim minFirstCol As Integer = 0
                Dim maxLastRow As Integer = 0
                Dim maxLastCol As Integer = 0

                If FirstRow <= LastRow Then
                    minFirstRow = FirstRow
                    maxLastRow = LastRow
                Else
                    minFirstRow = LastRow
                    maxLastRow = FirstRow
                End If
                If FirstCol <= LastCol Then
                    minFirstCol = FirstCol
                    maxLastCol = LastCol
                Else
                    minFirstCol = LastCol
                    maxLastCol = FirstCol
                End If

                'Neuer Code für kpl. Selektion offenes Element
                Dim newLastRow As Integer = 0

                ' When the bottom of the selection is already the last grid row there is nothing
                ' below it to add, so the selection is left unchanged.
                If maxLastRow < .Rows - 1 Then
                    Dim strChildRows As String = ""
                    strChildRows = GetChildRowsSepByKomma(C1FlexGridClassicDetail, maxLastRow)
                    If strChildRows <> "" Then
                        Dim arrChildRows As String() = strChildRows.Split(CChar(","))
                        Dim arrUpper As Integer = arrChildRows.GetUpperBound(0)
                        ' Only a numeric final entry of the comma list is used as the new bottom
                        ' row; otherwise the selection stays as it was.
                        If IsNumeric(arrChildRows(arrUpper)) Then
                            newLastRow = Integer.Parse(arrChildRows(arrUpper))
                            ' The selection is only ever extended downward, never shrunk.
                            If newLastRow > maxLastRow Then .Select(minFirstRow, minFirstCol, newLastRow, maxLastCol)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' In list-box or by-row mode, child rows of the selected rows are collected as one
    ''' comma-separated string, and SelectRowsByStringSepByKomma then applies that combined row list
    ''' to the grid.
    ''' </summary>
    Private Sub doCompleteSelectionBySelectionModeListBox()
        Dim strStrings As String = ""

        With C1FlexGridClassicDetail
            If .SelectionMode = SelModeSettings.flexSelectionListBox Or .SelectionMode = SelModeSettings.flexSelectionByRow Then
                For i As Integer = 0 To .SelectedRows - 1
                    Dim aktRow As Integer = .SelectedRow(i)
                    ' The last grid row is skipped because nothing follows it, and so is any
                    ' selected row whose next row is already selected.
                    If aktRow < .Rows - 1 AndAlso Not .IsSelected(aktRow + 1) Then
                        strStrings &= GetChildRowsSepByKomma(C1FlexGridClassicDetail, aktRow) & ","
                    End If
                Next
            End If
        End With

        ' Each collected chunk ends in a comma, so the final one is trimmed before the string is
        ' handed on.
        If strStrings.EndsWith(",") Then strStrings = strStrings.Substring(0, strStrings.Length - 1)
        Call SelectRowsByStringSepByKomma(C1FlexGridClassicDetail, strStrings)
    End Sub

#End Region 'Grid-Helper

#Region "Allgemein"

#Region "Menü"

#Region "Position"

    ''' <summary>
    ''' Serves both the menu and the popup entry. After the user confirms, setNullAktuellePosition
    ''' is called with False so no second prompt appears, and rows 1 to the last row are recoloured.
    ''' The Finally block ends the cursor animation on every path, including a declined prompt or an
    ''' exception.
    ''' </summary>
    Private Sub mnuSetNullAktPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetNullAktPos.Click, popmnuSetNullAktPos.Click
        If Not bIsKostenschaetzungView Then Exit Sub
        Try
            If MsgBox(Trt("Es wird die aktuelle Zeile mit Unterzeilen auf NULL gesetzt. Fortfahren?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Zeilen löschen")) = MsgBoxResult.Yes Then
                Call StartCursorAnimation(False)
                Call setNullAktuellePosition(False)
                Call setCellColors(1, C1FlexGridClassicDetail.Rows - 1, False, False)
            End If
        Catch ex As Exception
            MsgBox("Sub mnuSetNullAktPos_Click: " & ex.Message, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            Call EndCursorAnimation()
        End Try
    End Sub

    ''' <summary>
    ''' With parWithMessage False the question is skipped. The current detail is zeroed through
    ''' setBKBNetDetailNull with its ID, and the grid is refreshed with prices. Nothing happens when
    ''' no detail is current.
    ''' </summary>
    Private Sub setNullAktuellePosition(ByVal parWithMessage As Boolean)
        If Not bIsKostenschaetzungView Then Exit Sub
        If Not parWithMessage OrElse
           MsgBox(Trt("Sollen die aktuelle Zeile und die hierarchisch untergeordneten Zeilen auf Null gesetzt werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Eintrag rücksetzen")) = MsgBoxResult.Yes Then
            If Not KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing Then
                With KoProjektAktuell.KoBKBNetAktuell
                    With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        KoProjektAktuell.KoBKBNetAktuell.setBKBNetDetailNull(.ID)
                    End With
                End With

                RefreshFlex(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the current detail's Kennung. PRONR deletes the whole estimate; LOSNR, BAUNR,
    ''' FRENR and ELENR each ask first and then remove their entry; DINNR is removed without asking.
    ''' After each removal the grid is refilled around a chosen row and the hierarchy tree is
    ''' rebuilt.
    ''' </summary>
    Private Sub delAktuellePosition()
        ' The timer state is read before anything else so that each confirmation dialog can pause
        ' the cursor animation and resume it only if it was running on entry.
        Dim wasTimerEnabled As Boolean = Me.timerCursorAnimation.Enabled
        If Not bIsKostenschaetzungView Then Exit Sub

        Dim refreshPrice As Boolean = False
        If Not KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing Then

            ' The estimated amount is read before deletion; a nonzero GPSchaetz means totals
            ' change, so the final RefreshFlex is asked to refresh prices.
            If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.GPSchaetz <> 0 Then
                refreshPrice = True
            End If

            With KoProjektAktuell.KoBKBNetAktuell
                With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    If .Kennung = "PRONR" Then
                        If wasTimerEnabled Then Call EndCursorAnimation()
                        If MsgBox(Trt("Soll tatsächlich die Kostenschätzung '") & KoProjektAktuell.KoBKBNetAktuell.Bezeichnung & Trt("' gelöscht werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Kostenschätzung löschen")) = MsgBoxResult.Yes Then
                            If wasTimerEnabled Then Call StartCursorAnimation(False)
                            delKostenschaetzung()
                        End If
                    ElseIf .Kennung = "LOSNR" Then
                        If wasTimerEnabled Then Call EndCursorAnimation()
                        If MsgBox(Trt("Soll das Los '") & .Nr & "' '" & .Bezeichnung & Trt("' gelöscht werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Los löschen")) = MsgBoxResult.Yes Then
                            If wasTimerEnabled Then Call StartCursorAnimation(False)
                            ' The row to land on after deletion is chosen as the next sibling,
                            ' else the previous sibling, else the parent, so fillFlexNeu always
                            ' gets the closest surviving entry when one exists.
                            Dim posNachbar As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetNachbarNext(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetNachbarPrevious(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetParent(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            ' The parent tree node's name is taken from TvDetailTreeNodeCache
                            ' under "D" plus the ID before the branch is removed. After
                            ' delLosAstFast the parent is fetched again from the cache by that
                            ' name instead of reusing the earlier node object.
                            Dim elternNode As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & .ID), TreeNode).Parent
                            Dim keyNameVonElternNode As String = elternNode.Name

                            KoProjektAktuell.KoBKBNetAktuell.delLosAstFast(.ID)
                            elternNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache(keyNameVonElternNode), TreeNode)
                            ' Clears the highlight on the current grid row before the grid is
                            ' refilled around the neighbour.
                            Call zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            Call fillFlexNeu(elternNode, posNachbar, True)
                            Call fillTreeViewHierarchie()
                        End If
                    ElseIf .Kennung = "BAUNR" Then
                        If wasTimerEnabled Then Call EndCursorAnimation()
                        If MsgBox(Trt("Soll das Bauteil '") & .Nr & "' '" & .Bezeichnung & Trt("' gelöscht werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Bauteil löschen")) = MsgBoxResult.Yes Then
                            If wasTimerEnabled Then Call StartCursorAnimation(False)
                            Dim posNachbar As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetNachbarNext(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetNachbarPrevious(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetParent(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            Dim elternNode As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & .ID), TreeNode).Parent
                            Dim keyNameVonElternNode As String = elternNode.Name

                            ' Same sequence as for LOSNR: capture the neighbour and the parent
                            ' node name, delete, re-fetch the parent node from the cache, then
                            ' refill grid and tree.
                            KoProjektAktuell.KoBKBNetAktuell.delBauteilAstFast(.ID)
                            elternNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache(keyNameVonElternNode), TreeNode)
                            Call zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            Call fillFlexNeu(elternNode, posNachbar, True)
                            Call fillTreeViewHierarchie()
                        End If
                    ' DINNR is deleted without confirmation and without pausing the animation. The
                    ' parent detail, found before deletion, serves both as the tree anchor (cache
                    ' key "D" plus its ID) and as the row to reselect.
                    ElseIf .Kennung = "DINNR" Then
                        Dim parent As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        parent = KoProjektAktuell.KoBKBNetAktuell.GetParent(parent)
                        KoProjektAktuell.KoBKBNetAktuell.delKostengruppenAstFast(.ID)
                        Dim elternNode As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & parent.ID), TreeNode)
                        Call zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                        Call fillFlexNeu(elternNode, parent, False)
                        Call fillTreeViewHierarchie()
                    ElseIf .Kennung = "FRENR" Then
                        If wasTimerEnabled Then Call EndCursorAnimation()
                        ' A free entry gets a generic prompt unless FRENRTyp is "POSITION" or
                        ' "UEBERSCHRIFT", which swap in a specific message and caption. Both texts
                        ' go through Trt when the dialog is shown.
                        Dim meldung As String = "Soll der freie Eintrag gelöscht werden: "
                        Dim caption As String = "'Freier Eintrag' löschen"
                        If Not .FRENRTyp Is Nothing Then
                            If .FRENRTyp = "POSITION" Then
                                meldung = "Soll die Position gelöscht werden: "
                                caption = "'Position' löschen"
                            End If
                            If .FRENRTyp = "UEBERSCHRIFT" Then
                                meldung = "Soll die Überschrift gelöscht werden: "
                                caption = "'Überschrift' löschen"
                            End If
                        End If
                        If MsgBox(Trt(meldung) & "'" & .Nr & "' '" & .Bezeichnung & "'", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt(caption)) = MsgBoxResult.Yes Then
                            If wasTimerEnabled Then Call StartCursorAnimation(False)
                            Dim posNachbar As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetNachbarNext(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetNachbarPrevious(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetParent(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            ' For FRENR, and likewise ELENR, the parent node object captured
                            ' before deletion is passed directly to fillFlexNeu, without the cache
                            ' re-lookup used for LOSNR and BAUNR.
                            Dim elternNode As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & .ID), TreeNode).Parent

                            KoProjektAktuell.KoBKBNetAktuell.delFreierEintrag(.ID)
                            Call zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            Call fillFlexNeu(elternNode, posNachbar, False)
                            Call fillTreeViewHierarchie()
                        End If
                    ElseIf .Kennung = "ELENR" Then
                        If wasTimerEnabled Then Call EndCursorAnimation()
                        If MsgBox(Trt("Soll das Element gelöscht werden: ") & "'" & .Nr & "' '" & .Bezeichnung & "'", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("'Element' löschen")) = MsgBoxResult.Yes Then
                            If wasTimerEnabled Then Call StartCursorAnimation(False)
                            Dim posNachbar As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetNachbarNext(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetNachbarPrevious(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If posNachbar Is Nothing Then posNachbar = KoProjektAktuell.KoBKBNetAktuell.GetParent(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            Dim elternNode As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & .ID), TreeNode).Parent

                            KoProjektAktuell.KoBKBNetAktuell.delElement(.ID)
                            Call zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            Call fillFlexNeu(elternNode, posNachbar, False)
                            Call fillTreeViewHierarchie()
                        End If
                    End If
                End With
            End With
        End If

        ' Runs on every path, including declined dialogs and an unhandled Kennung, with price
        ' refresh only when GPSchaetz was nonzero.
        Call RefreshFlex(refreshPrice)
    End Sub

#End Region 'Position

    ''' <summary>
    ''' Mirrors a tree collapse onto the detail grid. The grid row is found by the node's Name, and
    ''' only rows from 1 to the last row are changed, so a miss (-1) or row 0 is ignored.
    ''' </summary>
    Private Sub tvHierarchie_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHierarchie.AfterCollapse
        If Not e.Node Is Nothing Then
            With C1FlexGridClassicDetail
                Dim foundGridRow As Integer = .FindRow(e.Node.Name)
                If foundGridRow >= 1 And foundGridRow <= .Rows - 1 Then
                    .IsCollapsed(foundGridRow) = True
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the collapse handler: the matching grid row is expanded when the tree node opens.
    ''' </summary>
    Private Sub tvHierarchie_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHierarchie.AfterExpand
        If Not e.Node Is Nothing Then
            With C1FlexGridClassicDetail
                Dim foundGridRow As Integer = .FindRow(e.Node.Name)
                If foundGridRow >= 1 And foundGridRow <= .Rows - 1 Then
                    .IsCollapsed(foundGridRow) = False
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Finds the grid rows for the selected node, its parent and its grandparent, and expands the
    ''' two ancestors so the target row is visible before it is scrolled to the top and made
    ''' current. For PRONR, LOSNR or BAUNR rows the summary grid is refilled via fillFlexNachDINNR.
    ''' </summary>
    Private Sub tvHierarchie_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHierarchie.AfterSelect
        If Not e.Node Is Nothing Then
            With C1FlexGridClassicDetail
                Dim foundGridRow As Integer = .FindRow(e.Node.Name)
                Dim foundParentRow As Integer = -1
                Dim foundParentParentRow As Integer = -1
                Try
                    ' Near the root, Parent is Nothing; the exception is swallowed and the
                    ' affected row index stays -1, so no ancestor expansion happens for it.
                    foundParentRow = .FindRow(e.Node.Parent.Name)
                    foundParentParentRow = .FindRow(e.Node.Parent.Parent.Name)
                Catch ex As Exception
                End Try
                If foundGridRow >= 1 And foundGridRow <= .Rows - 1 Then
                    If foundParentParentRow >= 1 Then .IsCollapsed(foundParentParentRow) = False
                    If foundParentRow >= 1 Then .IsCollapsed(foundParentRow) = False
                    .TopRow = foundGridRow
                    .Row = foundGridRow
                    ' RowData of a grid row holds the key into KoBKBNetDetailCol, which is how the
                    ' row maps back to its detail object.
                    If CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(.RowData(.Row)), cKoBKBNetDetail).Kennung = "PRONR" OrElse
                       CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(.RowData(.Row)), cKoBKBNetDetail).Kennung = "LOSNR" OrElse
                       CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(.RowData(.Row)), cKoBKBNetDetail).Kennung = "BAUNR" Then
                        Call fillFlexNachDINNR(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(.RowData(.Row)))
                    End If
                End If
            End With
        End If
        ' When the tree does not have focus, its selected node gets _TreeSelectedNodeNoFocusColor
        ' so the selection stays visible; calls with a Nothing sender skip this step.
        If Not sender Is Nothing AndAlso sender.GetType.Equals(GetType(TreeView)) Then
            Dim tv As TreeView = CType(sender, TreeView)
            If Not tv.Focused Then
                Dim aktNode As TreeNode = tv.SelectedNode
                If Not aktNode Is Nothing Then
                    aktNode.BackColor = _TreeSelectedNodeNoFocusColor
                End If
            End If
        End If
    End Sub

    Private Sub tvHierarchie_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvHierarchie.BeforeCollapse
        ' Selecting the node before it collapses raises AfterSelect, so the grid scrolls to that
        ' entry as well.
        tvHierarchie.SelectedNode = e.Node
    End Sub

    Private Sub tvHierarchie_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvHierarchie.BeforeExpand
        ' As with collapse, selecting the node first keeps the grid position in step with the node
        ' being expanded.
        tvHierarchie.SelectedNode = e.Node
    End Sub

#End Region 'Menü

#Region "Zusammenfassungspositionen"

#Region "Spaltenverwaltung"

    Private Sub mnuZusfasGridEin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZusfasGridEin.CheckedChanged
        ' A minimum size of 1 lets the splitter move to distance 1, which is how the summary panel
        ' is hidden.
        SplitConHorzMain.Panel1MinSize = 1

        ' Any distance above 1 is remembered before the change, so showing the panel again
        ' restores the last visible height. If none was recorded, 50 is used; if the splitter
        ' rejects the value, the panel is set to 1 instead.
        If SplitConHorzMain.SplitterDistance > 1 Then fr = SplitConHorzMain.SplitterDistance
        If mnuZusfasGridEin.Checked Then
            If fr <= 1 Then fr = 50
            If fr > 1 Then
                Try
                    SplitConHorzMain.SplitterDistance = fr

                Catch ex As Exception
                    SplitConHorzMain.SplitterDistance = 1
                End Try
            End If
        Else
            SplitConHorzMain.SplitterDistance = 1
        End If

        ' The ribbon check box is mirrored from the menu state so both controls show the same
        ' setting.
        RibbonCheckBoxZusfassAnsichtFensterelemente.Checked = mnuZusfasGridEin.Checked
    End Sub

    Private Sub mnuZusfasGridEin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZusfasGridEin.Click
        ' Toggling Checked raises CheckedChanged, which does the actual resizing. Afterwards the
        ' summary grid is refreshed from SummenNachDINKoBKBNetDetail only when shown and when the
        ' estimate is not element-based.
        mnuZusfasGridEin.Checked = Not mnuZusfasGridEin.Checked
        If mnuZusfasGridEin.Checked And bIsKostenschaetzungView Then
            If Not KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then refreshFlexNachDINNR(KoProjektAktuell.KoBKBNetAktuell.SummenNachDINKoBKBNetDetail)
        End If
    End Sub

#End Region 'Spaltenverwaltung

#End Region 'Zusammenfassungspositionen

#Region "Unterer Bereich"

#Region "Spaltenverwaltung"

    Private Sub mnuUnterenBereichEinblenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnterenBereichEinblenden.Click
        ' Toggling raises CheckedChanged for the resizing; the budget buffer grid is refreshed
        ' only when it becomes visible in the estimate view.
        mnuUnterenBereichEinblenden.Checked = Not mnuUnterenBereichEinblenden.Checked
        If mnuUnterenBereichEinblenden.Checked And bIsKostenschaetzungView Then
            Call refresh_FlexBudgetPuffer()
        End If
    End Sub

    Private Sub mnuUnterenBereichEinblenden_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnterenBereichEinblenden.CheckedChanged
        SplitConHorzUnten.Panel2MinSize = 1
        ' The SplitterMoved handler is detached while the distance is set and reattached
        ' afterwards, so it does not fire during the change. It is then invoked once explicitly
        ' with Nothing arguments.
        RemoveHandler SplitConHorzUnten.SplitterMoved, AddressOf SplitConHorzUnten_SplitterMoved

        Dim gdh As Integer = 0
        If mnuUnterenBereichEinblenden.Checked Then
            ' The panel is shown at exactly the height of its header label plus the budget grid,
            ' measured from the bottom of the container; hiding leaves 1 pixel.
            gdh = lblUeberschriftGridBudgetBuffer.Height + C1FlexBudgetPuffer.Height
            SplitConHorzUnten.SplitterDistance = SplitConHorzUnten.Height - gdh
        Else
            gdh = 1
            SplitConHorzUnten.SplitterDistance = SplitConHorzUnten.Height - gdh
        End If

        AddHandler SplitConHorzUnten.SplitterMoved, AddressOf SplitConHorzUnten_SplitterMoved
        SplitConHorzUnten_SplitterMoved(Nothing, Nothing)

        RibbonCheckBoxBudgetpufferAnsichtFensterelemente.Checked = mnuUnterenBereichEinblenden.Checked
    End Sub

#End Region 'Spaltenverwaltung

#End Region ' Unterer Bereich

#Region "Treeansicht"

    Private Sub mnuTreeEinblenden_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeEinblenden.CheckedChanged
        SplitConRight.Panel1MinSize = 1

        ' As with the summary panel, the last distance above 1 is kept. Unlike that panel there is
        ' no default here, so if nothing above 1 was recorded the tree stays collapsed.
        If SplitConRight.SplitterDistance > 1 Then fs = SplitConRight.SplitterDistance

        If mnuTreeEinblenden.Checked Then
            If fs > 1 Then
                SplitConRight.SplitterDistance = fs
            End If
        Else
            SplitConRight.SplitterDistance = 1
        End If

        RibbonCheckBoxProBaumAnsichtFensterelemente.Checked = mnuTreeEinblenden.Checked
        Me.Refresh()
    End Sub

    Private Sub mnuTreeEinblenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeEinblenden.Click
        ' Only toggles Checked; the CheckedChanged handler does the resizing.
        mnuTreeEinblenden.Checked = Not mnuTreeEinblenden.Checked
    End Sub

#End Region 'Treeansicht

#Region "Aktiv-leiste"

    Private Sub mnuAktivleisteEinAusblenden_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAktivleisteEinAusblenden.CheckedChanged
        SplitConMain.Panel1MinSize = 1

        If SplitConMain.SplitterDistance > 1 Then ft = SplitConMain.SplitterDistance

        ' The activity bar is shown only when checked and the classic style is active; in every
        ' other case its splitter is set to 1.
        If mnuAktivleisteEinAusblenden.Checked And bShowClassicStyle Then
            If ft > 1 Then
                SplitConMain.SplitterDistance = ft
            End If
        Else
            SplitConMain.SplitterDistance = 1
        End If

        RibbonCheckBoxBudgetpufferAnsichtFensterelemente.Checked = mnuUnterenBereichEinblenden.Checked
        Me.Refresh()
    End Sub

    Private Sub mnuAktivleisteEinAusblenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAktivleisteEinAusblenden.Click
        ' Only toggles Checked; the CheckedChanged handler does the work.
        mnuAktivleisteEinAusblenden.Checked = Not mnuAktivleisteEinAusblenden.Checked
    End Sub

#End Region 'Aktiv-leiste

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim posVon As cKoBKBNetDetail
        Dim posNach As cKoBKBNetDetail
        ' Copies the branch of the detail stored under key "D120" onto the one under "D149" with
        ' copyAst, then refills the grid.
        posVon = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item("D120"), cKoBKBNetDetail)
        posNach = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item("D149"), cKoBKBNetDetail)
        KoProjektAktuell.KoBKBNetAktuell.copyAst(posVon, posNach, 0, 0, False, True)

        fillFlex(True, Nothing, True)
    End Sub

#End Region 'Allgemein

#Region "Schätzungsparameter"
    ''' <summary>
    ''' In the estimate view, the parameters are aligned before the modal dialog opens and the key
    ''' figures are reloaded after it closes. The dialog is disposed only after its
    ''' OutRetWertChanged_BRI_BGF_WF_HNF flag has been read. Outside the estimate view, the call is
    ''' passed to the Bearbeiten handler with Nothing arguments.
    ''' </summary>
    Private Sub mnuSchaetzungsparameterEingeben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSchaetzungsparameterEingeben.Click
        If bIsKostenschaetzungView Then
            Dim frmSchaetz As New frmBauparameter

            Call schaetzungsparameterAbgleichen()

            frmSchaetz.ShowDialog()
            KoProjektAktuell.KoBKBNetAktuell.Fill_Kenngroessen()
            Dim bRefresh As Boolean = False
            For Each kgr As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
                ' Only nonzero quantities are taken over, and each one only into a project figure
                ' that is still 0. For example, with project BGF 0 and a BGF quantity of 1200, BGF
                ' becomes 1200 and the project is saved; a project BGF of 900 stays 900.
                If kgr.Menge <> 0 Then
                    If kgr.KoKenngroessenKuerzel = "BGF" AndAlso KoProjektAktuell.BGF = 0 Then
                        KoProjektAktuell.BGF = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "BRI" AndAlso KoProjektAktuell.BRI = 0 Then
                        KoProjektAktuell.BRI = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "FF" AndAlso KoProjektAktuell.FF = 0 Then
                        KoProjektAktuell.FF = kgr.Menge
                        bRefresh = True
                    End If
                    ' The "NF" figure is written into the project's HNF value, not into a property
                    ' of the same name.
                    If kgr.KoKenngroessenKuerzel = "NF" AndAlso KoProjektAktuell.HNF = 0 Then
                        KoProjektAktuell.HNF = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "NNF" AndAlso KoProjektAktuell.NNF = 0 Then
                        KoProjektAktuell.NNF = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "NRI" AndAlso KoProjektAktuell.NRI = 0 Then
                        KoProjektAktuell.NRI = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "VF" AndAlso KoProjektAktuell.VF = 0 Then
                        KoProjektAktuell.VF = kgr.Menge
                        bRefresh = True
                    End If
                    If kgr.KoKenngroessenKuerzel = "WF" AndAlso KoProjektAktuell.WF = 0 Then
                        KoProjektAktuell.WF = kgr.Menge
                        bRefresh = True
                    End If
                End If
            Next
            ' The project is saved only if at least one figure was filled in.
            If bRefresh Then KoProjektAktuell.Speichern()
            ' The DIMENSION column's combo list is rebuilt from getDimensionComboStr after the
            ' dialog, before the grid refresh.
            CType(C1FlexGridClassicDetail.ColumnCollection.Item("DIMENSION"), RowCol).ComboList = getDimensionComboStr()
            Call RefreshFlex(True)

            ' The EP-PRO key-value columns are realigned only when the dialog reports a change to
            ' BRI, BGF, WF or HNF.
            If frmSchaetz.OutRetWertChanged_BRI_BGF_WF_HNF Then Call richteEPPROKennwertSpalten()
            frmSchaetz.Dispose()
        Else
            Call mnuSchaetzungsparameterBearbeiten_Click(Nothing, Nothing)
        End If
    End Sub

#End Region 'Schätzungsparameter

End Class
