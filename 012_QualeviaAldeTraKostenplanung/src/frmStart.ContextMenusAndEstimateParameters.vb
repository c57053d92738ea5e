' Drives the context menus of the detail grid and the project tree, and the dialogs that pick a
' dimension or an estimate parameter and write it into the grid. The Opening handlers set each
' menu item's visibility and enabled state from the current grid column, the cell's back colour,
' the current estimate's NachLBoderDIN scheme and the first letter of the selected tree node's
' name. The click handlers then check the column key again, open a selection dialog and write the
' chosen value into the DIMENSION column of every visible, unlocked row in the selection, calling
' flexDetailAfterEdit for each row. All of them share KoProjektAktuell with its current estimate
' KoBKBNetAktuell and the grid C1FlexGridClassicDetail, and the parameter lookup only works once
' the parameter collection has been reloaded after the dialog closes.
Imports BauKostenModul.VBAScriptModul.modGlobal
Imports System.Collections.ObjectModel
Imports System.Linq
Imports C1.Win.C1FlexGrid.Classic
Imports BaumassnahmeNET

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Opens the editable parameter dialog modally, positioned on the given key, and returns the
    ''' parameter whose collection key the dialog reports. It returns Nothing when that key is not
    ''' in the current estimate's parameter collection.
    ''' </summary>
    Private Function schaetzparameterAuswahlMitEditieren(parKennwertToPositionTo As String) As cKoBKBNetKenngroessen
    Dim retKennwert As cKoBKBNetKenngroessen = Nothing
        Dim kenngrAuswahlArr As New frmBauparameter
        kenngrAuswahlArr.Text = Trt("Kostenkennwerte Auswahl")
        kenngrAuswahlArr.InKennwertToPositionTo = parKennwertToPositionTo
        kenngrAuswahlArr.ShowDialog(Me)

        ' The reload has to run before the lookup further down, so that a parameter created or
        ' edited in the dialog is already in KoBKBNetKenngroessenCol when it is fetched by key.
        If kenngrAuswahlArr.OutRetSomethingChanged = True Then
            'es gab eine Änderung
            'reload
            KoProjektAktuell.KoBKBNetAktuell.Fill_Kenngroessen()
            'update Flex's
            Dim colDetail As C1.Win.C1FlexGrid.Column = C1FlexGridClassicDetail.ColumnCollection("DIMENSION")
            ' After the reload the DIMENSION column's combo list is rebuilt, so the grid editor
            ' offers the current parameter set and not the one from before the dialog.
            colDetail.ComboList = getDimensionComboStr()
            RefreshFlex(True)
        End If

        ' When the dialog sets this flag, the element views' value columns are rearranged; this is
        ' independent of the general change flag above.
        If kenngrAuswahlArr.OutRetWertChanged_BRI_BGF_WF_HNF = True Then
            'aktualisiere Elementeviews wegen Kennwertspaltenanpassung
            richteEPPROKennwertSpalten()

        End If


        Dim selKennwertKey As String = kenngrAuswahlArr.OutRetKennwertIDCollectionKey

        ' Contains is checked before Item because Item throws on a key that is not in the
        ' collection.
        If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol.Contains(selKennwertKey) = True Then

            retKennwert = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol.Item(selKennwertKey)
        End If

        Return retKennwert
    End Function
    ''' <summary>
    ''' Read-only picker without editing: it offers only the parameters that hold a real value and
    ''' returns the one chosen, or Nothing when none is chosen or none exists.
    ''' </summary>
    Private Function schaetzparameterAuswahl() As cKoBKBNetKenngroessen

        Dim retKennwert As cKoBKBNetKenngroessen = Nothing
        ' MOD:OBJ345 21.10.11
        'Einfügen Kennwerte eigenes Fenster
        Dim kennwerteColl As Collection
        ' The collection is read directly from the current estimate, so KoProjektAktuell and its
        ' KoBKBNetAktuell must be set before this is called.
        kennwerteColl = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
        'eigene Kollektion mit tatsächlichen Kennwerten bilden
        Dim visibleKennwerteColl As New Collection
        visibleKennwerteColl.Clear()

        ' A parameter is offered only when ID > 0 and Menge <> 0. For example, ID 7 with Menge 120
        ' is added under key "I7", ID 9 with Menge 0 is skipped, and ID 0 is skipped whatever its
        ' amount. IDs must be unique, because Collection.Add throws on a duplicate key.
        For Each akKennwert As cKoBKBNetKenngroessen In kennwerteColl
            'MOD:OBJ345 21.10.11
            'wenn nicht Standard-Kennwert(ID <> 0), auch Mengen =0 nicht umfassen
            If akKennwert.ID > 0 Then
                If akKennwert.Menge <> 0 Then
                    visibleKennwerteColl.Add(akKennwert, ("I" & akKennwert.ID))
                End If
            End If
        Next
        ' The dialog is opened only when at least one parameter passed the filter; otherwise the
        ' user gets the hint below and Nothing is returned.
        If visibleKennwerteColl.Count > 0 Then
            Dim kennwertAuswahl As New frmAuswahl
            ' The dialog is used purely for selection, with editing, deleting and creating all
            ' switched off.
            kennwertAuswahl.bWithEdit = False
            kennwertAuswahl.bWithDelete = False
            kennwertAuswahl.bWithNeu = False
            kennwertAuswahl.typeOfObjects = GetType(cKoBKBNetKenngroessen)
            kennwertAuswahl.CollOfSingleDBObjects = visibleKennwerteColl
            kennwertAuswahl.ShowDialog()
            Dim selID As Integer = kennwertAuswahl.RetID

            ' A RetID of 0 or less means nothing was picked. The lookup builds its key the same
            ' way as the Add above ("I" & ID).
            If selID > 0 Then
                retKennwert = CType(visibleKennwerteColl("I" & selID), cKoBKBNetKenngroessen)
            End If
        Else
            ' The style 4096 + 64 combines the system-modal flag with the information icon.
            MsgBox(Trt("Bitte erfassen Sie die Kostenkennwerte unter Menüpunkt 'Bearbeiten -> Kostenkennwerte eingeben'."), 4096 + 64, Trt("Kostenkennwerte"))

        End If


        Return retKennwert
    End Function

    ''' <summary>
    ''' Deletes the whole current project after a confirmation, then refills the project tree with
    ''' the filter text from cmbProFilter.
    ''' </summary>
    Private Sub mnuProjektLoeschenAlleModule_Click(sender As Object, e As EventArgs) Handles mnuProjektLoeschenAlleModule.Click

        Dim intRc As Integer = 0

        ' The style 4096 + 48 + 3 gives a system-modal message with a warning icon and
        ' Yes/No/Cancel buttons; only Yes continues.
        intRc = MsgBox(Trt("Diese Funktion löscht das gesamte Projekt ") & vbCr &
                       Trt(" mit allen Daten aller Module!") & vbCr &
                       Trt("Projekt: ") &
                                          KoProjektAktuell.ProNr & Trt(" wirklich löschen?"),
                        4096 + 48 + 3,
                        Trt("PROJEKT LÖSCHEN"))

        If intRc = vbYes Then

            Dim rc As Boolean = Axbp_Projekt1.bProjekt_delete(KoProjektAktuell.ID)
            ' The tree is refilled only when the delete call reports success, so a failed delete
            ' leaves the tree as it was.
            If rc = True Then
                'projektauswahldialog bei  tvProjekte restoren
                Dim disProFilter As String = cmbProFilter.Text.Trim

                ' "*", "**" and any text starting with "---" are treated as no filter and become
                ' an empty string.
                If disProFilter = "*" Or disProFilter = "**" Or disProFilter.Trim.StartsWith("---") = True Then
                    disProFilter = ""
                End If

                If disProFilter <> "" Then
                    ' Only one trailing star is removed, so "Bau*" becomes "Bau" before
                    ' fill_tvProjekte gets it.
                    If disProFilter.EndsWith("*") = True Then
                        disProFilter = disProFilter.Substring(0, disProFilter.Length - 1)
                    End If
                End If
                fill_tvProjekte(disProFilter)
                ' After the refill the first node is selected when the tree has nodes but no
                ' selection, so the tree never stays without a selected node while nodes exist.
                If tvProjekte.Nodes.Count > 0 Then
                    If tvProjekte.SelectedNode Is Nothing Then
                        tvProjekte.SelectedNode = tvProjekte.Nodes.Item(0)
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Works only when the current column key is DIMENSION or DIMENSIONONLY, compared in upper
    ''' case. Even when it is invoked from DIMENSIONONLY, the chosen Dimension is written into the
    ''' DIMENSION column.
    ''' </summary>
    Private Sub popmnuDimensionEinfuegen_Click(sender As Object, e As EventArgs) Handles popmnuDimensionEinfuegen.Click
        With C1FlexGridClassicDetail

            Select Case .ColKey(.Col).ToUpper

                Case "DIMENSION", "DIMENSIONONLY"
                    Dim sel_structure_element As cKoDimensionen = dimensionAuswahlLocal(Trt("Dimension Auswahl"))

                    ' Cancelling the dimension dialog returns Nothing, and then no row is touched.
                    If Not sel_structure_element Is Nothing Then
                        'Rausfinden, wieviele Zeilen markiert sind
                        Dim LoopStart As Integer = .Row
                        Dim selIndexBis As Integer = .Row

                        If .Selection.IsValid = True Then
                            ' r1 and r2 follow the drag direction, so Min and Max put them in
                            ' order. A selection dragged from row 8 up to row 5 gives r1 = 8 and
                            ' r2 = 5, and the loop runs over rows 5 to 8. Without a valid
                            ' selection only the current row is changed.
                            LoopStart = Math.Min(.Selection.r1, .Selection.r2)
                            selIndexBis = Math.Max(.Selection.r1, .Selection.r2)
                        End If

                        Dim rowToWorkOn As Integer

                        For rowToWorkOn = LoopStart To selIndexBis
                            ' Hidden rows inside the range are skipped, so only the rows the user
                            ' can see are changed.
                            If .RowHidden(rowToWorkOn) = False Then
                                ' A DIMENSION cell painted in sperrFarbeFlex marks the row as
                                ' locked; such rows keep their value and get no after-edit call.
                                If Not (.Cell(CellPropertySettings.flexcpBackColor, rowToWorkOn, .ColIndex("DIMENSION"))).Equals(sperrFarbeFlex) Then
                                    .TextMatrix(rowToWorkOn, .ColIndex("DIMENSION")) = sel_structure_element.Dimension
                                    ' Writing TextMatrix does not run the grid's normal edit
                                    ' pipeline, so flexDetailAfterEdit is called directly for each
                                    ' changed row.
                                    flexDetailAfterEdit(rowToWorkOn, .ColIndex("DIMENSION"), False, False)

                                End If
                            End If
                        Next
                    End If
                Case Else
            End Select

        End With

    End Sub
    ''' <summary>
    ''' Sets up the detail grid's context menu for the cell under the cursor. For a read-only
    ''' estimate the menu is cancelled entirely and none of the item states below are touched.
    ''' </summary>
    Private Sub ContextMenuFlexDetail_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuFlexDetail.Opening
        'User Curser Position
        With C1FlexGridClassicDetail
            'ReadOnly feststellen
            If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell.IsReadOnly = True Then
                    e.Cancel = True
                    Exit Sub
                End If

            End If


            Dim AktuellesKoBKBNetID As cKoBKBNet = Nothing
            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    AktuellesKoBKBNetID = KoProjektAktuell.KoBKBNetAktuell

                End If
            End If

            ' The KG 700 item starts hidden on every opening. It is shown only for a DIN06 or
            ' DIN18 estimate, in the GPSCHAETZ column below the header row, on a detail with
            ' Kennung "DINNR" and Nr "700" whose GPSchaetzErrechnet is False.
            ContextMenuFlexDetail.Items.Item("popmnuKG700ProzentualZuKG300KG400").Visible = False

            If AktuellesKoBKBNetID Is Nothing = False Then
                If AktuellesKoBKBNetID.NachLBoderDIN = "DIN06" OrElse AktuellesKoBKBNetID.NachLBoderDIN = "DIN18" Then


                    If .Col = .ColIndex("GPSCHAETZ") And .Row > 0 Then
                        ' RowData holds the detail's key, and its string form is used to look the
                        ' detail up in KoBKBNetDetailCol.
                        Dim detailIdStr As String = .RowData(.Row).ToString
                        Dim RowDetail As cKoBKBNetDetail = AktuellesKoBKBNetID.KoBKBNetDetailCol.Item(detailIdStr)

                        If RowDetail Is Nothing = False Then
                            If RowDetail.Kennung = "DINNR" AndAlso
                                RowDetail.Nr = "700" AndAlso
                                RowDetail.GPSchaetzErrechnet = False Then
                                ContextMenuFlexDetail.Items.Item("popmnuKG700ProzentualZuKG300KG400").Visible = True
                            End If
                        End If
                    End If
                End If
            End If

            ' The price choice item is visible only in the EP column, on a cell not painted in
            ' sperrFarbeFlex, on a detail with Kennung "FRENR" and FRENRTyp "POSITION" that has at
            ' least one text source of exactly type cTextQuelleLB.
            If .Col = .ColIndex("EP") Then

                If .Cell(CellPropertySettings.flexcpBackColor,
                 .Row,
                 .ColIndex("EP")).Equals(sperrFarbeFlex) = False AndAlso AktuellesKoBKBNetID IsNot Nothing Then

                    Dim detailIdStr As String = .RowData(.Row).ToString
                    Dim RowDetail As cKoBKBNetDetail = AktuellesKoBKBNetID.KoBKBNetDetailCol.Item(detailIdStr)
                    If RowDetail Is Nothing = False Then
                        Dim flgShowKopierteEPs As Boolean = False
                        If RowDetail.Kennung = "FRENR" Then


                            ' FRENRTyp is checked for Nothing first, so the string comparison
                            ' below only runs on a set value.
                            If RowDetail.FRENRTyp IsNot Nothing Then

                                If RowDetail.FRENRTyp = "POSITION" Then

                                    'Textquellen durchlaufen:
                                    Dim collOfTXTQuellen As Collection = RowDetail.GetCollectionOfTextQuellen

                                    Dim ek_LB As cTextQuelleLB = Nothing
                                    For Each TXTQuelle In collOfTXTQuellen
                                        ' GetType.Equals matches only the exact type cTextQuelleLB
                                        ' and not a derived type. The loop stops at the first
                                        ' match, because only the presence of such a source
                                        ' matters.
                                        If TXTQuelle.GetType.Equals(GetType(cTextQuelleLB)) = True Then
                                            ek_LB = TXTQuelle
                                            Exit For
                                        End If
                                    Next
                                    If ek_LB Is Nothing = False Then
                                        flgShowKopierteEPs = True
                                    End If


                                End If
                            End If


                        End If
                        ContextMenuFlexDetail.Items.Item("popmnuPreisWahl").Visible = flgShowKopierteEPs

                    End If

                Else
                    ContextMenuFlexDetail.Items.Item("popmnuPreisWahl").Visible = False

                End If
            Else
                ContextMenuFlexDetail.Items.Item("popmnuPreisWahl").Visible = False
            End If

            'Hier bei Dimension
            'und bei Dimensionall
            'und bei Kennwert
            Dim gefundene_Col_ist_Dimension_bzw_DimensionOnly As Boolean = False

            If .Col = .ColIndex("DIMENSION") AndAlso
              Not (.Cell(CellPropertySettings.flexcpBackColor,
                                                                                                                   .Row,
                                                                                                                   .ColIndex("DIMENSION"))).Equals(sperrFarbeFlex) = True Then
                popmnuDimensionEinfuegen.Enabled = True
                popmnuSchaetzungsparameterEinfuegen.Enabled = True
                gefundene_Col_ist_Dimension_bzw_DimensionOnly = True
            Else
                popmnuDimensionEinfuegen.Enabled = False
                popmnuSchaetzungsparameterEinfuegen.Enabled = False
            End If
            If gefundene_Col_ist_Dimension_bzw_DimensionOnly = False Then
                If .Col = .ColIndex("DIMENSIONONLY") AndAlso
                Not (.Cell(CellPropertySettings.flexcpBackColor,
                                                                                                                     .Row,
                                                                                                                     .ColIndex("DIMENSIONONLY"))).Equals(sperrFarbeFlex) = True Then
                    gefundene_Col_ist_Dimension_bzw_DimensionOnly = True
                    popmnuDimensionEinfuegen.Enabled = True
                    popmnuSchaetzungsparameterEinfuegen.Enabled = False
                Else
                    popmnuDimensionEinfuegen.Enabled = False
                    popmnuSchaetzungsparameterEinfuegen.Enabled = False
                End If
            End If
            If gefundene_Col_ist_Dimension_bzw_DimensionOnly = False Then
                If .Col = .ColIndex("KENNWERTONLY") AndAlso
                      Not (.Cell(CellPropertySettings.flexcpBackColor,
                                                                                                                         .Row,
                                                                                                                         .ColIndex("KENNWERTONLY"))).Equals(sperrFarbeFlex) = True Then
                    popmnuDimensionEinfuegen.Enabled = False
                    popmnuSchaetzungsparameterEinfuegen.Enabled = True
                Else
                    popmnuDimensionEinfuegen.Enabled = False
                    popmnuSchaetzungsparameterEinfuegen.Enabled = False
                End If

            End If


            ' The LB and DIN selection items appear on the four number columns. LBNR enables only
            ' the LB item, and the three DIN number columns enable only the DIN item.
            If .Col = .ColIndex("DIN06NR") Or .Col = .ColIndex("DIN18NR") Or .Col = .ColIndex("DINFREINR") Or .Col = .ColIndex("LBNR") Then

                popmnuLBAuswahl.Visible = True
                popmnuDINAuswahl.Visible = True

                If .Col = .ColIndex("LBNR") Then
                    popmnuLBAuswahl.Enabled = True
                    popmnuDINAuswahl.Enabled = False
                Else
                    popmnuLBAuswahl.Enabled = False
                    popmnuDINAuswahl.Enabled = True
                End If

            Else
                popmnuLBAuswahl.Visible = False
                popmnuDINAuswahl.Visible = False

            End If

            ' Quantity calculation is offered only on the MENGE and MENGEKZ columns.
            If .Col = .ColIndex("MENGE") Or .Col = .ColIndex("MENGEKZ") Then

                popmnuMassenberechnung.Visible = True
            Else
                popmnuMassenberechnung.Visible = False


            End If

            If Not KoProjektAktuell Is Nothing AndAlso
                Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then

                ' The GEWO_276 subgroup insert is enabled only for estimates of that scheme.
                ' Without a current project or estimate, its state is left as the previous opening
                ' set it.
                If KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "GEWO_276" Then
                    popmnuAlleGEWO276UntergruppenEinfuegen.Enabled = True
                Else
                    popmnuAlleGEWO276UntergruppenEinfuegen.Enabled = False

                End If
            End If

            popmnuElementeEinfuegenSirados.Visible = True


        End With

    End Sub
    ''' <summary>
    ''' Works only when the current column key is DIMENSION or KENNWERTONLY. The current row's
    ''' KENNWERTONLY text positions the editable dialog, and the chosen parameter's
    ''' KoKenngroessenKuerzel is written into the DIMENSION column of the selected rows.
    ''' </summary>
    Private Sub popmnuSchaetzungsparameterEinfuegen_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzungsparameterEinfuegen.Click

        With C1FlexGridClassicDetail
            Select Case .ColKey(.Col).ToUpper

                Case "DIMENSION", "KENNWERTONLY"

                    ' The value is read from the current row only, even when several rows are
                    ' selected, so the dialog opens on that row's parameter.
                    Dim parKennwertToGoTo As String = .TextMatrix(.Row, .ColIndex("KENNWERTONLY"))

                    Dim sel_structure_element As cKoBKBNetKenngroessen = schaetzparameterAuswahlMitEditieren(parKennwertToGoTo)
                    If Not sel_structure_element Is Nothing Then
                        'Rausfinden, wieviele Zeilen markiert sind
                        Dim LoopStart As Integer = .Row
                        Dim selIndexBis As Integer = .Row

                        If .Selection.IsValid = True Then
                            LoopStart = Math.Min(.Selection.r1, .Selection.r2)
                            selIndexBis = Math.Max(.Selection.r1, .Selection.r2)
                        End If
                        Dim isMehrfachSelektion = .Selection.IsSingleCell

                        Dim rowToWorkOn As Integer

                        ' Uses the same row rules as the dimension insert: the range is put in
                        ' order, hidden rows and rows whose DIMENSION cell is painted in
                        ' sperrFarbeFlex are skipped, and each changed row goes through
                        ' flexDetailAfterEdit.
                        For rowToWorkOn = LoopStart To selIndexBis
                            If .RowHidden(rowToWorkOn) = False Then
                                If Not (.Cell(CellPropertySettings.flexcpBackColor, rowToWorkOn, .ColIndex("DIMENSION"))).Equals(sperrFarbeFlex) Then
                                    .TextMatrix(rowToWorkOn, .ColIndex("DIMENSION")) = sel_structure_element.KoKenngroessenKuerzel
                                    flexDetailAfterEdit(rowToWorkOn, .ColIndex("DIMENSION"), False, False)

                                End If
                            End If
                        Next
                    End If
                Case Else
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Acts only in the summary view. The selected node's name minus its first letter is passed as
    ''' the project id, so a node named "X42" yields "42".
    ''' </summary>
    Private Sub popmnuNeuKostenschaetzung_Click(sender As Object, e As EventArgs) Handles popmnuNeuKostenschaetzung.Click
        If bIsZusammenfassungView = True Then

            Dim selNodeProjektId As String = tvProjekte.SelectedNode.Name.Substring(1)

            neuKostenschaetzung(selNodeProjektId, "", "", False, False, True, True, False, False)

        End If
    End Sub
    ''' <summary>
    ''' Chooses the tree menu's items by the first letter of the selected node's name: "P", "X" or
    ''' "K". A node with any other first letter leaves those items as the previous opening set them,
    ''' apart from the last five lines. The handler expects a selected node, because SelectedNode is
    ''' used without a check.
    ''' </summary>
    Private Sub ContextMenuTVProjekte_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuTVProjekte.Opening

        ' On a "P" node every estimate item is hidden and only the comparison project creation is
        ' shown.
        If tvProjekte.SelectedNode.Name.Substring(0, 1) = "P" Then
            popmnuVergleichSchaetzungsauswahl.Visible = False
            ToolStripSeparator24.Visible = False
            popmnuLetzteSchaetzungKopieren.Visible = False
            popmnuSchaetzungKopieren.Visible = False
            ToolStripSeparator20.Visible = False
            popmnuNeuKostenschaetzung.Visible = False
            popmnuSchaetzungAKTIVSetzen.Visible = False
            '15.11.2023
            popmnuPhaseZuordnen.Visible = False
            ToolStripSeparator37.Visible = False
            popmnuVergleichsprojekteHinzufuegen.Visible = False
            popmnuVergleichsprojekteEntfernen.Visible = False

            ToolStripSeparator25.Visible = False
            popmnuSchaetzungKopierenAktive.Visible = False
            popmnuErstelleSchaetzungNachDIN27681.Visible = False
            popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = False
            popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = False
            popmnuErstelleKorrespondingSchaetzungNachLB.Visible = False
            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = False
            '16.01.2023
            ToolStripSeparator26.Visible = False
            popmnuSchaetzungLoeschen.Visible = False
            '16.01.2023
            '09.11.2023
            popmnuErstelleVergleichsprojekt.Visible = True
            '09.11.2023

        Else


            ' On an "X" node the copy, new estimate and comparison selection items are shown, and
            ' the estimate-level and comparison project items are hidden.
            If tvProjekte.SelectedNode.Name.Substring(0, 1) = "X" Then
                popmnuVergleichSchaetzungsauswahl.Visible = True
                ToolStripSeparator24.Visible = True
                popmnuLetzteSchaetzungKopieren.Visible = True
                popmnuSchaetzungKopieren.Visible = True
                ToolStripSeparator20.Visible = True
                popmnuNeuKostenschaetzung.Visible = True
                popmnuSchaetzungAKTIVSetzen.Visible = False
                '15.11.2023
                popmnuPhaseZuordnen.Visible = False
                ToolStripSeparator37.Visible = False
                popmnuVergleichsprojekteHinzufuegen.Visible = False
                popmnuVergleichsprojekteEntfernen.Visible = False

                ToolStripSeparator25.Visible = False
                popmnuSchaetzungKopierenAktive.Visible = False
                popmnuErstelleSchaetzungNachDIN27681.Visible = False
                popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = False
                popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = False
                popmnuErstelleKorrespondingSchaetzungNachLB.Visible = False
                popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = False
                '16.01.2023
                ToolStripSeparator26.Visible = False
                popmnuSchaetzungLoeschen.Visible = False
                '16.01.2023
                '09.11
                popmnuErstelleVergleichsprojekt.Visible = False
                '09.11

            End If
            ' On a "K" node the estimate-level items are shown. The AKTIV item's check mark and
            ' text follow the current estimate's AktiveSchaetzung, so a checked item offers to
            ' remove the mark.
            If tvProjekte.SelectedNode.Name.Substring(0, 1) = "K" Then
                popmnuVergleichSchaetzungsauswahl.Visible = False
                ToolStripSeparator24.Visible = False
                popmnuLetzteSchaetzungKopieren.Visible = False
                popmnuSchaetzungKopieren.Visible = False
                ToolStripSeparator20.Visible = False
                popmnuNeuKostenschaetzung.Visible = False
                popmnuSchaetzungAKTIVSetzen.Visible = True
                popmnuSchaetzungAKTIVSetzen.Text = Trt("Schätzung AKTIV setzen")
                If Not KoProjektAktuell Is Nothing Then
                    Dim BKBAktuell As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                    If Not BKBAktuell Is Nothing Then
                        popmnuSchaetzungAKTIVSetzen.Checked = BKBAktuell.AktiveSchaetzung

                        If popmnuSchaetzungAKTIVSetzen.Checked = True Then
                            popmnuSchaetzungAKTIVSetzen.Text = Trt("AKTIV-Kennung entfernen")
                        End If
                    End If

                End If
                '15.11.2023
                popmnuPhaseZuordnen.Visible = True
                ' Outside elements-only mode the comparison project items are shown. In
                ' elements-only mode they are shown but disabled when bIstEntwicklungNET returns
                ' True, and hidden otherwise.
                If GlobalIsElementeOnly = False Then
                    ToolStripSeparator37.Visible = True
                    popmnuVergleichsprojekteHinzufuegen.Visible = True
                    popmnuVergleichsprojekteEntfernen.Visible = True
                Else
                    If bIstEntwicklungNET() = True Then
                        ToolStripSeparator37.Visible = True
                        popmnuVergleichsprojekteHinzufuegen.Visible = True
                        popmnuVergleichsprojekteEntfernen.Visible = True
                        popmnuVergleichsprojekteHinzufuegen.Enabled = False
                        popmnuVergleichsprojekteEntfernen.Enabled = False
                    Else
                        ToolStripSeparator37.Visible = False
                        popmnuVergleichsprojekteHinzufuegen.Visible = False
                        popmnuVergleichsprojekteEntfernen.Visible = False
                    End If
                End If

                ToolStripSeparator25.Visible = True
                popmnuSchaetzungKopierenAktive.Visible = True
                If Not KoProjektAktuell Is Nothing AndAlso
                    Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    If GlobalIsElementeOnly = False Then
                        ' Creating an estimate after DIN 276-81 is offered only for the schemes
                        ' DIN93, DIN06 and DIN18.
                        If KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN93" Or
                            KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN06" Or
                             KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN18" Then
                            popmnuErstelleSchaetzungNachDIN27681.Visible = True
                        Else
                            popmnuErstelleSchaetzungNachDIN27681.Visible = False

                        End If
                        ' The translated caption gets the project's KGFrei_Name1 appended in
                        ' quotes and parentheses, for example a name KG-A gives the caption
                        ' followed by " ('KG-A')".
                        Dim actualText = Trt("Erstelle Schätzung nach freier KG von Projekt") + " ('" + KoProjektAktuell.KGFrei_Name1 + "')"
                        popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Text = actualText
                        '18.12.2023
                        If KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN <> "DIN18" And
                        KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN <> "DIN06" And
                            KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN <> "LB" And
                            KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN <> KoProjektAktuell.KGFrei_Name1 Then
                            popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachLB.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = True
                        Else
                            If KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN18" Then
                                popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = False
                                popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = False
                                popmnuErstelleKorrespondingSchaetzungNachLB.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = True
                            ElseIf KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN06" Then
                                popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = False
                                popmnuErstelleKorrespondingSchaetzungNachLB.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = True
                            ElseIf KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "LB" Then

                                popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachLB.Visible = False
                                popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = True

                            ElseIf KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = KoProjektAktuell.KGFrei_Name1 Then

                                popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachLB.Visible = True
                                popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = False


                            End If
                        End If
                        ' This runs after the scheme block and overrides it, so a project with a
                        ' blank KGFrei_Name1 never shows the free KG item.
                        If KoProjektAktuell.KGFrei_Name1.Trim = "" Then
                            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = False
                        End If
                    Else
                        ' In elements-only mode the creation items are either shown but disabled,
                        ' when bIstEntwicklungNET returns True, or all hidden.
                        If bIstEntwicklungNET() = True Then
                            popmnuErstelleSchaetzungNachDIN27681.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachLB.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = True
                            popmnuErstelleSchaetzungNachDIN27681.Enabled = False
                            popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = True
                            popmnuErstelleKorrespondingSchaetzungNachDIN27618.Enabled = False
                            popmnuErstelleKorrespondingSchaetzungNachDIN27606.Enabled = False
                            popmnuErstelleKorrespondingSchaetzungNachLB.Enabled = False
                            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Enabled = False

                        Else

                            popmnuErstelleSchaetzungNachDIN27681.Visible = False
                            popmnuErstelleKorrespondingSchaetzungNachDIN27606.Visible = False
                            popmnuErstelleKorrespondingSchaetzungNachLB.Visible = False
                            popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Visible = False
                            popmnuErstelleKorrespondingSchaetzungNachDIN27618.Visible = False
                        End If

                    End If

                End If
                ToolStripSeparator26.Visible = True
                popmnuSchaetzungLoeschen.Visible = True

                '09.11
                popmnuErstelleVergleichsprojekt.Visible = False
                '09.11

            End If
        End If

        ' These five "new after" items are set on every opening, whatever the node's first letter,
        ' and are visible only for "P" nodes.
        ToolStripSeparator_neuNach.Visible = tvProjekte.SelectedNode.Name.Substring(0, 1) = "P"
        popmnuNeuNachDIN276.Visible = tvProjekte.SelectedNode.Name.Substring(0, 1) = "P"
        popmnuNeuNachLB.Visible = tvProjekte.SelectedNode.Name.Substring(0, 1) = "P"
        popmnuNeuNachEigenerKG.Visible = tvProjekte.SelectedNode.Name.Substring(0, 1) = "P"
        popmnuNeuNachElement.Visible = tvProjekte.SelectedNode.Name.Substring(0, 1) = "P"
    End Sub
End Class
