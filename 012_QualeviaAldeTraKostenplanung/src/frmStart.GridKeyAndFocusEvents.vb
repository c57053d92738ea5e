' Handles keys, focus, double-clicks and mouse-downs on the form's three FlexGrids, plus a few
' menu commands for the current estimate. One shared clsSearchInFlexC object gives type-ahead
' search to the NachDINNR, Vgl and Detail grids. Each grid's Enter handler binds the object to
' itself and starts its timer, KeyPress appends characters and jumps to the row found, and Leave
' stops the timer. On the Detail grid, double-clicks and Enter open editors or take over values,
' and a left mouse-down in list-box selection mode starts an XML-based drag of the selected
' details. The menu handlers open modal dialogs for the current KoProjektAktuell.KoBKBNetAktuell.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports ClassLibrary1.Kostenplanung
Imports BPKostengruppenzuordnung.clsKoeinfuegen


Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


    Private Sub C1FlexGridClassicDetail_DoubleClick(sender As Object, e As System.EventArgs) Handles C1FlexGridClassicDetail.DoubleClick
        With C1FlexGridClassicDetail
            ' Acts only when a data row below header row 0 is current and the grid has at least
            ' one data row.
            If .Row > 0 And .Rows > 1 Then
                ' In the development environment, double-clicking the NR column only shows the
                ' row's RowData key and the detail's LfdNr, then leaves before any editing or
                ' take-over.
                If bIstEntwicklungNET() Then
                    If .Col = .ColIndex("NR") Then
                        Dim cKoBKBNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(.RowData(.Row))
                        MsgBox("RowData = " & .RowData(.Row).ToString & "   LfdNr = " & cKoBKBNetDetail.LfdNr.ToString())
                        Exit Sub
                    End If
                End If

                ' FIXEDCOL is tested against the column under the mouse rather than .Col, so a
                ' double-click on the fixed column also opens the position editor.
                If .MouseCol = .ColIndex("FIXEDCOL") Or .Col = .ColIndex("NR") Or .Col = .ColIndex("BEZEICHNUNG") Then
                    popmnuBearbeiteAktuellePosition_Click(Nothing, Nothing)
                ElseIf .Col = .ColIndex("MENGEKZ") Then
                    ' The quantity dialog opens only when the MENGE cell of this row is not
                    ' painted in the lock colour sperrFarbeFlex.
                    If Not .Cell(CellPropertySettings.flexcpBackColor, .Row, .ColIndex("MENGE")).Equals(sperrFarbeFlex) Then
                        'Massendialog aufrufen
                        bMassenClosed = False
                        MassenCall()

                    End If
                ElseIf .Col = .ColIndex("DIMENSION") Then
                    WarDoppelklick = False
                End If

                ' Reset on every double-click so a previous comparison column does not decide the
                ' take-over mode. Every branch above falls through to the take-over below.
                takeAlsEPDerVergleichsprojekte = False
                If .ColKey(.Col).StartsWith("$GPSCHAETZVGL") Then
                    'Übernahme von Mengen der Vergleichsprojekte
                    takeAlsEPDerVergleichsprojekte = True
                End If


                If chkAbCursorPositionUebernehemen.Checked Then
                    If MsgBox(Trt("'Ab Cursorposition übernehmen' ist aktiviert. Fortfahren?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, Trt("Schätzwert übernehmen")) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    ' Finds the end of the block that starts at the current row: the row before
                    ' the next BAUNR or LOSNR detail, or the last row if none follows. Example:
                    ' current row 5, row 9 is LOSNR, so rows 5 to 8 are chosen.
                    Dim iEndeRowForAb As Integer = .Rows - 1
                    For i As Integer = .Row + 1 To .Rows - 1
                        Dim cKoBKBNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(.RowData(i))
                        If cKoBKBNetDetail.Kennung = "BAUNR" Or cKoBKBNetDetail.Kennung = "LOSNR" Then
                            iEndeRowForAb = i - 1
                            Exit For
                        End If
                    Next
                    ' Extends the selection over that block in the current column before the
                    ' take-over handler runs.
                    .Select(.Row, .Col, iEndeRowForAb, .Col)
                End If
                If takeAlsEPDerVergleichsprojekte Then
                    mnuSpalteAlsEPUebernehmen_Click(Nothing, Nothing)
                Else
                    ' Ordinary columns are taken over as estimate values; comparison-project
                    ' columns are taken over as unit prices.
                    mnuSpalteAlsSchaetzwertUebernehmen_Click(Nothing, Nothing)
                End If

            End If

        End With
    End Sub
    ''' <summary>
    ''' Thin wrapper that clears the detail's quantities and sets WertChanged, so the detail is
    ''' marked as modified.
    ''' </summary>
    Private Sub MassenLoeschen(parBKBNetDetail As cKoBKBNetDetail)
        With parBKBNetDetail
            .MassenLoeschen()
            .WertChanged = True

        End With
    End Sub
    ''' <summary>
    ''' Same pattern as MassenLoeschen, but clears the unit-price factor calculation instead.
    ''' </summary>
    Private Sub EPFaktorMassenLoeschen(parBKBNetDetail As cKoBKBNetDetail)
        With parBKBNetDetail
            .EPFaktorBerechnungLoeschen()
            .WertChanged = True
        End With
    End Sub
    ''' <summary>
    ''' Unlike the single-detail wrappers, this sets no WertChanged flag here; it only delegates to
    ''' the estimate.
    ''' </summary>
    Private Sub MassenLoeschenAlle(parKoBKBNet As cKoBKBNet)
        With parKoBKBNet
            .MassenLoeschenAlle()
        End With
    End Sub

    Private Sub mnuKostenschaetzungSpeichernUnter_Click(sender As Object, e As System.EventArgs) Handles mnuKostenschaetzungSpeichernUnter.Click

        ' Tree node names carry a one-letter type prefix. Only a selected node whose name starts
        ' with "K" counts as an active estimate.
        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "K" Then
            MsgBox(Trt("Keine Schätzung aktiv!"), MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Aktive Schätzung speichern unter ..."))
            Exit Sub
        Else
            Call KostenschaetzungSpeichernUnter()
        End If

    End Sub
    ''' <summary>
    ''' Opens the save-as dialog with the current estimate fixed as its source. It then reads the
    ''' resulting target and, if the target's project is in the tree, selects that project, its
    ''' group node and its estimate node. Nothing happens if there is no current estimate or the
    ''' dialog returns no target.
    ''' </summary>
    Private Sub KostenschaetzungSpeichernUnter()
        If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
            With KoProjektAktuell.KoBKBNetAktuell
                Dim frmKoschaeSpeichernUnter As New frmKostenschaeSpeichernUnter With {
                    .KoBKBNetQuelle = KoProjektAktuell.KoBKBNetAktuell,
                    .EnableQuelleSelectable = False
                }
                frmKoschaeSpeichernUnter.ShowDialog()
                ' The target is read before Dispose, because the dialog's properties are not used
                ' after it is disposed.
                Dim KoBKBNetZiel As cKoBKBNet = frmKoschaeSpeichernUnter.KoBKBNetZiel
                frmKoschaeSpeichernUnter.Dispose()
                If KoBKBNetZiel IsNot Nothing Then

                    ' Project nodes are top-level nodes keyed "P" plus the project ID. A target
                    ' whose project is not in the tree leaves the selection unchanged.
                    If Not tvProjekte.Nodes("P" & CStr(KoBKBNetZiel.KoProjektParent.ID)) Is Nothing Then
                        KoProjektAktuell = KoBKBNetZiel.KoProjektParent

                        ' AfterSelect is detached around the programmatic selection so
                        ' tvProjekte_AfterSelect does not run for the intermediate project node.
                        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        tvProjekte.SelectedNode = tvProjekte.Nodes("P" & CStr(KoProjektAktuell.ID))
                        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        ' A project node without children gets a single "K" child before it is
                        ' re-opened, so the node has something to expand.
                        If tvProjekte.SelectedNode.Nodes.Count = 0 Then
                            tvProjekte.SelectedNode.Nodes.Add(
                                        "K" & CStr(KoProjektAktuell.ID),
                                        "Kostenschaetzung vorhanden",
                                        "book_closed_pro",
                                        "book_open_pro")
                        End If

                        tvProjekte.SelectedNode.Collapse()
                        tvProjekte.SelectedNode.Expand()
                        ' From here on the code uses the new current project's KoBKBNetAktuell,
                        ' not KoBKBNetZiel directly.
                        If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                            Dim nextKeyToSeztNode As String
                            nextKeyToSeztNode = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                            Dim nextKoIDtoSelectChildNode As String
                            nextKoIDtoSelectChildNode = "K" & CStr(KoProjektAktuell.KoBKBNetAktuell.ID)
                            RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                            ' The group node is keyed "X" plus NachLBoderDIN and is again selected
                            ' with AfterSelect detached. Find(...)(0) throws if no node with that
                            ' key exists.
                            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & nextKeyToSeztNode, False)(0)
                            AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                            tvProjekte.SelectedNode.Expand()
                            ' This last selection happens with the handler attached, so
                            ' AfterSelect fires only for the estimate node keyed "K" plus the
                            ' estimate ID.
                            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(nextKoIDtoSelectChildNode, False)(0)
                        End If

                    End If

                End If


            End With
        End If
    End Sub

    Private Sub C1FlexGridClassicNachDINNR_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexGridClassicNachDINNR.AfterRowColChange
        With C1FlexGridClassicNachDINNR
            ' A column change clears the typed search text, so typing in the new column starts a
            ' fresh search.
            If e.NewRange.c1 <> e.OldRange.c1 Then
                'AddSearchstring in Resetzeit ausloesen
                clsSearchInFlexC.ClearBuffer()
            End If
        End With
    End Sub

    Private Sub C1FlexGridClassicNachDINNR_Enter(sender As Object, e As System.EventArgs) Handles C1FlexGridClassicNachDINNR.Enter
        'SearchInFlexC mit Daten belegen
        'zum Start dieses Controls
        clsSearchInFlexC.FlexGridClassic = C1FlexGridClassicNachDINNR
        ' Binds the shared search helper to this grid. It starts with an empty buffer and
        ' FromBeginning False, and its timer runs until Leave calls EndTimer. The Vgl and Detail
        ' Enter handlers follow the same steps.
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()

    End Sub

    Private Sub C1FlexGridClassicNachDINNR_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles C1FlexGridClassicNachDINNR.KeyPress
        ' Keystrokes accumulate until the buffer is cleared, so typing "3" then "1" searches for
        ' "31".
        clsSearchInFlexC.Buffer += e.KeyChar.ToString
        Dim iSIF As Integer = clsSearchInFlexC.Search(False)
        With C1FlexGridClassicNachDINNR
            ' Search returns a row index greater than 0 on a hit. The current row moves there and
            ' is scrolled into view; otherwise nothing changes.
            If iSIF > 0 Then
                .Row = iSIF
                Flex_MakeRowVisible(C1FlexGridClassicNachDINNR, .Row)
            End If
        End With

    End Sub

    Private Sub C1FlexGridClassicVgl_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexGridClassicVgl.AfterRowColChange
        With C1FlexGridClassicVgl
            If e.NewRange.c1 <> e.OldRange.c1 Then
                'AddSearchstring in Resetzeit ausloesen
                clsSearchInFlexC.ClearBuffer()
            End If

            ' Only the fixed label text and the row position are filled in; the other status-bar
            ' fields are passed empty for this grid.
            Dim strFix As String = LBAktDetailAnzeige.Text
            Dim strGPBudgetSumme As String = ""
            Dim strPosNr As String = ""
            Dim strPosBez As String = ""
            Dim strPosGrp1 As String = ""
            ' Position is 1-based over the data rows. Example: FixedRows 1, Rows 11, Row 3 gives
            ' "3 / 10".
            Dim strPosPos As String = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)
            SetStatusBarLabels(strFix, strGPBudgetSumme, strPosNr, strPosBez, strPosGrp1, strPosPos)
        End With
    End Sub

    Private Sub C1FlexGridClassicVgl_Enter(sender As Object, e As System.EventArgs) Handles C1FlexGridClassicVgl.Enter
        'SearchInFlexC mit Daten belegen
        'zum Start dieses Controls
        clsSearchInFlexC.FlexGridClassic = C1FlexGridClassicVgl
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub

    Private Sub C1FlexGridClassicVgl_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles C1FlexGridClassicVgl.KeyPress
        'Buffer erweitern!
        clsSearchInFlexC.Buffer += e.KeyChar.ToString
        Dim iSIF As Integer = clsSearchInFlexC.Search(False)
        With C1FlexGridClassicVgl
            If iSIF > 0 Then
                .Row = iSIF
                Flex_MakeRowVisible(C1FlexGridClassicVgl, .Row)
            End If
        End With
    End Sub
    Private Sub C1FlexGridClassicNachDINNR_Leave(sender As Object, e As EventArgs) Handles C1FlexGridClassicNachDINNR.Leave
        ' Stops the search timer started in the matching Enter handler; the helper stays bound to
        ' the grid until another Enter rebinds it.
        clsSearchInFlexC.EndTimer()
    End Sub

    Private Sub C1FlexGridClassicVgl_Leave(sender As Object, e As EventArgs) Handles C1FlexGridClassicVgl.Leave
        clsSearchInFlexC.EndTimer()
    End Sub

    Private Sub C1FlexGridClassicDetail_Enter(sender As Object, e As EventArgs) Handles C1FlexGridClassicDetail.Enter
        'SearchInFlexC mit Daten belegen
        'zum Start dieses Controls
        clsSearchInFlexC.FlexGridClassic = C1FlexGridClassicDetail
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub
    Private Sub C1FlexGridClassicDetail_Leave(sender As Object, e As EventArgs) Handles C1FlexGridClassicDetail.Leave
        clsSearchInFlexC.EndTimer()
    End Sub


    Private Sub C1FlexGridClassicDetail_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles C1FlexGridClassicDetail.KeyPress
        With C1FlexGridClassicDetail
            ' With the numeric editor enabled, the typed key is handed to it as a pending key as
            ' well.
            If bShowNumericEditor Then
                _FlexNumericEditor.SetPendingKey(e.KeyChar)
            End If

            ' Rebinds the helper to the Detail grid if another grid is still bound. A helper bound
            ' to no grid is left unbound.
            If clsSearchInFlexC.FlexGridClassic IsNot Nothing AndAlso clsSearchInFlexC.FlexGridClassic.Name <> "C1FlexGridClassicDetail" Then
                clsSearchInFlexC.FlexGridClassic = C1FlexGridClassicDetail
            End If
            ' Type-ahead search works only in the NR and BEZEICHNUNG columns. Here the row is made
            ' visible before it becomes current.
            If .Col = .ColIndex("NR") Or .Col = .ColIndex("BEZEICHNUNG") Then
                clsSearchInFlexC.Buffer += e.KeyChar.ToString
                Dim iSIF As Integer = clsSearchInFlexC.Search(False)
                If iSIF > 0 Then
                    Flex_MakeRowVisible(C1FlexGridClassicDetail, iSIF)
                    .Row = iSIF
                End If
            End If
        End With

    End Sub

    Private Sub mnuGesamtschaetzsummeSperren_Click(sender As Object, e As EventArgs) Handles mnuGesamtschaetzsummeSperren.Click
        Try
            ' The Finally block always ends the cursor animation, even when the estimate view is
            ' inactive or no estimate exists.
            StartCursorAnimation(False)
            With mnuGesamtschaetzsummeSperren
                If bIsKostenschaetzungView Then
                    If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                        ' Toggles the menu check and mirrors it on the ribbon checkbox, so both
                        ' controls show the same lock state.
                        .Checked = Not .Checked
                        RibbonCheckBoxBudgetspalteSperrenDatenWerte.Checked = .Checked
                        If .Checked Then
                            ' The animation is stopped while MakeGesGeschaetztFix runs and
                            ' restarted afterwards; unlocking runs with the animation on.
                            Call EndCursorAnimation()
                            KoProjektAktuell.KoBKBNetAktuell.MakeGesGeschaetztFix()
                            Call StartCursorAnimation(False)
                        Else
                            KoProjektAktuell.KoBKBNetAktuell.MakeGesGeschaetztOpen()
                        End If
                        ' After a lock change, all data rows are recoloured and the bold marking
                        ' of the budget or estimate column is reapplied.
                        setCellColors(C1FlexGridClassicDetail.FixedRows, C1FlexGridClassicDetail.Rows - 1, False, False)
                        setBOLD_GPBudgetOrGPSchaetz("", False)

                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox("mnuGesamtschaetzsummeSperren_Click: " & ex.Message)
        Finally
            Call EndCursorAnimation()
        End Try

    End Sub

    Private Sub C1FlexGridClassicDetail_KeyDown(sender As Object, e As KeyEventArgs) Handles C1FlexGridClassicDetail.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim FlexCellWeiterschaltung As FlexCellWeiterschaltung = FlexCellWeiterschaltung.DownLeftRight
            With C1FlexGridClassicDetail
                ' Enter on a cell in the lock colour moves on to the next editable cell in
                ' DownLeftRight order; editable cells keep the grid's normal Enter handling.
                If .Cell(CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then

                    Dim strColID = .ColKey(.Col)
                    ' MENGEKZ is looked up as MENGE, so the MENGE column serves as the reference
                    ' column for the move.
                    If strColID = "MENGEKZ" Then
                        strColID = "MENGE"
                    End If
                    Flex_PositionToNextEditableCell(C1FlexGridClassicDetail, FlexCellWeiterschaltung, strColID)
                End If
            End With
        End If
    End Sub

    Private Sub C1FlexGridClassicDetail_StartEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.StartEdit
        With C1FlexGridClassicDetail
            If bShowNumericEditor Then
                Dim strColId As String = .ColKey(e.Col)
                ' For the five numeric columns, the custom numeric editor opens over the cell and
                ' the grid's own editor is cancelled; other columns edit normally.
                If strColId = "MENGE" OrElse strColId = "EP" OrElse strColId = "GPBUDGET" OrElse strColId = "GPSCHAETZ" OrElse strColId = "PRZVONGP" Then
                    _FlexNumericEditor.StartEditing(e.Row, e.Col)
                    e.Cancel = True
                End If
            End If
        End With
    End Sub
    Private Sub C1FlexGridClassicDetail_AfterScroll(sender As Object, e As RangeEventArgs) Handles C1FlexGridClassicDetail.AfterScroll
        If bShowNumericEditor Then

            ' Keeps an open numeric editor aligned with its cell after the grid scrolls.
            If _FlexNumericEditor.Visible Then
                _FlexNumericEditor.UpdatePosition()
            End If
        End If
    End Sub
    ' FlexNumericEditor-Ereignisse
    Private Sub _FlexNumericEditor_Leave(sender As Object, e As EventArgs) Handles _FlexNumericEditor.Leave
        ' When the numeric editor loses focus, the search timer is restarted.
        clsSearchInFlexC.StartTimer()
    End Sub


    Private Sub mnuLVfuerAVAerstellen_Click(sender As Object, e As EventArgs) Handles mnuLVfuerAVAerstellen.Click

        ' The checks run in order: a project must exist, then an estimate, before the LV dialog
        ' opens for the current estimate; the dialog is disposed after it closes.
        If KoProjektAktuell Is Nothing Then
            MsgBox("Fehler in Sub 'mnuLVfuerAVAerstellen_Click': Kein aktuelles Projekt!!!", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
            Exit Sub
        ElseIf KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            MsgBox(Trt("Positionieren Sie sich zunächst auf die Schätzung aus der das LV erstellt werden soll."), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
            Exit Sub
        Else
            Dim frmBKBNet2LV As New frmBKBNet2LV With {
                .clsKoBKBNet2LV = KoProjektAktuell.KoBKBNetAktuell
            }
            frmBKBNet2LV.ShowDialog()
            frmBKBNet2LV.Dispose()
        End If

    End Sub

    Private Sub C1FlexGridClassicDetail_BeforeMouseDown(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles C1FlexGridClassicDetail.BeforeMouseDown
        ' Minute and second are concatenated without a separator in the debug text.
        ProgDebugOut("Start C1FlexGridClassicDetail_BeforeMouseDown " & Date.Now.Minute.ToString & Date.Now.Second.ToString, False)
        With C1FlexGridClassicDetail
            ' A right-click picks the context menu by current column: comparison-project columns
            ' get their own menu. With Col 0 the previous menu stays.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                With C1FlexGridClassicDetail
                    If .Col > 0 Then
                        If .ColKey(.Col).StartsWith("$GPSCHAETZVGL") Then
                            .ContextMenuStrip = ContextMenuFlexDetailVglPro
                        Else
                            .ContextMenuStrip = ContextMenuFlexDetail
                        End If
                    End If
                End With
            End If

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If e.X > 0 And e.Y > 0 Then

                    ProgDebugOut("Start Before If.. " & Date.Now.Minute.ToString & Date.Now.Second.ToString, False)
                    ' Cell (0,0) spans the fixed left column. A left click inside it switches to
                    ' list-box row selection; a click elsewhere can start a drag only if list-box
                    ' mode is already active.
                    Dim rcH As System.Drawing.Rectangle = .GetCellRect(0, 0)
                    If e.X < rcH.X + rcH.Width Then
                        .SelectionMode = SelModeSettings.flexSelectionListBox
                    Else
                        If .SelectionMode = SelModeSettings.flexSelectionListBox Then
                            Dim hti As C1.Win.C1FlexGrid.HitTestInfo = .HitTest(e.X, e.Y)

                            Dim GridIDdrag As Integer = hti.Row
                            ' Only hit rows 1 to Rows-1 are considered. If no detail is found, the
                            ' handler exits and list-box mode stays on.
                            If GridIDdrag >= 1 And GridIDdrag <= .Rows - 1 Then
                                Dim zSelID As String = CStr(.RowData(GridIDdrag))
                                Dim cKoBKBNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(zSelID)
                                If cKoBKBNetDetail Is Nothing Then Exit Sub
                                With cKoBKBNetDetail
                                    ' Root details cannot be dragged; selection goes back to free
                                    ' mode at once.
                                    If .DetailIsROOT Then
                                        C1FlexGridClassicDetail.SelectionMode = SelModeSettings.flexSelectionFree
                                        Exit Sub
                                    Else
                                        ' A drag starts only when the clicked row is already part
                                        ' of the selection. Otherwise the code falls through to
                                        ' free mode.
                                        If C1FlexGridClassicDetail.IsSelected(GridIDdrag) Then
                                            Dim clsSelecctedObjectsOfGrid_ForDragAndDrop As Collection = getSelectedObjectsOfGrid_ForDragAndDrop()
                                            Dim GlobalAppGUIDdrag As String = GlobalAppGUID.ToString()
                                            Dim ProIDdrag As Integer = KoProjektAktuell.ID
                                            Dim KoIDdrag As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
                                            Dim nachLBoderDINdrag As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN

                                            ' The first selected key determines the Kennung and
                                            ' FRENR/ELENR types sent as FirstDetail values.
                                            Dim GridRowKeyAætive As String = CStr(clsSelecctedObjectsOfGrid_ForDragAndDrop(1))

                                            Dim iFirstCKoBKBNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(GridRowKeyAætive)
                                            Dim FirstDetailKennung As String = iFirstCKoBKBNetDetail.Kennung
                                            Dim FirstDetailFRENRTyp As String = iFirstCKoBKBNetDetail.FRENRTyp
                                            Dim FirstDetailELENRTyp As String = iFirstCKoBKBNetDetail.ELENRTyp

                                            Dim parmDetailKeyList As String = ""

                                            For Each detailKey As String In clsSelecctedObjectsOfGrid_ForDragAndDrop
                                                ' Drops the first character of each key and joins
                                                ' the rest with commas. Example: keys "x12" and
                                                ' "x15" give "12,15" once the trailing comma is
                                                ' removed.
                                                parmDetailKeyList = parmDetailKeyList & detailKey.Substring(1) & ","
                                            Next

                                            If parmDetailKeyList.EndsWith(",") Then parmDetailKeyList = parmDetailKeyList.Substring(0, parmDetailKeyList.Length - 1)

                                            Dim sDetailIDList As String = parmDetailKeyList


                                            Try
                                                ' The payload is a clsKPLDragAndDrop list with one
                                                ' entry: this application's GUID, the project and
                                                ' estimate IDs, the grouping, the first-detail types
                                                ' and the detail ID list. It is serialized to XML
                                                ' text.
                                                Dim xmlser As New System.Xml.Serialization.XmlSerializer(GetType(clsKPLDragAndDrop))
                                                Dim clsKPLDragAndDropdrag As New clsKPLDragAndDrop()

                                                Dim cKPLDragAndDropdrag As New cKPLDragAndDrop() With {
                                                    .AppGUID = GlobalAppGUIDdrag,
                                                    .ProID = ProIDdrag,
                                                    .KoID = KoIDdrag,
                                                    .NachLBoderDIN = nachLBoderDINdrag,
                                                    .FirstDetailKennung = FirstDetailKennung,
                                                    .FirstDetailFRENRTyp = FirstDetailFRENRTyp,
                                                    .FirstDetailELENRTyp = FirstDetailELENRTyp,
                                                    .DetailIDList = sDetailIDList
                                                }
                                                clsKPLDragAndDropdrag.Add(cKPLDragAndDropdrag)

                                                Dim Message As TextWriter = New StringWriter
                                                xmlser.Serialize(Message, clsKPLDragAndDropdrag)

                                                Dim strT As String = ""
                                                strT = Message.ToString
                                                ProgDebugOut("Vor .DoDragDrop", False)
                                                ' The XML string is the drag data, with Move or Copy
                                                ' allowed. Any exception while building or dragging
                                                ' is only logged.
                                                C1FlexGridClassicDetail.DoDragDrop(strT, DragDropEffects.Move Or DragDropEffects.Copy)
                                            Catch ex As Exception
                                                ProgDebugOut("Exception: " & ex.Message, False)
                                            End Try

                                        End If
                                    End If
                                End With
                            End If

                        End If
                        ' After a drag attempt or a click on an unselected row, selection mode
                        ' returns to free.
                        .SelectionMode = SelModeSettings.flexSelectionFree
                    End If
                End If
            End If

        End With

    End Sub

End Class
