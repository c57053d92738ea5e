' Runs the form's start-menu direct calls, colours the selected node of the two tree views by
' focus state, and handles the events of a shared search dialog that searches either the project
' tree or one of the FlexGrids. On the first Shown event a numeric start-menu code picks an
' action. That action runs only if the node already selected in tvProjekte carries the expected
' ID. Focus changes recolour the selected tree node and point the dialog held in _SearchDialog at
' the control that received focus; each search handler reads its grid or tree back from that
' dialog, and EndSearch clears the field so later focus events no longer reopen it. Each match is
' made visible with FlexNew_MakeRowVisible before the cursor moves to it. Replacements go through
' the detail grid's BeforeEdit and flexDetailAfterEdit, so the usual edit checks and follow-up
' run.
Imports BauLeistungsBuch.MessageNET

Imports BauLeistungsBuch.ModKplPlausiChecksNET

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'TreeView-Element-Verwaltung für die Behandlung des Neu-Sortierens der SelectedNode-Properties im Focus-Zustand

    Private Sub frmStart_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        changeStyle(bShowClassicStyle)
        Me.SetTopMost(TriState.False)
        ' locFirstUserAction is cleared at once, so the direct-call block runs at most once for
        ' the form.
        If locFirstUserAction Then

            ' Falls zum Programmstart einer Aktion ausgeführt werden soll (Aufruf via Startmenü-Direktaufruf)
            locFirstUserAction = False
            ' Focusing the project tree also runs TreeView_GotFocus, which resets the selected
            ' node's colour and points an open search dialog at tvProjekte.
            tvProjekte.Select()
            ' A code of zero converts to False, so no direct call is made; an unknown nonzero code
            ' reaches Case Else and does nothing.
            If _StartmenueDirektaufrufKonstante Then

                ' Alle Direktaufrufe werden starten per Shown-Event
                Select Case _StartmenueDirektaufrufKonstante
                    ' The project cases act only if the project view is active and the selected
                    ' node's name, with its first character dropped, equals the passed project ID;
                    ' for example, a name of one prefix character followed by 42 matches an ID of
                    ' 42. Outside the project view nothing happens and no message appears. The
                    ' diagnostic messages appear only for an ID mismatch and only when
                    ' bIstEntwicklungNET returns True.
                    Case 1100 ' Leistungsbereiche: Kostenplanung neu erstellen
                        If bIsProjektView() Then
                            If tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufPRJID.ToString() Then
                                neuKostenschaetzung("LB", "", "", False, False, True, True, False, False)
                            ElseIf bIstEntwicklungNET() Then
                                MsgBox("Der STARTMENÜDIREKTAUFRUF ('Erstellen einer Kostenplanung nach Leistungsbereichen') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                                MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            End If
                        End If
                    ' The checks are the same as for code 1100; only the first argument to
                    ' neuKostenschaetzung differs ("DIN18").
                    Case 1200 ' DIN 276: Kostenplanung neu erstellen
                        If bIsProjektView() Then
                            If tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufPRJID.ToString() Then
                                neuKostenschaetzung("DIN18", "", "", False, False, True, True, False, False)
                            ElseIf bIstEntwicklungNET() Then
                                MsgBox("Der STARTMENÜDIREKTAUFRUF ('Erstellen einer Kostenplanung nach DIN 276') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                                MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            End If
                        End If
                    ' The checks are the same again; here the first argument is the NachElemente
                    ' value of cKoKostenGrpHead instead of a string code.
                    Case 1300 ' Bauelemente: Kostenplanung neu erstellen
                        If bIsProjektView() Then
                            If tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufPRJID.ToString() Then
                                neuKostenschaetzung(Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.NachElemente, "", "", False, False, True, True, False, False)
                            ElseIf bIstEntwicklungNET() Then
                                MsgBox("Der STARTMENÜDIREKTAUFRUF ('Erstellen einer Kostenplanung mit Bauelementen') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                                MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            End If
                        End If
                    ' The estimate cases require the Kostenschaetzung view and a selected node
                    ' carrying the passed BKBNETID. For code 1400 a match triggers no further call
                    ' here, and only the failure path does anything. A wrong view counts as a
                    ' failure too, unlike in the project cases.
                    Case 1400 ' Kostenschätzungen: Kostenplanung öffnen
                        If Not (bIsKostenschaetzungView() AndAlso tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufBKBNETID.ToString()) Then
                            If bIstEntwicklungNET() Then
                                MsgBox("Der STARTMENÜDIREKTAUFRUF ('Bestehende Kostenplanung öffnen und bearbeiten') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                                MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            End If
                        End If
                    ' On a match the print menu's click handler is reused, receiving the Shown
                    ' event's sender and arguments.
                    Case 1500 ' Kostenschätzungen: Kostenplanung drucken
                        If bIsKostenschaetzungView() AndAlso tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufBKBNETID.ToString() Then
                            RibbonButtonDruckenListenApplicationMenu_Click(sender, e)
                        ElseIf bIstEntwicklungNET() Then
                            MsgBox("Der STARTMENÜDIREKTAUFRUF ('Bestehende Kostenplanung auswerten und drucken') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                        End If
                    ' The check is the same as for code 1500; on a match the click handler of the
                    ' menu item for creating an LV is called directly.
                    Case 1600 ' Kostenschätzungen: neues LV erstellen
                        If bIsKostenschaetzungView() AndAlso tvProjekte.SelectedNode.Name.Substring(1) = _StartmenueDirektaufrufBKBNETID.ToString() Then
                            mnuLVfuerAVAerstellen_Click(sender, e)
                        ElseIf bIstEntwicklungNET() Then
                            MsgBox("Der STARTMENÜDIREKTAUFRUF ('LV aus bestehender Kostenplanung erstellen') ist fehlgeschlagen!!", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                            MsgBox("Aufruf war folgender:" & vbNewLine & System.Environment.CommandLine, MsgBoxStyle.SystemModal, "bIstEntwicklung")
                        End If
                    Case Else
                        ' do nix

                End Select
            End If
        End If
    End Sub


    ' ============================================================================================= '
    '     Vorher-Ereignis zum Umsetzen der eigenen Variablen für die Selected-Eiegnschaften
    ' ============================================================================================= '
    Private Sub tvHierarchie_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvHierarchie.BeforeSelect

        ' ==================================================================================================== '
        '     tvHierarchie_BeforeSelect
        ' ==================================================================================================== '

        If Not (sender Is Nothing) AndAlso sender.GetType().Equals(GetType(System.Windows.Forms.TreeView)) Then

            Dim TreeView1 As System.Windows.Forms.TreeView
            TreeView1 = sender

            ' The selected node carries the no-focus colour from TreeView_LostFocus only while the
            ' tree is unfocused. That colour is reset to neutral before the selection moves, so
            ' the old node does not keep it after a selection made without focus.
            If TreeView1.Focused = False Then
                ' Farbe von gefocustem Node alten normalen Node übertragen
                Dim nodeCurrent As System.Windows.Forms.TreeNode
                nodeCurrent = TreeView1.SelectedNode
                If Not (nodeCurrent Is Nothing) Then
                    nodeCurrent.BackColor = _TreeNodeNeutralColor
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Both trees share this handler. The sender check guards the late-bound assignment to a
    ''' TreeView variable.
    ''' </summary>
    Private Sub TreeView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvHierarchie.GotFocus, tvProjekte.GotFocus

        ' ==================================================================================================== '
        '     TreeView_GotFocus
        ' ==================================================================================================== '

        If Not (sender Is Nothing) AndAlso sender.GetType().Equals(GetType(System.Windows.Forms.TreeView)) Then

            Dim TreeView1 As System.Windows.Forms.TreeView
            TreeView1 = sender

            ' Farbe von gefocustem Node alten normalen Node übertragen
            Dim nodeCurrent As System.Windows.Forms.TreeNode
            ' The selected node loses the no-focus colour set in TreeView_LostFocus while the tree
            ' has focus.
            nodeCurrent = TreeView1.SelectedNode
            If Not (nodeCurrent Is Nothing) Then
                nodeCurrent.BackColor = _TreeNodeNeutralColor
            End If

            ' An open search dialog is always pointed at tvProjekte with this title, even when
            ' tvHierarchie received focus. After EndSearch the field is Nothing and nothing is
            ' shown.
            If Not (_SearchDialog Is Nothing) Then
                _SearchDialog.ShowSearchDialog(Me, tvProjekte, Trt("Projekte / Schätzungen / Kalkulationen"),
                                               "",
                                               "",
                                               True,
                                               False,
                                               True,
                                               True,
                                               Qualevia.Allgemein.BPSearchDialogNET.EnumMatchTyp.equal,
                                               0,
                                               True)
            End If
        End If

    End Sub


    Private Sub TreeView_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvHierarchie.LostFocus, tvProjekte.LostFocus

        ' ==================================================================================================== '
        '     TreeView_LostFocus
        ' ==================================================================================================== '

        If Not (sender Is Nothing) AndAlso sender.GetType().Equals(GetType(System.Windows.Forms.TreeView)) Then

            Dim TreeView1 As System.Windows.Forms.TreeView
            TreeView1 = sender

            ' Farbe von Verlasse-Node alten normalen Node übertragen
            Dim nodeCurrent As System.Windows.Forms.TreeNode
            nodeCurrent = TreeView1.SelectedNode
            If Not (nodeCurrent Is Nothing) Then
                ' While the tree is unfocused its selected node is painted in
                ' _TreeSelectedNodeNoFocusColor so the selection stays visible. TreeView_GotFocus
                ' and tvHierarchie_BeforeSelect switch it back to neutral.
                nodeCurrent.BackColor = _TreeSelectedNodeNoFocusColor
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clearing the field makes every handler here that checks _SearchDialog skip its work until a
    ''' new dialog is assigned. Because the field is used with Handles, assigning Nothing also
    ''' detaches these event handlers.
    ''' </summary>
    Private Sub _SearchDialog_EndSearch() Handles _SearchDialog.EndSearch
        ' Ende gesucht
        _SearchDialog = Nothing
    End Sub


    ''' <summary>
    ''' Replaces every found cell listed by the dialog. Nothing or an empty array only shows the
    ''' no-match message.
    ''' </summary>
    Private Sub _SearchDialog_PressedAlleErsetzen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As Qualevia.Allgemein.BPSearchDialogNET.FoundInfo()) Handles _SearchDialog.PressedAlleErsetzen

        ' PressedAlleErsetzen
        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing OrElse parNewRowDataBzwNodeNameBzwRowIdx.Length < 1 Then
            MsgBox(Trt("Keine Übereistimmungen mit den aktuellen Suchkriterien gefunden!"), MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Alles ersetzen"))
        Else
            If Not IsNothing(_SearchDialog) Then

                ' The dialog's current grid decides where replacements go. Assigning it to a
                ' C1FlexGridClassic variable is a narrowing conversion, so the search grid must be
                ' of that type.
                Dim theFlex As C1.Win.C1FlexGrid.C1FlexGrid = _SearchDialog.FlexForSearch
                If Not (theFlex Is Nothing) Then

                    Dim flexCC As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = theFlex

                    ' Wenn der SearchDialog rechts von der Hauptflex "C1FlexGridClasic" sitzt
                    ' und somit für sie geöffnet wurde, entspricht der theFlex.Name =
                    ' dem des ControlNamens

                    Dim iCount As Integer = 0

                    ' Woanders gefunden
                    For Each foundI In parNewRowDataBzwNodeNameBzwRowIdx
                        Dim iRow As Integer = foundI.FlexRowIdx
                        Dim iCol As Integer = foundI.FlexCol
                        ' Each match is first made visible by expanding its outline parents, then
                        ' the cursor is moved to it so that .Row and .Col below address that cell.
                        FlexNew_MakeRowVisible(theFlex, iRow)
                        theFlex.Row = iRow
                        theFlex.Col = iCol
                        Dim strTextInCell As String = theFlex(theFlex.Row, theFlex.Col).ToString()

                        Dim strOldText As String = foundI.OriginalText
                        Dim strNewText As String = foundI.NewText

                        With flexCC
                            ' Replacement happens only in the detail grid; matches from other
                            ' grids are visited but left unchanged.
                            If (flexCC.Name = "C1FlexGridClassicDetail") Then

                                ' Nur in der GridDetail, ansonsten Ersetzen nicht möglich

                                ' Ungültig ist: Entweder falsche in Classic-Flex angeff. Zelle oder Prüfzeichenfolge darf keinen
                                ' Ersetzungstext enthalten (wegen Endlossuchen)
                                If strTextInCell = strOldText Then
                                    ' The cell must still hold the text recorded at search time,
                                    ' and the new text must differ. A cell changed since the
                                    ' search, or a replace that would change nothing, is skipped.
                                    ' Example: three matches, one of them edited in the meantime,
                                    ' give at most two replacements.
                                    If strNewText <> strOldText Then
                                        ' BeforeEdit is called directly with fresh arguments so it
                                        ' can veto the change through Cancel, as for a user edit.
                                        ' flexDetailAfterEdit then runs the same follow-up as
                                        ' after a manual edit.
                                        Dim Ee As C1.Win.C1FlexGrid.RowColEventArgs = New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Col)
                                        C1FlexGridClassicDetail_BeforeEdit(C1FlexGridClassicDetail, Ee)
                                        If Ee.Cancel = False Then
                                            iCount = iCount + 1
                                            flexCC.TextMatrix(.Row, .Col) = strNewText
                                            flexDetailAfterEdit(.Row, .Col, False, False)
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next

                    ' The count covers only cells actually written; with zero replacements no
                    ' summary appears.
                    If iCount > 0 Then
                        MsgBox(Trt("Anzahl der Ersetzungen in aktueller Spalte: ") & iCount, MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Alles Ersetzen"))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the rows of all matches. iCount counts entries, not distinct rows, so two matches in
    ''' one row report 2 while one row is selected.
    ''' </summary>
    Private Sub _SearchDialog_PressedAlleMarkieren(ByVal parNewRowDataBzwNodeNameBzwRowIdx As Qualevia.Allgemein.BPSearchDialogNET.FoundInfo()) Handles _SearchDialog.PressedAlleMarkieren

        ' PressedAlleMarkieren
        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing OrElse parNewRowDataBzwNodeNameBzwRowIdx.Length < 1 Then
            MsgBox(Trt("Keine Übereistimmungen mit den aktuellen Suchkriterien gefunden!"), MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Alles ersetzen"))
        Else
            If Not IsNothing(_SearchDialog) Then
                Dim theFlex As C1.Win.C1FlexGrid.C1FlexGrid = _SearchDialog.FlexForSearch
                If Not (theFlex Is Nothing) Then

                    Dim flexCC As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = theFlex

                    ' Wenn der SearchDialog rechts von der Hauptflex "C1FlexGridClasic" sitzt
                    ' und somit für sie geöffnet wurde, entspricht der theFlex.Name =
                    ' dem des ControlNamens

                    Dim iCount As Integer = 0

                    ' Woanders gefunden
                    For Each foundI In parNewRowDataBzwNodeNameBzwRowIdx
                        Dim iRow As Integer = foundI.FlexRowIdx
                        Dim iCol As Integer = foundI.FlexCol
                        iCount = iCount + 1
                        FlexNew_MakeRowVisible(theFlex, iRow)

                        ' The grid stays in row selection mode after this handler returns.
                        theFlex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                        theFlex.Rows(iRow).Selected = True

                    Next

                    If iCount > 0 Then
                        MsgBox(Trt("Anzahl der markiereten Zeilen: ") & iCount, MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Alles Markieren"))
                    End If

                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces at the current cursor cell, then moves to the next match passed in, or reports that
    ''' none was found.
    ''' </summary>
    Private Sub _SearchDialog_PressedErsetzen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As Qualevia.Allgemein.BPSearchDialogNET.FoundInfo) Handles _SearchDialog.PressedErsetzen

        ' PressedErsetzen
        If Not (_SearchDialog Is Nothing) Then
            Dim theFlex As C1.Win.C1FlexGrid.C1FlexGrid = _SearchDialog.FlexForSearch
            If Not (theFlex Is Nothing) Then
                Dim flexCC As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = theFlex

                ' Wenn der SearchDialog rechts von der Hauptflex "C1FlexGridClasic" sitzt
                ' und somit für sie geöffnet wurde, entspricht der theFlex.Name =
                ' dem des ControlNamens

                ' Nur in der GridDetail, ansonsten Ersetzen nicht möglich

                Dim foundHere As New Qualevia.Allgemein.BPSearchDialogNET.FoundInfo
                ' foundHere describes the cell under the cursor together with the dialog's current
                ' search and replace buffers, match type and case flag. It is not a tree match, so
                ' the node names stay empty.
                foundHere.TreeNodeName = ""
                foundHere.TreeNodeParentName = ""

                With flexCC
                    foundHere.FlexRowData = .RowData(.Row)
                    foundHere.FlexRowIdx = .Row
                    foundHere.FlexCol = .Col
                    foundHere.SearchBuffer = _SearchDialog.SuchBuffer
                    foundHere.ErsetzBuffer = _SearchDialog.ErsetzBuffer
                    foundHere.MatchTyp = _SearchDialog.MatchTyp
                    foundHere.CaseSensitiv = _SearchDialog.CaseSensitiv

                    foundHere.OriginalText = .TextMatrix(.Row, .Col)

                End With

                ' foundHere.NewText is read here but not assigned in this handler, so it comes
                ' from FoundInfo as filled above. When it equals the current cell text, the cursor
                ' cell is left as is. The passed match is then handled as in the replace-all loop:
                ' moved to, checked against its recorded text, and replaced in the detail grid
                ' only.
                If foundHere.OriginalText = foundHere.NewText Then
                    If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing Then
                        MsgBox(Trt("Suche nicht erfolgreich:") & " " & "<" & _SearchDialog.SuchBuffer & ">", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Suche"))
                    Else
                        If Not (theFlex Is Nothing) Then
                            Dim iRow As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexRowIdx
                            Dim iCol As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexCol
                            FlexNew_MakeRowVisible(theFlex, iRow)
                            theFlex.Row = iRow
                            theFlex.Col = iCol
                            Dim strTextInCell As String = theFlex(theFlex.Row, theFlex.Col).ToString()

                            Dim strOldText As String = parNewRowDataBzwNodeNameBzwRowIdx.OriginalText
                            Dim strNewText As String = parNewRowDataBzwNodeNameBzwRowIdx.NewText

                            With flexCC
                                If (flexCC.Name = "C1FlexGridClassicDetail") Then

                                    ' Nur in der GridDetail, ansonsten Ersetzen nicht möglich

                                    ' Ungültig ist: Entweder falsche in Classic-Flex angeff. Zelle oder Prüfzeichenfolge darf keinen
                                    ' Ersetzungstext enthalten (wegen Endlossuchen)
                                    If strTextInCell = strOldText Then
                                        If strNewText <> strOldText Then
                                            Dim Ee As C1.Win.C1FlexGrid.RowColEventArgs = New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Col)
                                            C1FlexGridClassicDetail_BeforeEdit(C1FlexGridClassicDetail, Ee)
                                            If Ee.Cancel = False Then
                                                flexCC.TextMatrix(.Row, .Col) = strNewText
                                                flexDetailAfterEdit(.Row, .Col, False, False)
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    End If
                Else
                    ' Otherwise the cursor cell receives foundHere.NewText at once, subject only
                    ' to the BeforeEdit veto. The cursor then moves to the passed match without
                    ' replacing it, or the not-found message appears if there is none.
                    Dim strNewText As String = foundHere.NewText
                    With flexCC
                        Dim Ee As C1.Win.C1FlexGrid.RowColEventArgs = New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Col)
                        C1FlexGridClassicDetail_BeforeEdit(C1FlexGridClassicDetail, Ee)
                        If Ee.Cancel = False Then
                            flexCC.TextMatrix(.Row, .Col) = strNewText
                            flexDetailAfterEdit(.Row, .Col, False, False)
                        End If
                    End With
                    If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing Then
                        MsgBox(Trt("Suche nicht erfolgreich:") & " " & "<" & _SearchDialog.SuchBuffer & ">", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Suche"))
                    Else
                        Dim iRow As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexRowIdx
                        Dim iCol As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexCol
                        FlexNew_MakeRowVisible(theFlex, iRow)
                        theFlex.Row = iRow
                        theFlex.Col = iCol
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves to a single match. A grid set on the dialog takes precedence over its tree, and
    ''' parNoMsg suppresses the not-found message.
    ''' </summary>
    Private Sub _SearchDialog_PressedSuchen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As Qualevia.Allgemein.BPSearchDialogNET.FoundInfo, ByVal parNoMsg As Boolean) Handles _SearchDialog.PressedSuchen

        ' PressedSuchen

        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing Then
            If Not parNoMsg Then
                MsgBox(Trt("Suche nicht erfolgreich:") & " " & "<" & _SearchDialog.SuchBuffer & ">", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Suche"))
            End If
        Else
            Dim theFlex As C1.Win.C1FlexGrid.C1FlexGrid = _SearchDialog.FlexForSearch
            Dim theTree As System.Windows.Forms.TreeView = _SearchDialog.TreeForSearch
            If Not (theFlex Is Nothing) Then
                Dim iRow As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexRowIdx
                Dim iCol As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexCol
                FlexNew_MakeRowVisible(theFlex, iRow)
                theFlex.Row = iRow
                theFlex.Col = iCol
            ElseIf Not (theTree Is Nothing) Then
                Dim strNodeName As String = parNewRowDataBzwNodeNameBzwRowIdx.TreeNodeName
                Dim strNodeParentName As String = parNewRowDataBzwNodeNameBzwRowIdx.TreeNodeParentName

                Dim nodeFoundParent As System.Windows.Forms.TreeNode = Nothing
                ' A non-blank parent name narrows the lookup to that parent's subtree, so equal
                ' node names elsewhere are not picked; a blank or Nothing parent name searches the
                ' whole tree. Find with True searches all levels, and the first hit is used.
                If Not (strNodeParentName Is Nothing) AndAlso strNodeParentName.Trim() <> "" Then
                    nodeFoundParent = theTree.Nodes.Find(strNodeParentName, True)(0)
                End If

                Dim nodeFound As System.Windows.Forms.TreeNode = Nothing
                If nodeFoundParent Is Nothing Then
                    ' Suche im ganzen Tree
                    nodeFound = theTree.Nodes.Find(strNodeName, True)(0)
                Else
                    ' Suche in der Parent_Name
                    nodeFound = nodeFoundParent.Nodes.Find(strNodeName, True)(0)
                End If

                ' Ancestors are gathered from the nearest parent up to the root. Example: for a
                ' node at depth three, the 1-based collection holds parent, grandparent and root
                ' at indices 1, 2 and 3.
                Dim clsChain As New Microsoft.VisualBasic.Collection()
                Dim tp As TreeNode = nodeFound.Parent
                While Not tp Is Nothing
                    clsChain.Add(tp)
                    tp = tp.Parent
                End While

                ' Beim Aufklappen kommt BeforeExpand jedesmal
                '   also : Bypass machen!!
                RemoveHandler tvProjekte.BeforeExpand, AddressOf tvProjekte_BeforeExpand

                Dim i As Integer
                ' Counting down from the last index expands the root first and each child after
                ' its parent; in the example, indices 3, 2 and 1 expand root, grandparent and
                ' parent. BeforeExpand is detached on tvProjekte only, whichever tree theTree is.
                For i = clsChain.Count To 1 Step -1 ' Von hinten nach vorne, sonst geht es schief!!
                    Dim tNode As TreeNode = clsChain(i)
                    If Not (tNode Is Nothing) Then
                        tNode.Expand()
                    End If
                Next

                ' Bypass wieder aufheben
                AddHandler tvProjekte.BeforeExpand, AddressOf tvProjekte_BeforeExpand

                ' Selection happens after the whole chain is expanded and the BeforeExpand handler
                ' is attached again.
                theTree.SelectedNode = nodeFound
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expands every collapsed outline level above a row so the row can be shown; a row that is not
    ''' an outline node has no Node and is left as it is. The handlers here call it before each jump
    ''' to a search result.
    ''' </summary>
    Public Sub FlexNew_MakeRowVisible(ByVal parFlex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRow As Integer)

        ' FlexNew_MakeRowVisible
        Dim node As C1.Win.C1FlexGrid.Node = parFlex.Rows(lRow).Node
        If Not node Is Nothing Then
            Dim pnode As C1.Win.C1FlexGrid.Node = Nothing

            ' expand all the parent nodes
            pnode = node.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
            ' The walk climbs parent by parent until GetNode returns Nothing at the top, so all
            ' levels are opened, not just the nearest.
            Do Until pnode Is Nothing
                ' expand the node
                pnode.Collapsed = False
                pnode = pnode.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Points an open search dialog at the detail grid as soon as it gets focus, with empty title
    ''' and buffers. The detail grid passes False as the sixth argument, where the other two grids
    ''' pass True.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_GotFocus(sender As Object, e As EventArgs) Handles C1FlexGridClassicDetail.GotFocus

        ' C1FlexGridClassicDetail_GotFocus

        If Not (_SearchDialog Is Nothing) Then
            _SearchDialog.ShowSearchDialog(Me, C1FlexGridClassicDetail, "", "", "", False, True, True, True, Qualevia.Allgemein.BPSearchDialogNET.EnumMatchTyp.equal, 0, True)
        End If
    End Sub

    ''' <summary>
    ''' This is the same call as for the detail grid, with True as the sixth argument.
    ''' </summary>
    Private Sub C1FlexGridClassicNachDINNR_GotFocus(sender As Object, e As EventArgs) Handles C1FlexGridClassicNachDINNR.GotFocus

        ' C1FlexGridClassicNachDINNR_GotFocus

        If Not (_SearchDialog Is Nothing) Then
            _SearchDialog.ShowSearchDialog(Me, C1FlexGridClassicNachDINNR, "", "", "", True, True, True, True, Qualevia.Allgemein.BPSearchDialogNET.EnumMatchTyp.equal, 0, True)
        End If
    End Sub

    ''' <summary>
    ''' This grid gets the same dialog setup as C1FlexGridClassicNachDINNR.
    ''' </summary>
    Private Sub C1FlexGridClassicVgl_GotFocus(sender As Object, e As EventArgs) Handles C1FlexGridClassicVgl.GotFocus

        ' C1FlexGridClassicVgl_GotFocus

        If Not (_SearchDialog Is Nothing) Then
            _SearchDialog.ShowSearchDialog(Me, C1FlexGridClassicVgl, "", "", "", True, True, True, True, Qualevia.Allgemein.BPSearchDialogNET.EnumMatchTyp.equal, 0, True)
        End If
    End Sub

    ''' <summary>
    ''' The context-menu entry forwards to the main menu's handler, so both run the same insert
    ''' code.
    ''' </summary>
    Private Sub popmnuElementeEinfuegenElementkatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popmnuElementeEinfuegenElementkatalog.Click
        mnuElementeEinfuegenElementkatalog_Click(sender, e)
    End Sub

    Private Sub mnuElementeEinfuegenDBDKostenelemente_Click(sender As Object, e As EventArgs) Handles mnuElementeEinfuegenDBDKostenelemente.Click

        ' mnuElementeEinfuegenDBDKostenelemente_Click
        Try
            ' The cursor animation is ended in Finally, so it stops even when the insert fails.
            ' Exceptions are reported to the user with a message.
            StartCursorAnimation(False)
            ' Nothing and "DBD" are passed through unchanged. Any exception from the insert is
            ' caught below, so it never leaves the click handler.
            elementDBDKostenelementeEinfBearb(Nothing, "DBD")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, Trt("Fehler"))
        Finally
            EndCursorAnimation()
        End Try
    End Sub

End Class
