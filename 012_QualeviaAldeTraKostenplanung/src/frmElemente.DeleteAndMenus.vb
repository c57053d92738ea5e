' Handles deleting rows from the element detail grid, collapsing its outline, printing and
' exporting it, recalculating, and rearranging the shared "add" menu items. A delete starts in
' TSBDelete_Click. A single row goes through delDetailByRow, which asks first and refills the
' grid. A multi-row selection is first turned into row keys by getSelectedObjectsOfGridWYSIWYG.
' Each key is then removed by delDetailByKey without prompt or refill, and each affected parent is
' refilled once afterwards. Both delete helpers remove the object from schaetzungAktuell according
' to its ELENRTyp. Three menu items are shared by the TSDDBNeu dropdown and the Datei menu, and
' are moved into whichever one is opening.
Imports BPCoreLib.BPCoreLib

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

#Region "Events"

    ''' <summary>
    ''' Collapses the detail grid's outline to the level chosen by the clicked menu item, while
    ''' keeping the top row and the current row in view where they stay visible.
    ''' </summary>
    Private Sub TSMICollapseDetailGrid_Click(sender As Object, e As EventArgs)

        Dim parLevel As Integer
        Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

        s = Me.C1FlexRootElementDetail

        ' The menu item's Tag carries the outline level passed to Tree.Show, so every level entry
        ' can share this handler.
        parLevel = CType(CType(sender, ToolStripMenuItem).Tag, Integer)

        Dim firstRowVisible As String
        Dim selectedRow As String
        ' Rows are remembered by their RowData key rather than by index, so they can be found
        ' again with FindRow after the tree changes.
        firstRowVisible = s.RowData(s.TopRow)
        selectedRow = s.RowData(s.Row)

        ' Detaching AfterCollapse keeps Tree.Show from running that handler for each node it
        ' collapses; it is reattached right after.
        RemoveHandler C1FlexRootElementDetail.AfterCollapse, AddressOf C1FlexRootElementDetail_AfterCollapse

        s.Tree.Show(parLevel)

        AddHandler C1FlexRootElementDetail.AfterCollapse, AddressOf C1FlexRootElementDetail_AfterCollapse

        Dim selectedRowControl As Integer
        Dim firstrowControl As Integer
        selectedRowControl = s.FindRow(selectedRow)
        firstrowControl = s.FindRow(firstRowVisible)


        If Not s.RowHidden(firstrowControl) Then
            s.TopRow = firstrowControl
        End If

        ' Setting Row to 0 before the target makes the final assignment a change of row even when
        ' the index equals the one before.
        If Not s.RowHidden(selectedRowControl) Then
            s.Row = 0
            s.Row = selectedRowControl
        Else
            ' If the old current row is now hidden inside a collapsed node, the cursor falls back
            ' to the first row on screen.
            s.Row = 0
            s.Row = s.TopRow
        End If

        s = Nothing

    End Sub

    ''' <summary>
    ''' Opens a quick print of the detail grid, using the form caption as the title.
    ''' </summary>
    Private Sub mnuDruckvorschauToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuDruckvorschauToolStripMenuItem.Click

        Dim tmpText As String
        Dim logoFilename As String = ""
        Dim tmpProjektDir As String

        tmpText = Me.Text

        tmpProjektDir = getProjektDirOfKoProjektAktuell()

        ' A logo path is only built when a project directory exists, as project directory + "\" +
        ' caption; otherwise an empty name is passed.
        If tmpProjektDir <> "" Then
            logoFilename = tmpProjektDir & "\" & tmpText
        End If

        C1FlexSchnelldruck(Me, Me.C1FlexRootElementDetail, tmpText, "", logoFilename, "", "")

    End Sub

    ''' <summary>
    ''' Deletes the selected grid rows after asking the user; any exception is caught and shown in a
    ''' message box with the method name.
    ''' </summary>
    Private Sub TSBDelete_Click(sender As System.Object, e As System.EventArgs) Handles TSBDelete.Click

        Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        s = Me.C1FlexRootElementDetail

        Try
            ' More than one selected row uses the bulk path with a single confirmation; otherwise
            ' the current row is deleted with its own detailed prompt.
            If s.SelectedRows > 1 Then
                If MsgBox(Trt("Es werden die Zeile der aktuellen Selektion mit Unterzeilen gelöscht. Fortfahren?"), MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo + MsgBoxStyle.Question, Trt("Zeilen löschen")) = MsgBoxResult.Yes Then

                    Dim tmpSelObjColl As Collection
                    ' Keys are collected before anything is deleted, because deleting and
                    ' refilling change the grid's rows and selection.
                    tmpSelObjColl = getSelectedObjectsOfGridWYSIWYG()


                    'REM #### Nr sollen nach Löschung nicht mehr neu sortiert werden ####
                    'REM #### Neu sortieren ab diesem Element ####

                    Dim tmpCollNeuzuSortieren As New Collection
                    Dim tmpChildCollChanged As Collection
                    Dim tmpDeletedElement As cKoBKBNetDetail
                    Dim tmpKoBKBDetail As cKoBKBNetDetail
                    Dim tmpKeysKoBKB As String

                    For Each myKey As String In tmpSelObjColl
                        tmpDeletedElement = Nothing

                        ' delDetailByKey returns the parent of the deleted element, or Nothing
                        ' when nothing was removed; with False it neither prompts nor refills the
                        ' grid.
                        tmpDeletedElement = Me.delDetailByKey(myKey, False)
                        If Not tmpDeletedElement Is Nothing Then
                            ' The parent's key is built as "D" plus its ID. The collection is
                            ' keyed by that string, so a parent shared by several deleted rows is
                            ' listed once.
                            tmpKeysKoBKB = "D" & tmpDeletedElement.ID.ToString
                            If Not tmpCollNeuzuSortieren.Contains(tmpKeysKoBKB) Then
                                tmpCollNeuzuSortieren.Add(tmpKeysKoBKB, tmpKeysKoBKB)
                            End If
                        End If

                    Next

                    ' Each affected parent still in the estimate has its direct children flagged
                    ' WertChanged and is refilled once, instead of once per deleted row.
                    For Each myKey As String In tmpCollNeuzuSortieren
                        If schaetzungAktuell.KoBKBNetDetailCol.Contains(myKey) Then
                            tmpKoBKBDetail = CType(schaetzungAktuell.KoBKBNetDetailCol(myKey), cKoBKBNetDetail)
                            tmpChildCollChanged = schaetzungAktuell.getAllDirectChildsBKBNetDetail(tmpKoBKBDetail)

                            For Each tmpChild As cKoBKBNetDetail In tmpChildCollChanged
                                tmpChild.WertChanged = True
                            Next

                            fill_flex(tmpKoBKBDetail)
                        End If
                    Next
                    'REM #### Neu sortieren ab diesem Element ####

                    refresh_flex()

                    Dim myRow As Integer
                    ' After the refresh the cursor goes to the first non-fixed row, clamped to the
                    ' last row when the grid has no data rows left.
                    myRow = s.FixedRows
                    s.Row = -1

                    If myRow > s.Rows - 1 Then
                        s.Row = s.Rows - 1
                    Else
                        s.Row = myRow
                    End If

                    ' EP in ÜS aktualisieren
                    txtELERootEP.Text = mvarElementRoot.EP.ToString("#,###,###,##0.00")

                End If
            Else
                ' Single-row path: delDetailByRow asks the user itself and refills the grid when
                ' True is passed.
                Call Me.delDetailByRow(s.Row, True)
            End If
        Catch ex As Exception
            ' Any failure in either path ends here, so a partly finished bulk delete is not rolled
            ' back.
            MsgBox("Sub TSBDelete_Click: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, GlobalAppName)
        End Try

        s = Nothing

    End Sub

    ''' <summary>
    ''' Returns the RowData keys of the selected rows in selection order; the collection has no
    ''' keys, so nothing is deduplicated.
    ''' </summary>
    Private Function getSelectedObjectsOfGridWYSIWYG() As Collection

        Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        s = Me.C1FlexRootElementDetail

        Dim tmpCollObjRows As New Collection
        Dim i As Integer

        For i = 0 To s.SelectedRows - 1
            tmpCollObjRows.Add(s.RowData(s.SelectedRow(i)))
        Next

        s = Nothing
        getSelectedObjectsOfGridWYSIWYG = tmpCollObjRows


    End Function

    ''' <summary>
    ''' Deletes the element shown in the given grid row and returns its parent, or Nothing if the
    ''' row is out of range, the key is unknown, the parent is not "ELENR", or the user declines.
    ''' </summary>
    Private Function delDetailByRow(ByVal parRow As Integer, ByVal parFillGrid As Boolean) As cKoBKBNetDetail

        Dim tmpElement As cKoBKBNetDetail

        delDetailByRow = Nothing


        'REM ### Löschen Detail by Objekt! ####

        Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        s = Me.C1FlexRootElementDetail


        ' Only rows strictly below FixedRows and within Rows - 1 are handled; any other index
        ' returns Nothing without touching the estimate.
        If parRow > s.FixedRows And parRow <= s.Rows - 1 Then
            Dim myKey As String
            Dim tmpRowLevel As Integer
            myKey = s.RowData(parRow)
            tmpRowLevel = s.RowOutlineLevel(parRow)

            If schaetzungAktuell.KoBKBNetDetailCol.Contains(myKey) Then

                Dim tmpDeleteElement As cKoBKBNetDetail
                tmpDeleteElement = CType(schaetzungAktuell.KoBKBNetDetailCol(myKey), cKoBKBNetDetail)

                Dim tmpParentElement As cKoBKBNetDetail
                tmpParentElement = schaetzungAktuell.GetParent(tmpDeleteElement)

                ' nur löschen, wenn übergeordnetes Element eine Elementnummer ist (evtl.Tree verhindern!)
                If tmpParentElement.Kennung <> "ELENR" Then Return delDetailByRow

                Dim tmpLöschen As Boolean
                tmpLöschen = True

                If parFillGrid Then
                    Dim tmpStringDelElement As String
                    Dim tmpStringParentElement As String

                    ' The prompt shows label, number and name; for a heading ("UEBERSCHRIFT") the
                    ' number is left out, giving e.g. "Label: Name" instead of "Label: 3.1 Name".
                    tmpStringDelElement = Trt(tmpDeleteElement.BezeichnungKennung) & ": " & IIf(tmpDeleteElement.ELENRTyp = "UEBERSCHRIFT", "", tmpDeleteElement.Nr & " ").ToString & tmpDeleteElement.Bezeichnung & vbNewLine
                    tmpStringParentElement = Trt(tmpParentElement.BezeichnungKennung) & ": " & IIf(tmpParentElement.ELENRTyp = "UEBERSCHRIFT", "", tmpParentElement.Nr & " ").ToString & tmpParentElement.Bezeichnung & vbNewLine

                    ' The prompt offers Yes, No and Cancel, but only Yes deletes; No and Cancel
                    ' both leave the element in place.
                    tmpLöschen = MsgBox(tmpStringDelElement & vbNewLine & Trt("von") & vbNewLine & vbNewLine & tmpStringParentElement & vbNewLine & Trt("Löschen") & "?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Trt("Löschen")) = MsgBoxResult.Yes
                End If

                If tmpLöschen Then
                    ' The deletion call depends on the type. For a type not listed here nothing is
                    ' removed, yet the parent is still returned and the grid refilled.
                    Select Case tmpDeleteElement.ELENRTyp
                        Case "UEBERSCHRIFT"
                            Call schaetzungAktuell.delELEUeberschrift(tmpDeleteElement.ID)
                        Case "POSITION"
                            Call schaetzungAktuell.delELEPosition(tmpDeleteElement.ID)
                        Case "FEINELEMENT", "GROBELEMENT", "MAKROELEMENT", "GEBAEUDEELEMENT"
                            Call schaetzungAktuell.delElement(tmpDeleteElement.ID)
                    End Select

                    tmpElement = tmpParentElement

                    '######## CODE FILL ELEMENTS #########

                    If parFillGrid Then

                        Dim tmpChildColl As Collection

                        'REM ## Enh Hierarchie anreichern BEGIN ##

                        tmpChildColl = schaetzungAktuell.getAllDirectChildsBKBNetDetail(tmpParentElement)
                        For Each myTmpChild As cKoBKBNetDetail In tmpChildColl
                            myTmpChild.WertChanged = True
                        Next

                        ' Flagging the parent's direct children as WertChanged before fill_flex
                        ' makes the refill rebuild the siblings of the removed element.
                        fill_flex(tmpParentElement)

                        refresh_flex()

                        ' Selektierte Row rücksetzen
                        s.Row = -1

                        ' The cursor stays on the same row index, clamped to the last row; with
                        ' Rows = 11 and parRow = 10, a delete that leaves 9 rows selects row 8.
                        If parRow > s.Rows - 1 Then
                            s.Row = s.Rows - 1
                        Else
                            s.Row = parRow
                        End If

                        ' EP in ÜS aktualisieren
                        txtELERootEP.Text = mvarElementRoot.EP.ToString("#,###,###,##0.00")
                    End If
                End If
            End If
        End If

        s = Nothing

        delDetailByRow = tmpElement

    End Function

    ''' <summary>
    ''' Works like delDetailByRow but finds the element by its collection key instead of a grid row,
    ''' so no row range check applies.
    ''' </summary>
    Private Function delDetailByKey(ByVal parKey As String, ByVal parFillGrid As Boolean) As cKoBKBNetDetail
        Dim tmpElement As cKoBKBNetDetail

        delDetailByKey = Nothing


        'REM ### Löschen Detail by Objekt! ####

        Dim myKey As String
        myKey = parKey

        ' An unknown key skips everything, and the function returns Nothing.
        If schaetzungAktuell.KoBKBNetDetailCol.Contains(myKey) Then

            Dim tmpDeleteElement As cKoBKBNetDetail
            tmpDeleteElement = CType(schaetzungAktuell.KoBKBNetDetailCol(myKey), cKoBKBNetDetail)

            Dim tmpParentElement As cKoBKBNetDetail
            tmpParentElement = schaetzungAktuell.GetParent(tmpDeleteElement)

            ' nur löschen, wenn übergeordnetes Element eine Elementnummer ist (evtl.Tree verhindern!)
            If tmpParentElement.Kennung <> "ELENR" Then Return delDetailByKey

            Dim tmpLöschen As Boolean
            tmpLöschen = True

            If parFillGrid Then

                Dim tmpStringDelElement As String
                Dim tmpStringParentElement As String

                tmpStringDelElement = Trt(tmpDeleteElement.BezeichnungKennung) & ": " & IIf(tmpDeleteElement.ELENRTyp = "UEBERSCHRIFT", "", tmpDeleteElement.Nr & " ").ToString & tmpDeleteElement.Bezeichnung & vbNewLine
                tmpStringParentElement = Trt(tmpParentElement.BezeichnungKennung) & ": " & IIf(tmpParentElement.ELENRTyp = "UEBERSCHRIFT", "", tmpParentElement.Nr & " ").ToString & tmpParentElement.Bezeichnung & vbNewLine

                ' Same three-button prompt as the row variant: only Yes leads to deletion.
                tmpLöschen = MsgBox(tmpStringDelElement & vbNewLine & Trt("von") & vbNewLine & vbNewLine & tmpStringParentElement & vbNewLine & Trt("Löschen") & "?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Trt("Löschen")) = MsgBoxResult.Yes

            End If

            If tmpLöschen Then
                Select Case tmpDeleteElement.ELENRTyp
                    Case "UEBERSCHRIFT"
                        Call schaetzungAktuell.delELEUeberschrift(tmpDeleteElement.ID)
                    Case "POSITION"
                        Call schaetzungAktuell.delELEPosition(tmpDeleteElement.ID)
                    Case "FEINELEMENT", "GROBELEMENT", "MAKROELEMENT", "GEBAEUDEELEMENT"
                        Call schaetzungAktuell.delElement(tmpDeleteElement.ID)
                End Select

                tmpElement = tmpParentElement

                '######## CODE FILL ELEMENTS #########

                If parFillGrid Then

                    Dim tmpChildColl As Collection

                    'REM ## Enh Hierarchie anreichern BEGIN ##

                    tmpChildColl = schaetzungAktuell.getAllDirectChildsBKBNetDetail(tmpParentElement)
                    For Each myTmpChild As cKoBKBNetDetail In tmpChildColl
                        myTmpChild.WertChanged = True
                    Next

                    fill_flex(tmpParentElement)

                    refresh_flex()

                    Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
                    s = Me.C1FlexRootElementDetail

                    Dim myRow As Integer
                    ' Unlike the row variant, this refill does not return to the old position; the
                    ' cursor goes to the first non-fixed row, clamped to the last row.
                    myRow = s.FixedRows
                    s.Row = -1

                    If myRow > s.Rows - 1 Then
                        s.Row = s.Rows - 1
                    Else
                        s.Row = myRow
                    End If

                    s = Nothing

                    ' EP in ÜS aktualisieren
                    txtELERootEP.Text = mvarElementRoot.EP.ToString("#,###,###,##0.00")
                End If
            End If

        End If

        delDetailByKey = tmpElement

    End Function

    ''' <summary>
    ''' Recalculates everything and reloads the root element into the form, keeping the dirty flag
    ''' as it was before the refresh.
    ''' </summary>
    Private Sub mnuAktualisierenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuAktualisierenToolStripMenuItem.Click
        Dim tmpIsDirty As Boolean
        tmpIsDirty = mvarIsDirty

        doNewCalcAll()

        ' andernfalls geht IsDirty verloren! -> Startwert sonst: "Property Display_SetStandardZusaetze() As String"
        Dim tmpRoot As cKoBKBNetDetail
        ' Clearing the backing field before assigning through the ElementRoot property makes the
        ' property receive the root as a fresh value rather than the one it already holds.
        tmpRoot = mvarElementRoot
        mvarElementRoot = Nothing
        ElementRoot = tmpRoot


        mvarIsDirty = tmpIsDirty
    End Sub

    Private Sub mnuExportierenNachToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportierenNachToolStripMenuItem.Click

        Dim tmpProjektDir As String
        Dim tmpFilename As String

        tmpProjektDir = getProjektDirOfKoProjektAktuell()
        tmpFilename = Me.Text

        C1FlexExportieren(Me, Me.C1FlexRootElementDetail,
             tmpProjektDir, tmpFilename, "")

    End Sub

    ''' <summary>
    ''' The form does not move itself; it raises MoveToPrevNextElementInSchaetzung with "NEXT" or
    ''' "PREVIOUS", and the event's handler does the navigation.
    ''' </summary>
    Private Sub LBMoveNext_Click(sender As System.Object, e As System.EventArgs) Handles LBMoveNext.Click
        RaiseEvent MoveToPrevNextElementInSchaetzung(sender, "NEXT")
    End Sub
    Private Sub LBMovePrev_Click(sender As System.Object, e As System.EventArgs) Handles LBMovePrev.Click
        RaiseEvent MoveToPrevNextElementInSchaetzung(sender, "PREVIOUS")
    End Sub

    Private Sub mnuEditiermodusToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditiermodusToolStripMenuItem.Click
        ' Reuses the toolbar edit handler, passing Nothing for both sender and event arguments.
        TSBEdit_Click(Nothing, Nothing)
    End Sub

    'REM Umhängen sub-Menus!!

    Private Sub umhaengenMenu_TSDDBNeu()
        ' A ToolStripItem has only one owner, so adding the three items here takes them out of the
        ' Datei menu; Clear runs first so they are not listed twice.
        Me.TSDDBNeu.DropDownItems.Clear()
        Me.TSDDBNeu.DropDownItems.Add(Me.mnuUeberschriftHinzufuegenToolStripMenuItem)
        Me.TSDDBNeu.DropDownItems.Add(Me.mnuPositionHinzufuegenToolStripMenuItem)
        Me.TSDDBNeu.DropDownItems.Add(Me.mnuElementHinzufuegenToolStripMenuItem)
    End Sub

    Private Sub umhaengenMenu_mnuDateiToolStripMenuItem()
        Dim index As Integer
        ' The items are inserted right after ToolStripSeparatorNeuStart; if that separator is not
        ' in the menu, IndexOf gives -1 and they go to positions 0 to 2.
        index = Me.mnuDateiToolStripMenuItem.DropDownItems.IndexOf(ToolStripSeparatorNeuStart)

        Me.mnuDateiToolStripMenuItem.DropDownItems.Insert(index + 1, Me.mnuUeberschriftHinzufuegenToolStripMenuItem)
        Me.mnuDateiToolStripMenuItem.DropDownItems.Insert(index + 2, Me.mnuPositionHinzufuegenToolStripMenuItem)
        Me.mnuDateiToolStripMenuItem.DropDownItems.Insert(index + 3, Me.mnuElementHinzufuegenToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' The shared items are moved back each time the Datei menu opens, because TSDDBNeu may have
    ''' taken them since the last opening.
    ''' </summary>
    Private Sub mnuDateiToolStripMenuItem_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuDateiToolStripMenuItem.DropDownOpening
        umhaengenMenu_mnuDateiToolStripMenuItem()
        enableDisableMnusDatei()
    End Sub

    ''' <summary>
    ''' Sets which Datei menu entries are usable for the element in the grid's current row.
    ''' </summary>
    Private Sub enableDisableMnusDatei()

        ' Both replace entries start disabled, so at most one of them ends up enabled: position or
        ' element, according to the row's type.
        mnuElementErsetzenToolStripMenuItem.Enabled = False
        mnuPositionErsetzenToolStripMenuItem.Enabled = False

        ' REM ## Nur Unterelement der Teilleistung abarbeiten! ####
        Dim tmpKoBKBNetDetail As cKoBKBNetDetail
        tmpKoBKBNetDetail = getKoBKBNetDetailByRowIdx(Me.C1FlexRootElementDetail.Row)


        If tmpKoBKBNetDetail.Kennung = "ELENR" Then
            ' wenn nicht schon Eingebunden:
            If tmpKoBKBNetDetail.ELEEingebunden = False Then
                If tmpKoBKBNetDetail.ELENRTyp <> "UEBERSCHRIFT" Then
                    If tmpKoBKBNetDetail.ELENRTyp = "POSITION" Then
                        mnuPositionErsetzenToolStripMenuItem.Enabled = True
                    Else
                        mnuElementErsetzenToolStripMenuItem.Enabled = True
                    End If

                    ' nur wenn nicht an unterster Ebene!
                    If Not mvarElementRoot Is Nothing AndAlso mvarElementRoot.ELENRTyp = "FEINELEMENT" Then
                        ' This method only ever disables the add-element entry, when the root is a
                        ' "FEINELEMENT"; nothing here enables it again.
                        mnuElementHinzufuegenToolStripMenuItem.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the grid context menu to match the current row's element and the column under the
    ''' cursor.
    ''' </summary>
    Private Sub enableDisableContextMenuFlex()

        popmnuElementErsetzenELEToolStripMenuItem.Enabled = False
        popmnuPositionErsetzenELEToolStripMenuItem.Enabled = False

        ' REM ## Nur Unterelement der Teilleistung abarbeiten! ####
        Dim tmpKoBKBNetDetail As cKoBKBNetDetail
        tmpKoBKBNetDetail = getKoBKBNetDetailByRowIdx(Me.C1FlexRootElementDetail.Row)


        ' Everything below, including the column-dependent entries, is only updated for an "ELENR"
        ' row; for other rows those entries keep their previous state.
        If Not tmpKoBKBNetDetail Is Nothing AndAlso tmpKoBKBNetDetail.Kennung = "ELENR" Then
            ' wenn nicht schon Eingebunden:
            If tmpKoBKBNetDetail.ELEEingebunden = False Then
                If tmpKoBKBNetDetail.ELENRTyp <> "UEBERSCHRIFT" Then
                    If tmpKoBKBNetDetail.ELENRTyp = "POSITION" Then
                        popmnuPositionErsetzenELEToolStripMenuItem.Enabled = True
                    Else
                        popmnuElementErsetzenELEToolStripMenuItem.Enabled = True
                    End If

                    ' nur wenn nicht an unterster Ebene!
                    If Not mvarElementRoot Is Nothing AndAlso mvarElementRoot.ELENRTyp = "FEINELEMENT" Then
                        popmnuElementEinfuegenELEToolStripMenuItem.Enabled = False
                    End If
                End If
            End If

            Dim s As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
            s = Me.C1FlexRootElementDetail

            '' Positionen aus Excel-Datei ausschließen!
            If s.Col = s.ColIndex("ELEPREIS") AndAlso Not s.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, s.Row, s.ColIndex("ELEPREIS")).Equals(sperrFarbeFlex) AndAlso Not tmpKoBKBNetDetail Is Nothing Then

                ' The price choice is shown only in the ELEPREIS column, when that cell lacks the
                ' locked colour sperrFarbeFlex, and only for a POSITION whose TextQuelle starts
                ' with "LB:".
                Dim tmpKoBKBNetDetail2 As cKoBKBNetDetail
                tmpKoBKBNetDetail2 = tmpKoBKBNetDetail

                Dim myBo As Boolean
                myBo = False


                If tmpKoBKBNetDetail2.Kennung = "ELENR" Then
                    If Not tmpKoBKBNetDetail2.ELENRTyp Is Nothing Then
                        If tmpKoBKBNetDetail2.ELENRTyp = "POSITION" Then
                            If tmpKoBKBNetDetail2.TextQuelle.StartsWith("LB:") Then
                                myBo = True
                            End If
                        End If
                    End If
                End If

                popmnuPreisWahlELEToolStripMenuItem.Visible = myBo
            Else
                popmnuPreisWahlELEToolStripMenuItem.Visible = False
            End If

            ' Choosing a dimension is enabled only in the DIMENSION column, when that cell does
            ' not have the locked background colour.
            If s.Col = s.ColIndex("DIMENSION") AndAlso Not s.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, s.Row, s.ColIndex("DIMENSION")).Equals(sperrFarbeFlex) Then
                popmnuDimensionWaehlenELEToolStripMenuItem.Enabled = True
            Else
                popmnuDimensionWaehlenELEToolStripMenuItem.Enabled = False
            End If

            ' Both catalogue pickers appear on any of the four number columns. The LB picker is
            ' enabled only on LBNR, and the DIN picker only on the three DIN columns.
            If s.Col = s.ColIndex("DIN18NR") Or s.Col = s.ColIndex("DIN06NR") Or s.Col = s.ColIndex("DINFREINR") Or s.Col = s.ColIndex("LBNR") Then
                popmnuLBAuswahlELEToolStripMenuItem.Visible = True
                popmnuDINAuswahlELEToolStripMenuItem.Visible = True
                If s.Col = s.ColIndex("LBNR") Then
                    popmnuLBAuswahlELEToolStripMenuItem.Enabled = True
                    popmnuDINAuswahlELEToolStripMenuItem.Enabled = False
                Else
                    popmnuLBAuswahlELEToolStripMenuItem.Enabled = False
                    popmnuDINAuswahlELEToolStripMenuItem.Enabled = True
                End If
            Else
                popmnuLBAuswahlELEToolStripMenuItem.Visible = False
                popmnuDINAuswahlELEToolStripMenuItem.Visible = False
            End If

            s = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Moves the three shared add items into this dropdown each time it opens.
    ''' </summary>
    Private Sub TSDDBNeu_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles TSDDBNeu.DropDownOpening
        umhaengenMenu_TSDDBNeu()
    End Sub

#End Region

End Class
