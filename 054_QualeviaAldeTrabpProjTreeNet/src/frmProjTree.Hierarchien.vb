' Adds and deletes hierarchy levels in the project tree grid, and also handles the form's saved
' position and size, the structure checkbox and double-click. Each grid row carries a key in its
' UserData: "ST" followed by the numeric ID for a hierarchy level, so both toolbar handlers first
' make sure such a row is selected. Changes go straight to the Projektverwaltung table. Then
' fensterNeuaufbau rebuilds the grid and positionToNode selects the affected level again by its
' "ST" key. The shared state used here is lLoggedInUserId, mvarShowStruktur and comeFromLoad.
Imports bp_AVASolutionNET
Imports Qualevia.Allgemein.DB

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Creates a child level under the selected hierarchy row, after a rights check, a row-type
    ''' check and a name check for duplicates at that level.
    ''' </summary>
    Private Sub ToolStripButtonNeueUnterhierarchie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonNeueUnterhierarchie.Click
        With C1FlexGrid1
            If UserHatRechtNET(lLoggedInUserId, "PH_STRUKEDIT", True, Trt("Hierarchien berarbeiten")) = False Then
                Exit Sub
            End If
            ' The current row must be a data row. A row below the fixed header rows, or past the
            ' last row, means nothing usable is selected, and the handler does nothing.
            If Not (.Row < .Rows.Fixed Or .Row > .Rows.Count - 1) Then
                Dim currentIndex As Integer = .Row
                Dim currRow As C1.Win.C1FlexGrid.Row = .Rows.Item(currentIndex)
                Dim currNode As C1.Win.C1FlexGrid.Node = currRow.Node
                Dim struktID As String
                struktID = currRow.UserData.ToString()
                If struktID IsNot Nothing Then
                    ' Only rows whose key starts with "ST" are hierarchy levels. Other rows cannot
                    ' take a child level, so the user is told to select a hierarchy level instead.
                    If struktID.Substring(0, 2) <> "ST" Then
                        MsgBox(Trt("Positionieren Sie sich auf eine Hierarchiestufe unterhalb der eingefügt werden soll!"),
                               MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                               Trt("Hinweis"))
                        Exit Sub
                    End If
                    ' A top-level node is allowed only when it sits in the first data row. Any
                    ' other top-level node (for example at row 5 when there is one fixed row) is
                    ' refused, because the message names it as the level for unassigned projects.
                    If currNode.Parent Is Nothing Then
                        If currRow.Index > .Rows.Fixed Then
                            MsgBox(Trt("Unterhalb der Hierarchie 'Nicht zugeordnete Projekte' können keine Hierarchien erzeugt werden!"),
                                   MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                                   Trt("Hinweis"))
                            Exit Sub
                        End If
                    End If
                    Dim fNeueHie As New frmNeueHierarchie()
                    fNeueHie.BinNeueHierarchieEinfuegen = False
                    fNeueHie.ShowDialog(Me)
                    If fNeueHie.OkPressed Then
                        Dim neueHier As String = fNeueHie.HierarchieBez
                        ' The numeric part of the key becomes the parent, so "ST42" gives
                        ' ParentKey 42. The new level is one deeper than the selected node.
                        Dim parentKey As Integer = CType(struktID.Substring(2), Integer)
                        Dim newStrukturTiefe As Short = currNode.Level + 1

                        Dim maxLFDNR As Double = 0
                        Dim strMaxSel As String = ""
                        ' The next sort number comes from the highest LFDNR among the existing
                        ' children of this parent.
                        strMaxSel = "SELECT MAX(LFDNR) AS MAXLFDNR FROM Projektverwaltung WHERE ParentKey = " & CStr(parentKey)
                        Dim maxRST As List(Of Hashtable) = Nothing
                        maxRST = SetUpSELECT(New cBaseProjekt().FullDatabaseName, strMaxSel)

                        Dim neueLFDNR As Double
                        Dim neueIDKennz As String
                        Dim neueProjVorhanden As Boolean
                        Dim neueAktualisierung As Date
                        Dim neueLastUser As Integer

                        ' A NULL maximum (no children yet) or a value of 0 or less leaves the base
                        ' at 0. With children numbered 1, 2 and 5 the new child gets 6, and with
                        ' no children it gets 1.
                        If maxRST IsNot Nothing AndAlso maxRST.Count > 0 Then
                            Dim maxRow As Hashtable = maxRST(0)
                            If Not IsDBNull(maxRow("MAXLFDNR".ToUpper)) Then
                                Dim tmpMax As Double = CDbl(maxRow("MAXLFDNR".ToUpper))
                                If tmpMax > 0 Then
                                    maxLFDNR = tmpMax
                                End If
                            End If
                        End If

                        neueLFDNR = maxLFDNR + 1
                        neueProjVorhanden = False 'Jan 13 eh nicht in Verwendung!
                        neueAktualisierung = Date.Now
                        neueLastUser = lLoggedInUserId

                        With New cBaseProjektverwaltung()
                            .StrukturBez = neueHier
                            .ParentKey = parentKey
                            .StrukturTiefe = newStrukturTiefe
                            .LFDNR = neueLFDNR
                            .ProjektVorhanden = neueProjVorhanden
                            .Aktualisierung = neueAktualisierung
                            .LastUser = neueLastUser

                            ' Exist is checked before Speichern, so that a second level with the
                            ' same name under the same parent is never saved. The new record is
                            ' dropped without writing anything.
                            If .Exist() > 0 Then
                                MsgBox(Trt("Hiererchiebezeichnung schon vorhanden in dieser Stufe.") & vbCrLf &
                                       Trt("Weiteres anlegen nicht möglich"),
                                       MsgBoxStyle.SystemModal Or MsgBoxStyle.OkOnly,
                                       Trt("Hinweis"))
                                Exit Sub
                            End If

                            .Speichern()

                            Dim selectID As String = ""
                            ' The selection key is built only when saving produced a positive ID.
                            ' Otherwise an empty key is passed to positionToNode.
                            If .ID > 0 Then
                                selectID = "ST" & .ID.ToString
                            End If
                            ' The grid is rebuilt first so that the new row exists. Only then can
                            ' positionToNode find and select it.
                            fensterNeuaufbau()
                            positionToNode(selectID)
                        End With
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the selected hierarchy level from Projektverwaltung. It first checks the user's
    ''' rights, write permission on this level, that the node is not a root, that it has no child
    ''' nodes and that no project is assigned directly to it, and then asks the user to confirm.
    ''' </summary>
    Private Sub ToolStripButtonLoescheHierarchie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLoescheHierarchie.Click
        With C1FlexGrid1
            If UserHatRechtNET(lLoggedInUserId, "PH_STRUKDEL", True, Trt("Hierarchien löschen")) = False Then
                Exit Sub
            End If
            If Not (.Row < .Rows.Fixed Or .Row > .Rows.Count - 1) Then
                Dim currentIndex As Integer = .Row
                Dim currRow As C1.Win.C1FlexGrid.Row = .Rows.Item(currentIndex)
                Dim currNode As C1.Win.C1FlexGrid.Node = currRow.Node
                Dim struktID As String
                struktID = currRow.UserData.ToString()
                If struktID IsNot Nothing Then
                    If struktID.Substring(0, 2) <> "ST" Then
                        MsgBox(Trt("Positionieren Sie sich auf eine Hierarchiestufe die gelöscht werden soll!"),
                               MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                               Trt("Hinweis"))
                        Exit Sub
                    End If
                    ' The ID taken from the "ST" key is used both for the write-permission check
                    ' and for the DELETE statement.
                    Dim strukturID As Integer = CType(struktID.Substring(2), Integer)
                    'Write-Berechtigung prüfen
                    If UserHatSchreibBerechtigung(lLoggedInUserId, "ST", strukturID.ToString) = False Then
                        MsgBox(Trt("Sie haben keine Schreib-Berechtigung auf diese Hierarchie." & vbCrLf) &
                               Trt("Löschen nicht möglich."),
                               MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                               Trt("Hinweis"))
                        Exit Sub
                    End If

                    ' Root levels are never deleted here. Levels that still have child nodes are
                    ' refused and sent to the project organisation.
                    If currNode.Parent Is Nothing Then
                        MsgBox(Trt("Wurzelhierarchien können nicht gelöscht werden!"),
                               MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                               Trt("Hinweis"))
                        Exit Sub
                    Else
                        If currNode.Children > 0 Then
                            MsgBox(Trt("Hierarchien mit Unterknoten können nur in der Projektorganisation gelöscht werden!"),
                                   MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                                   Trt("Hinweis"))
                            Exit Sub
                        End If
                    End If
                    '----------------------------------------------------------------------------------------------- Apr 14
                    If strukturID > 0 Then
                        'Hierarchie-fremde Projekte direkt an einer Hierachiestufe 3D04 -> gelöschte Hierarchiestufe = 3D04
                        '31 23 -> 3123 -> Projekt von Log. Gen. könnte hängen.
                        'beim diesem Projekt muss man die Hierarchie eh wechseln !!!
                        Dim proRST As List(Of Hashtable) = Nothing
                        Dim strProSel As String = ""
                        ' Projects that point directly at this level by StrukturID also block the
                        ' delete, because such projects may not be visible in the tree while the
                        ' project filter is active.
                        strProSel &= "SELECT COUNT(*) AS PROANZ FROM Projekt WHERE StrukturID = " & strukturID.ToString
                        proRST = SetUpSELECT(New cBaseProjekt().FullDatabaseName, strProSel)
                        If proRST IsNot Nothing AndAlso proRST.Count > 0 Then
                            If CType(proRST(0)("PROANZ".ToUpper), Integer) > 0 Then
                                MsgBox(Trt("Hierarchien mit Unterknoten können nur in der Projektorganisation gelöscht werden!") & vbCrLf &
                                       Trt("Projektfilter ist eingeschalten."),
                                       MsgBoxStyle.Information + MsgBoxStyle.SystemModal,
                                       Trt("Hinweis"))
                                Exit Sub
                            End If
                        End If
                    End If
                    '----------------------------------------------------------------------------------------------- Apr 14
                    If MsgBox(Trt("Soll die Hiererchie gelöscht werden: ") + "'" + CType(currNode.Row(treeColumnInGrid), String) + "'",
                              MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo,
                              Trt("Löschen Hiererchie")) = MsgBoxResult.Yes Then
                        ' The parent's key is read before the rebuild, while the old node is still
                        ' in the grid, so that the view can return to the parent afterwards.
                        Dim parentStruktID As String = currNode.Parent.Row.UserData.ToString
                        Dim stM As String = ""
                        stM = "DELETE FROM Projektverwaltung WHERE ID = " & strukturID.ToString
                        ' Only the single Projektverwaltung row is deleted. The child-node and
                        ' project checks above are what keep this from leaving dependent rows
                        ' pointing at it.
                        SetUpNonSELECT(New cBaseProjekt().FullDatabaseName, stM)
                        fensterNeuaufbau()
                        positionToNode(parentStruktID)
                        ' positionToNode may not have found a valid row. Only when a real data row
                        ' is selected is the parent expanded, and only if it still has children.
                        If C1FlexGrid1.Row >= C1FlexGrid1.Rows.Fixed AndAlso C1FlexGrid1.Row <= C1FlexGrid1.Rows.Count - 1 Then
                            Dim tmpCurrNode As C1.Win.C1FlexGrid.Node = C1FlexGrid1.Rows.Item(C1FlexGrid1.Row).Node
                            If tmpCurrNode.Children > 0 Then
                                tmpCurrNode.Expanded = True
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' Geometry is not saved while the form is minimized, so that the next start does not
        ' reopen with minimized bounds.
        If WindowState <> FormWindowState.Minimized Then
            Dim inhalt As String = BuildSettingsStringOfForm(Me)
            Bechwin_Schreiben("bp_ProjTreeNet", "FRMStartLocationSize", inhalt)
        End If
    End Sub

    Private Sub LoadSetting_FRMStartLocationSize()
        ' The stored settings string is read with an empty default, for the case where nothing was
        ' saved yet, and applied to the form.
        Dim st As String = Bechwin_Eintrag("bp_ProjTreeNet", "FRMStartLocationSize", "")
        LoadSettingStringToForm(Me, st)
    End Sub

    Private Sub chkShowStruktur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowStruktur.CheckedChanged
        ' While the form is loading, comeFromLoad suppresses the rebuild that setting the checkbox
        ' would otherwise trigger. After loading, each change stores the flag and redraws the
        ' tree.
        If comeFromLoad = False Then
            mvarShowStruktur = chkShowStruktur.Checked
            fensterNeuaufbau()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a grid row behaves exactly like pressing OK.
    ''' </summary>
    Private Sub C1FlexGrid1_DoubleClick(sender As Object, e As EventArgs) Handles C1FlexGrid1.DoubleClick
        cmdOK_Click(sender, e)
    End Sub

End Class
