' Keeps the start form's grid layouts and window geometry in the Calletra settings store under
' GlobalAppName, and reacts to row changes in the detail grid. A column drag or resize saves the
' layout at once, under the same key that the matching load method reads and the reset method
' overwrites. On each row change, the row's key (RowData) selects
' KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell. That shared current entry then drives
' the element-detail window, the long-form window, the status bar, the budget buffer and the
' Massen call. Menu handlers wrap long work in StartCursorAnimation/EndCursorAnimation and always
' finish with doMenuConfiguration. Deleting collects the affected parents first, then deletes,
' then refills only those parents' branches.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Ribbon
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Column moves on the detail grid are saved at once, so the stored layout matches the grid
    ''' after every drag.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles C1FlexGridClassicDetail.AfterDragColumn
        SaveSetting_C1FlexGridClassicDetailSpalten()
    End Sub

    Private Sub C1FlexGridClassicDetail_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.AfterResizeColumn
        SaveSetting_C1FlexGridClassicDetailSpalten()
    End Sub

    ''' <summary>
    ''' Saves the NachDINNR grid's column layout after each column resize.
    ''' </summary>
    Private Sub C1FlexGridClassicNachDINNR_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicNachDINNR.AfterResizeColumn
        SaveSetting_C1FlexGridClassicNachDINNR()
    End Sub

    Private Sub SaveSetting_C1FlexGridClassicNachDINNR()
        ' The whole layout of the grid becomes one settings string, which
        ' LoadSetting_C1FlexGridClassicNachDINNR later gives back to LoadSettingStringToFlex.
        Dim sValue As String = BuildSettingsStringOfFlex(Me.C1FlexGridClassicNachDINNR)
        Calletra_Schreiben(GlobalAppName, "C1FlexGridClassicNachDINNRSpalten", sValue)
    End Sub

    Private Sub SaveSetting_C1FlexGridClassicDetailSpalten()
        Dim sValue As String = BuildSettingsStringOfFlex(Me.C1FlexGridClassicDetail)
        Calletra_Schreiben(GlobalAppName, "C1FlexGridClassicDetailSpalten", sValue)
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' A minimized window is not saved, so the last normal or maximized location and size stay
        ' stored.
        If Me.WindowState = FormWindowState.Minimized Then
            'Cancel
        Else
            Dim sValue As String = ModBpIniNET.BuildSettingsStringOfForm(Me)
            Calletra_Schreiben(GlobalAppName, "FRMStartLocationSize", sValue)
        End If
    End Sub

    Private Sub LoadSetting_FRMStartLocationSize()
        Dim sValue As String = Calletra_Eintrag(GlobalAppName, "FRMStartLocationSize", "")
        ' The visibility is captured before the settings are applied and restored after them, so
        ' loading a stored window state cannot leave the form hidden.
        Dim bIsVisible = Me.Visible 'Min - Optionen in Ini verhindern das Sichtbar machen der Form - > Dies verhindert es
        ModBpIniNET.LoadSettingStringToForm(Me, sValue)
        Me.Visible = bIsVisible
    End Sub

    Private Sub ResetSetting_C1FlexGridClassicDetailSpalten()
        ' Writes an empty value under the same key that the save and load methods use for the
        ' detail grid.
        Calletra_Schreiben(GlobalAppName, "C1FlexGridClassicDetailSpalten", "")
    End Sub

    Private Sub ResetSetting_C1FlexGridClassicNachDINNR()
        Calletra_Schreiben(GlobalAppName, "C1FlexGridClassicNachDINNRSpalten", "")
    End Sub

    Private Sub LoadSetting_C1FlexGridClassicDetailSpalten()
        ' Unlike the NachDINNR grid, the detail grid falls back to
        ' sC1FlexGridClassicDetailSpalten_Voreinstellung when no value is stored.
        Dim sValue As String = Calletra_Eintrag(GlobalAppName, "C1FlexGridClassicDetailSpalten", sC1FlexGridClassicDetailSpalten_Voreinstellung)
        LoadSettingStringToFlex(Me.C1FlexGridClassicDetail, sValue)
    End Sub
    Private Sub LoadSetting_C1FlexGridClassicNachDINNR()
        Dim sValue As String = Calletra_Eintrag(GlobalAppName, "C1FlexGridClassicNachDINNRSpalten", "")
        LoadSettingStringToFlex(Me.C1FlexGridClassicNachDINNR, sValue)
    End Sub

    ''' <summary>
    ''' Central row-change handler for the detail grid. In order, it resets the search state, moves
    ''' the arrow marker and the row highlight, and makes the entry behind the new row the current
    ''' detail entry. It then updates the element and long-form windows, the status bar, the budget
    ''' buffer and the Massen view from that entry. The marker and highlight run before the early
    ''' return, so they still happen when the new row is a header row.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGridClassicDetail.AfterRowColChange

        With C1FlexGridClassicDetail
            '################################################################################################################
            '##### Bei Zeilen - / Spaltenwechsel in der Flex - Suchbuffer löschen #####
            Me._ELEMENTErsetzenMode = False
            ' The replace mode is reset on every change, but the search buffer is cleared only
            ' when the column changes, so moving between rows in the same column keeps the typed
            ' search text.
            If e.NewRange.c1 <> e.OldRange.c1 Then
                Call clsSearchInFlexC.ClearBuffer()
            End If
            '################################################################################################################
            '##### Pfeil in FIXEDCOL anzeigen #####
            If Not .ShowCursor Then
                'Pfeil löschen
                If e.OldRange.r1 > 0 Then
                    ' When ShowCursor is off, an arrow picture in FIXEDCOL stands in for the
                    ' cursor. Only the previous row's picture is cleared when that row was a data
                    ' row.
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture, e.OldRange.r1, .ColIndex("FIXEDCOL"), e.OldRange.r1, .ColIndex("FIXEDCOL")) = Nothing
                Else
                    ' If the old row was 0 or less, which row held the arrow is unknown, so the
                    ' picture is cleared from FIXEDCOL in every row.
                    Dim iColFIXEDCOL As Integer = .ColumnCollection("FIXEDCOL").Index
                    For Each oRow As C1.Win.C1FlexGrid.Row In DirectCast(C1FlexGridClassicDetail, C1.Win.C1FlexGrid.C1FlexGridBase).Rows
                        .SetCellImage(oRow.Index, iColFIXEDCOL, Nothing)
                    Next
                End If
                'Pfeil positionieren
                If e.NewRange.r1 < 1 Then
                    'Nichts
                Else
                    ' The arrow is placed only on data rows (index 1 and up).
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture, e.NewRange.r1, .ColIndex("FIXEDCOL"), e.NewRange.r1, .ColIndex("FIXEDCOL")) = imlFlex.Images("flex_arrow")
                End If
            End If
            '################################################################################################################
            '##### Selektionszeile hervor heben #####
            If Me._AktuelleZeileHervorheben = True Then
                ' The highlight is redrawn only when the row actually changes. Fixed rows are
                ' never marked or unmarked.
                If e.OldRange.r1 <> e.NewRange.r1 Then
                    'Markierung löschen
                    If e.OldRange.r1 >= Me.C1FlexGridClassicDetail.FixedRows Then zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, e.OldRange.r1, Me._BorderStandard_C1FlexGridClassicDetail)
                    'Zeile hervorheben
                    If e.NewRange.r1 >= Me.C1FlexGridClassicDetail.FixedRows Then zeileHervorheben(Me.C1FlexGridClassicDetail, e.NewRange.r1, modKoFunc.zeileHervorhebenColor)
                End If
            End If
            '################################################################################################################
            If e.NewRange.r1 < 1 Then Return

            ' Row keys carry a type prefix. Only keys starting with "D" are looked up in
            ' KoBKBNetDetailCol and become the current detail entry. For other keys the current
            ' entry stays as it was, and the sections below work on that earlier entry.
            Dim sKennung As String = .RowData(e.NewRange.r1)
            '################################################################################################################
            '##### Kopfdaten eines Elementes anzeigen #####
            If sKennung.Substring(0, 1) = "D" Then
                KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(sKennung)
                With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    If Not IsNothing(Me.frmElementDetails) Then
                        ' The element-detail window follows the current entry only for entries
                        ' with Kennung "ELENR". For any other detail entry it is cleared and
                        ' hidden. It is shown owned by this form and kept top-level.
                        If .Kennung = "ELENR" Then
                            Me.frmElementDetails.ElementRoot = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                            If Me.frmElementDetails.ElementRoot Is Nothing OrElse Not Me.frmElementDetails.ElementRoot Is KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Then
                                Me.frmElementDetails.ElementRoot = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                            End If
                            If Me.frmElementDetails.Visible = False Then
                                Me.frmElementDetails.Show(Me)
                            End If
                            Me.frmElementDetails.TopLevel = True
                        Else
                            Me.frmElementDetails.ElementRoot = Nothing
                            Me.frmElementDetails.Hide()
                        End If
                    End If
                End With
            End If

        End With

        '################################################################################################################
        '##### Langform - Position anzeigen #####
        If Not Me.globFrmPosLangform Is Nothing Then
            With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                ' The long-form window is filled and shown only for an "FRENR" entry whose
                ' FRENRTyp is "POSITION". A missing FRENRTyp, another type or another Kennung all
                ' clear it with NewFill(Nothing) and hide it.
                If .Kennung = "FRENR" Then
                    If Not .FRENRTyp Is Nothing Then
                        If .FRENRTyp = "POSITION" Then
                            Me.globFrmPosLangform.NewFill(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)
                            If Me.globFrmPosLangform.Visible = False Then
                                Me.globFrmPosLangform.Show(Me)
                            End If
                            Me.globFrmPosLangform.TopLevel = True
                        Else
                            Me.globFrmPosLangform.NewFill(Nothing)
                            Me.globFrmPosLangform.Hide()
                        End If
                    Else
                        Me.globFrmPosLangform.NewFill(Nothing)
                        Me.globFrmPosLangform.Hide()
                    End If
                Else
                    Me.globFrmPosLangform.NewFill(Nothing)
                    Me.globFrmPosLangform.Hide()
                End If
            End With
        End If

        '################################################################################################################
        '##### Statusleiste setzen #####
        Dim sPfad As String = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Pfad
        ' A trailing ";" is added so the last path segment also ends in a separator. Each
        ' IndexOf(";", i1) below then finds an end. Example: "PRONR__12;LOSNR__3" becomes
        ' "PRONR__12;LOSNR__3;", which yields "Projekt: 12; Los: 3; " before the entry's own
        ' label, number and name are added.
        If Not sPfad.EndsWith(";") Then
            sPfad = sPfad & ";"
        End If
        Dim sPfadKompakt As String = ""

        ' Each of the three markers is optional and is read on its own. The value is the text
        ' between the marker and the next ";".
        If sPfad.Contains("PRONR__") Then
            Dim i1 As Integer = sPfad.IndexOf("PRONR__") + "PRONR__".Length
            Dim iLength As Integer = sPfad.IndexOf(";", i1) - i1
            Dim sRes As String = sPfad.Substring(i1, iLength)
            sPfadKompakt = sPfadKompakt & Trt("Projekt: ") & sRes & "; "
        End If
        If sPfad.Contains("LOSNR__") Then
            Dim i1 As Integer = sPfad.IndexOf("LOSNR__") + "LOSNR__".Length
            Dim iLength As Integer = sPfad.IndexOf(";", i1) - i1
            Dim sRes As String = sPfad.Substring(i1, iLength)
            sPfadKompakt = sPfadKompakt & Trt("Los: ") & sRes & "; "
        End If
        If sPfad.Contains("BAUNR__") Then
            Dim i1 As Integer = sPfad.IndexOf("BAUNR__") + "BAUNR__".Length
            Dim iLength As Integer = sPfad.IndexOf(";", i1) - i1
            Dim sRes As String = sPfad.Substring(i1, iLength)
            sPfadKompakt = sPfadKompakt & Trt("Bauteil: ") & sRes & "; "
        End If
        sPfadKompakt = sPfadKompakt & KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.BezeichnungKennung & ": " & KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Nr & " " & KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Bezeichnung


        ' Only the path text and the row counter are recomputed. The other status labels are
        ' passed through with their current text.
        Dim sLBBruttoNetto As String = Me.LBBruttoNetto.Text
        Dim sLBAktiveSchaetzung As String = Me.LBAktiveSchaetzung.Text
        Dim sLBPhaseSchaetzung As String = Me.LBPhaseSchaetzung.Text
        Dim sLBLesestatus As String = Me.LBLesestatus.Text
        ' The row counter counts data rows only. Example with FixedRows = 1, Rows = 11, Row = 3:
        ' (3 - 1 + 1) / (11 - 1 - 1 + 1) gives "3 / 10".
        Dim sLBZeilenstatus As String = CStr(C1FlexGridClassicDetail.Row - C1FlexGridClassicDetail.FixedRows + 1) & " / " & CStr(C1FlexGridClassicDetail.Rows - 1 - C1FlexGridClassicDetail.FixedRows + 1)
        SetStatusBarLabels(sPfadKompakt, sLBBruttoNetto, sLBAktiveSchaetzung, sLBPhaseSchaetzung, sLBLesestatus, sLBZeilenstatus)


        '################################################################################################################
        '##### BudgetBuffer anzeigen #####
        If Me.mnuUnterenBereichEinblenden.Checked = True Then
            ' The budget buffer is refreshed only while the lower area is switched on through its
            ' menu item.
            Call refresh_FlexBudgetPuffer()
        End If
        '################################################################################################################
        '##### Hauptmassen öffnen #####
        If e.NewRange.r1 < 1 Then
        Else
            ' MassenCall runs only for a real row change to a data row, and only while a Massen
            ' object exists and has not been closed. Column moves within a row do not trigger it.
            If Not Me.clsMassen Is Nothing AndAlso e.NewRange.r1 <> e.OldRange.r1 Then
                If Not Me.bMassenClosed Then
                    Call MassenCall()
                End If
            End If
        End If
        '################################################################################################################
    End Sub

    ''' <summary>
    ''' Marks one row by giving every non-fixed cell's style a double horizontal border in parColor.
    ''' Styles without UserData are tagged "USERDEFINED_BORDER", which zeileHervorhebenRueckgaengig
    ''' uses to find the cells to restore. It does nothing when highlighting is switched off, and it
    ''' accepts only an object whose exact type is C1FlexGridClassic; any other object leaves
    ''' tmpFlex empty.
    ''' </summary>
    Private Sub zeileHervorheben(ByVal parFlex As Object, ByVal parRow As Integer, ByVal parColor As Color)
        If Me._AktuelleZeileHervorheben = False Then
            Exit Sub
        End If
        Dim tmpFlex As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        If parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) Then
            tmpFlex = DirectCast(parFlex, C1.Win.C1FlexGrid.C1FlexGrid)
        ElseIf parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) Then
            tmpFlex = DirectCast(parFlex, C1.Win.C1FlexGrid.C1FlexGrid)
        End If

        If Not tmpFlex Is Nothing Then
            With tmpFlex
                Dim curRow As C1.Win.C1FlexGrid.Row = .Rows.Item(parRow)
                Dim i As Integer
                For i = .Cols.Fixed To (.Cols.Count - 1)
                    Dim curCellStyle As C1.Win.C1FlexGrid.CellStyle = .GetCellStyle(curRow.Index, i)
                    If Not curCellStyle Is Nothing Then
                        If curCellStyle.UserData Is Nothing Then
                            curCellStyle.UserData = "USERDEFINED_BORDER"
                        End If
                        curCellStyle.Border.Color = parColor
                        curCellStyle.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
                        curCellStyle.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Double
                    End If
                Next i
            End With
        End If
    End Sub
    ''' <summary>
    ''' Undoes zeileHervorheben for one row. Only cell styles tagged "USERDEFINED_BORDER" get the
    ''' colour, direction and style from parBorderProperties back, and their tag is removed. It
    ''' returns early when no standard border is given or the row index is 0 or less.
    ''' </summary>
    Private Sub zeileHervorhebenRueckgaengig(ByVal parFlex As Object, ByVal parRow As Integer, ByVal parBorderProperties As clsBorderProperties)
        If parBorderProperties Is Nothing Then
            Exit Sub
        End If
        If parRow <= 0 Then
            Exit Sub
        End If
        Dim tmpFlex As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        If parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) Then
            tmpFlex = DirectCast(parFlex, C1.Win.C1FlexGrid.C1FlexGrid)
        ElseIf parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) Then
            tmpFlex = DirectCast(parFlex, C1.Win.C1FlexGrid.C1FlexGrid)
        End If

        If Not tmpFlex Is Nothing Then
            With tmpFlex
                Dim curRow As C1.Win.C1FlexGrid.Row = .Rows.Item(parRow)
                Dim i As Integer
                For i = .Cols.Fixed To (.Cols.Count - 1)
                    Dim curCellStyle As C1.Win.C1FlexGrid.CellStyle = .GetCellStyle(curRow.Index, i)
                    If Not curCellStyle Is Nothing Then
                        If Not curCellStyle.UserData Is Nothing Then
                            If curCellStyle.UserData.ToString = "USERDEFINED_BORDER" Then
                                curCellStyle.Border.Color = parBorderProperties.Color
                                curCellStyle.Border.Direction = parBorderProperties.BorderDir
                                curCellStyle.Border.Style = parBorderProperties.BorderStyle
                                curCellStyle.UserData = Nothing
                            End If
                        End If
                    End If
                Next i
            End With
        End If
    End Sub

    ''' <summary>
    ''' Advances the wait cursor through animatedCursors. The current step is read from the Tag of
    ''' the cursor now shown and wraps to 0 after the last entry. Example with 4 cursors: tags 0, 1,
    ''' 2, 3, then 0 again. With an empty array the timer stops and the plain wait cursor is used.
    ''' </summary>
    Private Sub timerCursorAnimation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerCursorAnimation.Tick
        If animatedCursors.Length > 0 Then
            If Me.Cursor.Tag Is Nothing Then
                Me.Cursor = animatedCursors(0)
            Else
                Dim lStep As Integer = CInt(Me.Cursor.Tag)
                If lStep >= (animatedCursors.Length - 1) Then
                    lStep = 0

                Else
                    lStep = lStep + 1
                End If
                Me.Cursor = animatedCursors(lStep)

            End If
        Else
            Me.timerCursorAnimation.Enabled = False
            Me.Cursor = Cursors.WaitCursor
        End If

    End Sub
    ''' <summary>
    ''' Disables the whole form and shows the first animated cursor, and also starts the rotation
    ''' timer unless parNoRotation is set. Because of On Error Resume Next, a failing step (such as
    ''' reading from an empty cursor array) is skipped and the remaining steps still run. Every call
    ''' must be paired with EndCursorAnimation, or the form stays disabled.
    ''' </summary>
    Public Sub StartCursorAnimation(Optional ByVal parNoRotation As Boolean = False)
        If IsDesignNET() Then Return
        On Error Resume Next

        Me.Enabled = False

        If parNoRotation = True Then
            Me.Cursor = animatedCursors(0)
        Else
            Me.Cursor = animatedCursors(0)
            Me.timerCursorAnimation.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Stops the timer, restores the default cursor and enables the form again. Calling it twice
    ''' leaves the same state, which the handlers below rely on when they call it in both Catch and
    ''' Finally.
    ''' </summary>
    Public Sub EndCursorAnimation()
        If IsDesignNET() Then Return
        On Error Resume Next

        Me.timerCursorAnimation.Enabled = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Expands or collapses the detail grid's outline to the level stored in the sender's Tag. Only
    ''' RibbonButton and ToolStripMenuItem senders are accepted. It works only in the cost-estimate
    ''' view.
    ''' </summary>
    Private Sub TSMICollapseDetailGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'First "Collapse" then "Show" is available!!!
        If Not Me.bIsKostenschaetzungView Then Return

        Dim iLevel As Integer = 0
        If sender.GetType.Equals(GetType(C1.Win.C1Ribbon.RibbonButton)) Then
            iLevel = CType(CType(sender, C1.Win.C1Ribbon.RibbonButton).Tag, Integer)
        ElseIf sender.GetType.Equals(GetType(System.Windows.Forms.ToolStripMenuItem)) Then
            iLevel = CType(CType(sender, System.Windows.Forms.ToolStripMenuItem).Tag, Integer)
        Else
            Exit Sub
        End If

        With Me.C1FlexGridClassicDetail
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
            ' Rows are remembered by key, not by index, because Tree.Show changes which rows are
            ' hidden. The keys are then found again with FindRow afterwards.
            Dim sKennungTopLevel As String = .RowData(.TopRow)
            Dim sKennungSelRow As String = .RowData(.Row)

            ' The AfterCollapse handler is detached while the tree level changes, so it does not
            ' run for each node that Tree.Show collapses. It is attached again right after.
            RemoveHandler C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse
            .Tree.Show(iLevel) 'First "Collapse" then "Show" is available!!!
            AddHandler C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse

            Dim iRowToGo As Integer = CInt(.FindRow(sKennungSelRow))
            Dim iTopRow As Integer = CInt(.FindRow(sKennungTopLevel))
            If .RowHidden(iTopRow) = False Then
                .TopRow = iTopRow
            End If

            If .RowHidden(iRowToGo) = False Then
                ' Setting Row to 0 first makes the next assignment a real row change, so
                ' AfterRowColChange runs for the target row. If the selected row is now hidden,
                ' the top row is selected instead.
                .Row = 0
                .Row = iRowToGo
            Else
                .Row = 0
                .Row = .TopRow
            End If

            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
        End With
    End Sub
    Private Sub TSMICollapseVglGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'First "Collapse" then "Show" is available!!!
        If Not Me.bIsZusammenfassungView Then Return
        ' Unlike the detail-grid version, the level is read only from a ToolStripMenuItem's Tag.
        ' It works only in the summary view and restores no position.
        Dim iLevel As Integer = CInt(CType(sender, System.Windows.Forms.ToolStripMenuItem).Tag)
        With Me.C1FlexGridClassicVgl
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
            .Tree.Show(iLevel) 'First "Collapse" then "Show" is available!!!
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
        End With
    End Sub

    Private Sub mnuSchaetzungUmbenennen_Click(sender As Object, e As EventArgs) Handles mnuSchaetzungUmbenennen.Click
        Call umbenennenSchaetzung()
    End Sub
    Private Sub umbenennenSchaetzung()
        If Me.tvProjekte.SelectedNode Is Nothing Then Return
        ' Starting the edit raises tvProjekte_BeforeLabelEdit, which decides whether the rename
        ' may go ahead.
        Me.tvProjekte.SelectedNode.BeginEdit()
    End Sub
    Private Sub tvProjekte_BeforeLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvProjekte.BeforeLabelEdit
        ' Only nodes whose Name starts with "K" can be renamed. The user must also hold write
        ' permission in mode "KS" for the key built from the project number and ".BP3KS". Either
        ' failing cancels the edit.
        If Not e.Node.Name.StartsWith("K") Then
            e.CancelEdit = True
            Return
        End If

        Dim sModus As String = "KS"
        Dim sBuKo As String = KoProjektAktuell.ProNr & ".BP3KS"
        Dim bHasW As Boolean = UserHatSchreibBerechtigungFromDic(sModus, sBuKo, Nothing)
        If Not bHasW Then
            e.CancelEdit = True
        End If
    End Sub


    ''' <summary>
    ''' Each insert handler below uses the same pattern. It runs the insert routine, reports any
    ''' exception in a system-modal message box, and runs doMenuConfiguration in Finally, so the
    ''' menu states match the grid even after a failure.
    ''' </summary>
    Private Sub mnuUeberschriftEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUeberschriftEinfuegen.Click, popmnuUeberschriftEinfuegen.Click
        Try
            Call insUeberschrift(True)
        Catch ex_NET As System.Exception
            MsgBox("Sub mnuUeberschriftEinfuegen_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
        End Try

    End Sub

    Private Sub mnuLosEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLosEinfuegen.Click, popmnuLosEinfuegen.Click
        Try
            Call insLos()
        Catch ex_NET As System.Exception
            MsgBox("Sub mnuLosEinfuegen_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
        End Try
    End Sub

    Private Sub mnuBauteilEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBauteilEinfuegen.Click, popmnuBauteilEinfuegen.Click
        Try
            Call insBauteil(True)
        Catch ex_NET As System.Exception
            MsgBox("Sub mnuBauteilEinfuegen_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
        End Try
    End Sub

    Private Sub mnuFreieEingabeEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFreieEingabeEinfuegen.Click, popmnuFreieEingabeEinfuegen.Click
        Try
            Call insFreieEingabe(True)
        Catch ex_NET As System.Exception
            MsgBox("Sub mnuFreieEingabeEinfuegen_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
        End Try
    End Sub

    Private Sub popmnuPositionFreieEingabeEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popmnuPositionFreieEingabeEinfuegen.Click
        Try
            Call insFreieEingabePosition(True)
        Catch ex_NET As System.Exception
            MsgBox("Sub popmnuPositionEinfuegen_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
        End Try
    End Sub

    Private Sub popmnuBearbeiteAktuellePosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popmnuBearbeiteAktuellePosition.Click
        Try
            StartCursorAnimation()
            Call updDetailPosition()
        Catch ex_NET As System.Exception
            ' The cursor animation is ended before the message box, so the form is enabled with a
            ' normal cursor while the error is shown. Finally ends it again harmlessly.
            EndCursorAnimation()
            MsgBox("Sub popmnuBearbeiteAktuellePosition_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            doMenuConfiguration()
            EndCursorAnimation()
        End Try
    End Sub

    Private Sub mnuLoescheAktPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoescheAktPos.Click, popmnuLoescheAktPos.Click
        If Not Me.bIsKostenschaetzungView Then Return

        Try
            ' With more than one selected row, the rows of the current selection and their
            ' sub-rows are deleted after a Yes/No confirmation. Answering No deletes nothing, but
            ' Finally still runs. A single row is deleted without asking.
            If C1FlexGridClassicDetail.SelectedRows > 1 Then
                If MsgBox(Trt("Es werden die Zeile der aktuellen Selektion mit Unterzeilen gelöscht. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Zeilen löschen")) = MsgBoxResult.Yes Then
                    StartCursorAnimation()
                    Dim col As Microsoft.VisualBasic.Collection = getSelectedObjectsOfGridWYSIWYG()
                    delPositionen(col, False)
                End If
            Else
                StartCursorAnimation()
                delAktuellePosition()
            End If
        Catch ex_NET As System.Exception
            MsgBox("Sub mnuLoescheAktPos_Click: " & ex_NET.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            EndCursorAnimation()
            doMenuConfiguration()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the entries whose keys are in parCollectionOfIds and then rebuilds the grid. The key
    ''' list is walked twice. The first pass records each distinct parent while the children still
    ''' exist. The second pass deletes and notes whether a total estimate changed. Afterwards either
    ''' the whole grid is refilled or only the recorded parents' branches, and RefreshFlex gets the
    ''' total-update flag.
    ''' </summary>
    Private Sub delPositionen(ByVal parCollectionOfIds As Microsoft.VisualBasic.Collection, ByVal parFillFlexKomplett As Boolean)
        Dim frmPosSource As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        Dim frmPosRoot As cKoBKBNetDetail = frmPosSource.KoBKBNetParent.GetParent(frmPosSource)
        Dim KoBKBNetAktuell As cKoBKBNet = frmPosSource.KoBKBNetParent

        Dim bIsUpdateGP As Boolean = False
        Dim colParents As New Microsoft.VisualBasic.Collection
        Dim KoBKBNetDetailToDelete As cKoBKBNetDetail = Nothing
        Dim KoBKBNetDetailParentToDelete As cKoBKBNetDetail = Nothing
        Dim strKennung As String

        If True Then
            For Each strKennung In parCollectionOfIds
                KoBKBNetDetailToDelete = KoBKBNetAktuell.KoBKBNetDetailCol.Item(strKennung)
                KoBKBNetDetailParentToDelete = KoBKBNetAktuell.GetParent(KoBKBNetDetailToDelete)
                ' Parents are stored under "D" & ID, so two children of the same parent add it
                ' only once.
                If colParents.Contains("D" & KoBKBNetDetailParentToDelete.ID) = False Then colParents.Add(KoBKBNetDetailParentToDelete, "D" & CStr(KoBKBNetDetailParentToDelete.ID))
            Next strKennung
        End If

        Dim iCounter As Long
        If True Then
            Dim sKennung As String
            For Each sKennung In parCollectionOfIds
                KoBKBNetDetailToDelete = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(sKennung)
                ' DoEvents runs once per entry so the UI keeps painting during a long delete.
                Windows.Forms.Application.DoEvents()
                ' The numeric ID is the key without its one-character prefix. For example, "D42"
                ' passes 42 to delIrgendeinEintrag.
                iCounter = CLng(sKennung.Substring(1))
                KoProjektAktuell.KoBKBNetAktuell.delIrgendeinEintrag(iCounter)

                ' The flag is set once any deleted entry carried a non-zero GPSchaetz, which tells
                ' RefreshFlex to update the totals.
                If bIsUpdateGP = False AndAlso Not KoBKBNetDetailToDelete Is Nothing Then
                    If KoBKBNetDetailToDelete.GPSchaetz <> 0 Then
                        bIsUpdateGP = True
                    End If
                End If
            Next sKennung

        End If

        ' The highlight on the current row is removed before the grid is refilled, so no tagged
        ' border survives on the rebuilt row.
        zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)

        If parFillFlexKomplett Then
            Call fillFlex(True, Nothing, True)
        Else
            For Each frmLoops As cKoBKBNetDetail In colParents
                ' A parent that was itself deleted in the same call is no longer in
                ' KoBKBNetDetailCol and is skipped. The remaining parents are refilled from their
                ' cached tree nodes.
                If KoBKBNetAktuell.KoBKBNetDetailCol.Contains("D" & frmLoops.ID) Then
                    Dim curNode As System.Windows.Forms.TreeNode = KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & frmLoops.ID)
                    Call fillFlexNeu(curNode, frmPosRoot, False)
                End If
            Next frmLoops
        End If

        Call RefreshFlex(bIsUpdateGP)
    End Sub

    Private Function getSelectedObjectsOfGrid_ForDragAndDrop() As Microsoft.VisualBasic.Collection 'Create Collection of Keys of selected rows for DragAndDrop
        '##################################################################################################################################
        Dim iSelected As Integer
        ' Keeps the keys of only the highest-level (smallest outline level) selected rows, so
        ' sub-rows whose parent is also selected are not dragged twice. Example: selected levels
        ' 2, 3, 3, 2 with the current row at level 2 keep only the two level-2 keys. The current
        ' row's level is part of the minimum even when that row is not selected, so a current row
        ' above the selection leaves the result empty.
        Dim colSuchID As New Microsoft.VisualBasic.Collection
        With Me.C1FlexGridClassicDetail
            Dim iCurLevel As Integer = .RowOutlineLevel(.Row)
            For iSelected = 0 To .SelectedRows - 1
                iCurLevel = Math.Min(iCurLevel, .RowOutlineLevel(.SelectedRow(iSelected)))
            Next iSelected
            For iSelected = 0 To .SelectedRows - 1
                If iCurLevel = .RowOutlineLevel(.SelectedRow(iSelected)) Then
                    colSuchID.Add(CStr(.RowData(.SelectedRow(iSelected))))
                End If
            Next iSelected
        End With
        Return colSuchID
        '##################################################################################################################################
    End Function

End Class
