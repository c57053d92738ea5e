' Commits a cell edit of the grid C1FlexGridClassicDetail to the matching cKoBKBNetDetail of the
' current net in KoProjektAktuell. The key of the edited column decides how the value is applied.
' Most branches keep Menge, EP, EPFaktor, EPZuschlag (EP × EPFaktor) and GPSchaetz consistent, and
' the net's GesGeschaetztFix switch together with the PRONR Kennung decides whether the total or
' the prices give way. Edits in the helper columns DIMENSIONONLY and KENNWERTONLY are forwarded to
' DIMENSION by calling the method again. After the fields are set, the detail is saved, NewCalc
' recalculates from the edited detail when a total-relevant value changed, and RefreshFlex redraws
' the grid; the BeforeEdit handler is detached around dialogs and grid writes and then
' re-attached.
Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.AldeTra.BPMassen.clsMassen
Imports Qualevia.AldeTra.BPMassen.clsMassenansatz
Imports Qualevia.AldeTra.BPMassen.cBPMassenTabMasHead
Imports Qualevia.AldeTra.BPMassen.cBPMassenTabMassen

Imports System.ComponentModel
Imports System.Text

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Windows.Forms
Imports System.Data.SqlTypes
Imports bp_Lagertab_Baudaten.TableDefinitions
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Spezielle Prozeduren für Flex präparieren, Cell-Refresh, Services der Flexe..."

    ''' <summary>
    ''' Applies the value of cell (parEditRow, parEditCol) to its detail according to the column
    ''' key. parComeFromMassenSave bypasses the MENGE dialog path and the EPFAKTOR update, and
    ''' parNoRefresh skips RefreshFlex at the end. Forwarded helper-column edits return early
    ''' because the nested call has already saved and refreshed. The other early exits (no detail
    ''' for the row, an unchanged MWSt, a failed save) also skip the tree recalculation and the
    ''' refresh.
    ''' </summary>
    Function flexDetailAfterEdit(parEditRow As Integer, parEditCol As Integer, parComeFromMassenSave As Boolean, parNoRefresh As Boolean) As Boolean

        Dim tmpDetailChanged As Boolean = False
        ' bTreeLevelAddendChanged decides whether NewCalc runs after the save. bWertChanged is
        ' passed to RefreshFlex. Branches set either flag independently, so both are collected
        ' across the whole Select.
        Dim bTreeLevelAddendChanged As Boolean = False
        Dim bWertChanged As Boolean = False

        Dim tmpNode As TreeNode
        Dim tmpBKBNetParent As cKoBKBNet = Nothing
        Dim tmpDetailActual As cKoBKBNetDetail = Nothing
        With C1FlexGridClassicDetail
            ' RowData of the row holds the key used to find the detail in KoBKBNetDetailCol of the
            ' current net. tmpBKBNetParent is that same current net and supplies WhatIsDimension,
            ' GesGeschaetztFix and the parameter lookups below.
            Dim tmpAuftragsNrDetail As String = .RowData(parEditRow)
            tmpBKBNetParent = KoProjektAktuell.KoBKBNetAktuell
            tmpDetailActual = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(tmpAuftragsNrDetail)

            'Massenparameter-Angabe
            Dim tmpKeyOfColumn As String = .ColKey(parEditCol)


            ' If the row key yields no detail, nothing is changed, saved or refreshed.
            If tmpDetailActual Is Nothing Then
                Exit Function
            End If

            ' bPSCHonly marks a "psch" dimension entered while bDimPSCHmit1Belegen is set, on a
            ' row whose Kennung is not ELENR. Further down it turns the row into Menge 1 priced at
            ' its current GPSchaetz.
            Dim bPSCHonly As Boolean = False
            Dim tmpStr As String

            ' Each case handles one column key. Every case that does not leave early then reaches
            ' Speichern, the optional tree recalculation and the refresh, so a new column needs a
            ' case here only if it must change fields of the detail.
            Select Case tmpKeyOfColumn
                Case "BEZEICHNUNG"
                    tmpDetailActual.Bezeichnung = .TextMatrix(parEditRow, parEditCol)
                Case "DIMENSION"
                    tmpStr = .TextMatrix(parEditRow, parEditCol)
                    ' WhatIsDimension classifies the typed text. The code treats -1, 0 and 3 as
                    ' plain dimensions (the translated "<WERTE LÖSCHEN>" marker included), 1 as a
                    ' parameter name whose Menge and unit come from GetMengeOfBauParameter and
                    ' GetDimOfBauParameter, and 2 as a percentage of the root node's GPBudget. Any
                    ' other return value matches no case, and only the Dimension assignment after
                    ' this Select runs.
                    Select Case tmpBKBNetParent.WhatIsDimension(tmpStr)
                        Case -1, 0, 3
                            ' The marker clears values instead of setting a dimension. If a Massen
                            ' calculation exists (MengeKZ), the user must first confirm deleting
                            ' it. Without one, the values are cleared directly in the Else branch.
                            If tmpStr = Trt("<WERTE LÖSCHEN>") Then
                                If tmpDetailActual.MengeKZ Then 'gibt es eine Massenberechnung => löschen möglich
                                    ' The BeforeEdit handler is detached before the modal dialog
                                    ' and the grid writes, and re-attached once after either
                                    ' answer. This keeps C1FlexGridClassicDetail_BeforeEdit from
                                    ' running for the writes in between.
                                    RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                                    If MsgBox(Trt("Soll der hinterlegte Massenansatz gelöscht werden?") & " " & Trt("Fortfahren und Massen löschen?"), MsgBoxStyle.Question + MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, Trt("Massen löschen")) = MsgBoxResult.Yes Then
                                        MassenLoeschen(tmpDetailActual)
                                        ' EP-factor entries are removed only when EPFaktorKZ is
                                        ' set. EP and EPZuschlag are kept on ELENR rows, while
                                        ' EPFaktor goes back to 1 and Menge to 0 on every row.
                                        If tmpDetailActual.EPFaktorKZ Then
                                            EPFaktorMassenLoeschen((tmpDetailActual))
                                        End If
                                        If tmpDetailActual.Kennung <> "ELENR" Then
                                            tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = 0
                                        End If
                                        tmpDetailActual.EPFaktor = 1
                                        tmpDetailActual.Menge = 0
                                        bTreeLevelAddendChanged = True
                                        ' With GesGeschaetztFix set, PRONR rows keep their
                                        ' GPSchaetz and all other rows get 0. Without it, every
                                        ' row gets 0. In both cases bTreeLevelAddendChanged
                                        ' triggers NewCalc after the save.
                                        If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                                            If tmpDetailActual.Kennung <> "PRONR" Then
                                                tmpDetailActual.GPSchaetz = 0
                                                bWertChanged = True
                                            End If
                                        Else
                                            tmpDetailActual.GPSchaetz = 0
                                            bWertChanged = True
                                        End If
                                    Else
                                        ' Answering No puts the stored Dimension back into the
                                        ' cell and into tmpStr. The helper columns and the final
                                        ' Dimension assignment then write back the old dimension
                                        ' instead of the marker.
                                        .TextMatrix(parEditRow, parEditCol) = tmpDetailActual.Dimension
                                        tmpStr = tmpDetailActual.Dimension
                                    End If
                                    AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                                Else
                                    ' Without Massen the marker clears the same values as the
                                    ' confirmed path above, with the same GesGeschaetztFix and
                                    ' PRONR rule for GPSchaetz, and no question is asked.
                                    If tmpDetailActual.Kennung <> "ELENR" Then
                                        tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = 0

                                    End If
                                    tmpDetailActual.Menge = 0
                                    tmpDetailActual.EPFaktor = 1
                                    bTreeLevelAddendChanged = True
                                    If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                                        If tmpDetailActual.Kennung <> "PRONR" Then
                                            tmpDetailActual.GPSchaetz = 0
                                            bWertChanged = True
                                        End If
                                    Else
                                        tmpDetailActual.GPSchaetz = 0
                                        bWertChanged = True
                                    End If
                                End If
                            Else
                                ' The comparison ignores case, so "PSCH", "Psch" and "psch" all
                                ' qualify.
                                If bDimPSCHmit1Belegen Then
                                    If tmpStr.ToUpper = "psch".ToUpper Then
                                        If tmpDetailActual.Kennung <> "ELENR" Then
                                            bPSCHonly = True
                                        End If
                                    End If
                                End If
                            End If

                            ' DIMENSIONONLY and KENNWERTONLY mirror DIMENSION. A plain dimension
                            ' is copied to DIMENSIONONLY and KENNWERTONLY is emptied, while the
                            ' marker or a psch entry leaves both empty.
                            If tmpStr = Trt("<WERTE LÖSCHEN>") Or bPSCHonly Then
                                .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = ""
                                .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = ""
                            Else
                                .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpStr
                                .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = ""
                            End If
                            ' Colours are recomputed for this single row after the helper columns
                            ' are written.
                            setCellColors(parEditRow, parEditRow, False, False)
                            'DIMENSION:
                            If bPSCHonly Then
                                ' Worked example: GPSchaetz 5000 with "psch" gives Menge 1, EP
                                ' 5000, EPZuschlag 5000 and EPFaktor 1, so Menge times EP
                                ' reproduces the existing total.
                                tmpDetailActual.Menge = 1
                                tmpDetailActual.EP = tmpDetailActual.GPSchaetz
                                tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                tmpDetailActual.EPFaktor = 1
                                tmpDetailActual.WertChanged = True
                            End If
                            ' The marker is stored as an empty Dimension; any other text is
                            ' trimmed.
                            tmpDetailActual.Dimension = If(tmpStr = Trt("<WERTE LÖSCHEN>"), "", tmpStr.Trim)
                        Case 1
                            ' A parameter name replaces Menge with the parameter's value, which
                            ' would conflict with an existing Massen calculation. Confirming
                            ' deletes the Massen, plus the EP-factor entries when EPFaktorKZ is
                            ' set, before the new Menge is taken.
                            If tmpDetailActual.MengeKZ Then  'Massenberechnung gibt es => warnmessage und löschen ist möglich!
                                RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                                If MsgBox(Trt("Wenn Sie einen Schätzungsparameter in diese Position als Dimension eintragen, so muss die hinterlegte Massenberechnung für diese Zeile gelöscht werden!") & Trt(" Fortfahren und Massen löschen?"), MsgBoxStyle.Question + MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, Trt("Massen löschen")) = MsgBoxResult.Yes Then 'Massenberechnung gibt es => löschen möglich
                                    MassenLoeschen(tmpDetailActual)
                                    If tmpDetailActual.EPFaktorKZ Then
                                        EPFaktorMassenLoeschen(tmpDetailActual)
                                    End If
                                    ' GetMengeOfBauParameter supplies the Menge that belongs to
                                    ' the parameter name held in tmpStr.
                                    tmpDetailActual.Menge = tmpBKBNetParent.GetMengeOfBauParameter(tmpStr)
                                    bTreeLevelAddendChanged = True
                                    ' Under GesGeschaetztFix a non-PRONR row lets GPSchaetz follow
                                    ' Menge. For example, a parameter Menge of 250 with EPZuschlag
                                    ' 40 on a position gives GPSchaetz 10000. A PRONR row keeps
                                    ' GPSchaetz and derives the prices instead.
                                    If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                                        If tmpDetailActual.Kennung <> "PRONR" Then
                                            If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                            Else
                                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                            End If
                                            bWertChanged = True
                                        Else
                                            ' This PRONR path divides by Menge, so a parameter
                                            ' Menge of 0 leaves the prices untouched. Example:
                                            ' GPSchaetz 10000, Menge 250 and EPFaktor 1.25 give
                                            ' EPZuschlag 40 and EP 32.
                                            If tmpDetailActual.Menge <> 0 Then
                                                If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                                    If tmpDetailActual.EPFaktor <> 0 Then
                                                        tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                        tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                                    End If
                                                Else
                                                    tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Without GesGeschaetztFix, a row that has a GPSchaetz but
                                        ' no price takes its price from GPSchaetz divided by
                                        ' Menge; otherwise GPSchaetz is recomputed from Menge and
                                        ' the price. An EPFaktor of 0 resets EPZuschlag, EP and
                                        ' EPFaktor to 0, 0 and 1 instead of dividing.
                                        If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                            If tmpDetailActual.EPZuschlag = 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                                If tmpDetailActual.Menge <> 0 Then
                                                    tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                End If
                                                If tmpDetailActual.EPFaktor <> 0 Then
                                                    tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                                Else
                                                    tmpDetailActual.EPZuschlag = 0 : tmpDetailActual.EP = 0 : tmpDetailActual.EPFaktor = 1
                                                End If
                                            Else
                                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                                bWertChanged = True
                                            End If
                                        Else
                                            ' Rows that are neither root element nor position only
                                            ' use EP. EPFaktor is forced to 1 so that EPZuschlag
                                            ' equals EP.
                                            If tmpDetailActual.EP = 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                                If tmpDetailActual.Menge <> 0 Then
                                                    tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                    tmpDetailActual.EPFaktor = 1
                                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                                End If
                                            Else
                                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                                bWertChanged = True
                                            End If

                                        End If
                                    End If
                                    ' The parameter name goes to KENNWERTONLY and its unit, taken
                                    ' from GetDimOfBauParameter, goes to DIMENSIONONLY.
                                    .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = tmpStr
                                    .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpDetailActual.KoBKBNetParent.GetDimOfBauParameter(tmpStr)
                                Else
                                    ' Answering No puts the stored Dimension (empty when Nothing)
                                    ' back into the cell. It is then split into the helper columns
                                    ' according to its own classification, so the row shows its
                                    ' previous state.
                                    tmpStr = If(tmpDetailActual.Dimension Is Nothing, "", tmpDetailActual.Dimension).ToString
                                    .TextMatrix(parEditRow, parEditCol) = tmpStr
                                    If tmpDetailActual.KoBKBNetParent.WhatIsDimension(tmpStr) <> 1 Then
                                        .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = ""
                                        .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpStr
                                    Else
                                        .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = tmpStr
                                        .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpDetailActual.KoBKBNetParent.GetDimOfBauParameter(tmpStr)
                                    End If
                                End If
                                AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                            Else
                                ' Without Massen the parameter is applied at once, using the same
                                ' price and total rules as the confirmed path above.
                                tmpDetailActual.Menge = tmpBKBNetParent.GetMengeOfBauParameter(tmpStr)
                                bTreeLevelAddendChanged = True

                                If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                                    If tmpDetailActual.Kennung <> "PRONR" Then
                                        If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                            tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                        Else
                                            tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                        End If
                                        bWertChanged = True
                                    Else
                                        ' Worked PRONR example under GesGeschaetztFix: GPSchaetz
                                        ' 9000 and a parameter Menge of 300 on a position with
                                        ' EPFaktor 1.5 give EPZuschlag 30 and EP 20.
                                        If tmpDetailActual.Menge <> 0 Then

                                            If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                                If tmpDetailActual.EPFaktor <> 0 Then
                                                    tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                    tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                                End If
                                            Else
                                                tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Example without GesGeschaetztFix: EP 0, GPSchaetz 4800 and a
                                    ' parameter Menge of 120 give EP 40. If EP is already 40, the
                                    ' same Menge recomputes GPSchaetz as 4800 instead.
                                    If tmpDetailActual.EP = 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                        If tmpDetailActual.Menge <> 0 Then
                                            tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                            tmpDetailActual.EPFaktor = 1
                                            tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                        End If
                                    Else
                                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                        bWertChanged = True
                                    End If
                                End If
                                .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = tmpStr
                                .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpDetailActual.KoBKBNetParent.GetDimOfBauParameter(tmpStr)
                            End If

                            setCellColors(parEditRow, parEditRow, False, False)
                        Case 2
                            'DIMENSION Budget
                            tmpNode = tmpBKBNetParent.TvDetailTree.Nodes(0)
                            Dim tmpRootNodeTreeList As cKoBKBNetDetail = tmpNode.Tag
                            ' PRONR and ELENR rows refuse a percentage dimension, and the cell and
                            ' tmpStr are reset to the stored Dimension.
                            If tmpDetailActual.Kennung = "PRONR" Or tmpDetailActual.Kennung = "ELENR" Then
                                .TextMatrix(parEditRow, parEditCol) = tmpDetailActual.Dimension
                                tmpStr = tmpDetailActual.Dimension
                            Else
                                tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = 0
                                tmpDetailActual.EPFaktor = 1
                                ' Menge is read as a percentage and must lie between 0 and 100;
                                ' anything outside becomes 0. Example: root GPBudget 200000 and
                                ' Menge 5 give GPSchaetz 10000. EP and EPZuschlag are set to 0 and
                                ' EPFaktor to 1, so no price recomputes that total.
                                If tmpDetailActual.Menge < 0 Or tmpDetailActual.Menge > 100 Then
                                    tmpDetailActual.Menge = 0
                                End If
                                bTreeLevelAddendChanged = True
                                tmpDetailActual.GPSchaetz = (tmpRootNodeTreeList.GPBudget / 100) * tmpDetailActual.Menge
                                bWertChanged = True
                            End If

                            .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpStr
                            .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = ""
                            setCellColors(parEditRow, parEditRow, False, False)
                    End Select
                    ' Runs for every return code of WhatIsDimension, so the typed text is stored
                    ' even when no case matched.
                    tmpDetailActual.Dimension = If(tmpStr = Trt("<WERTE LÖSCHEN>"), "", tmpStr.Trim)

                Case "DIMENSIONONLY"
                    ' Edits in DIMENSIONONLY are forwarded. A value that is not a parameter name
                    ' is copied into DIMENSION and handled by a nested call for that column, which
                    ' saves and refreshes. A parameter name typed here is replaced with the grid's
                    ' Tag text.
                    RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    Dim tmpDimValue As String = .TextMatrix(parEditRow, parEditCol)
                    If tmpDetailActual.KoBKBNetParent.WhatIsDimension(tmpDimValue) <> 1 Then
                        .TextMatrix(parEditRow, .ColIndex("DIMENSION")) = tmpDimValue
                        flexDetailAfterEdit(parEditRow, .ColIndex("DIMENSION"), False, False)
                        ' The nested call may have re-attached the BeforeEdit handler. Detaching
                        ' it again before the AddHandler below keeps a single subscription,
                        ' because removing a handler that is not attached has no effect.
                        RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    Else
                        .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = C1FlexGridClassicDetail.Tag.ToString
                    End If
                    AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    ' Leaving here skips the save and refresh at the end, which the nested call
                    ' has already done for the forwarded value.
                    Exit Function
                Case "KENNWERTONLY"
                    ' KENNWERTONLY accepts codes -1, 1 and 3 and forwards them to DIMENSION in the
                    ' same way as the branch above. Codes 0 and 2, a plain unit or a percentage,
                    ' are replaced with the grid's Tag text.
                    RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    Dim tmpDimValue As String = .TextMatrix(parEditRow, parEditCol)
                    Select Case tmpDetailActual.KoBKBNetParent.WhatIsDimension(tmpDimValue)
                        Case -1, 1, 3
                            'non-DIMENSION:
                            .TextMatrix(parEditRow, .ColIndex("DIMENSION")) = tmpDimValue
                            flexDetailAfterEdit(parEditRow, .ColIndex("DIMENSION"), False, False)
                            RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                        Case Else
                            .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = C1FlexGridClassicDetail.Tag.ToString
                    End Select
                    AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    Exit Function

                Case "MENGE"
                    ' The dialog path runs only when a Massen calculation exists and the call does
                    ' not come from saving Massen. Otherwise the grid value is taken directly in
                    ' the Else branch.
                    If tmpDetailActual.MengeKZ And Not parComeFromMassenSave Then 'gibt es eine Massenberechnung => löschen möglich
                        Dim tmpIDTxt As String = tmpDetailActual.FullDatabaseName
                        Dim tmpIDKoID As Integer = tmpDetailActual.KoID
                        Dim tmpIDKennung As String = "KSDETAIL"
                        Dim tmpIDID As Integer = tmpDetailActual.ID
                        ' GetMassen is queried with the detail's database name, its KoID, the
                        ' fixed Kennung "KSDETAIL" and its ID as text. Only the first result is
                        ' used, and the MasSumme of its header becomes the reference total
                        ' tmpMengeOrig. Without results, tmpMengeOrig stays the current Menge.
                        Dim tmpAlleOutMassen As List(Of clsMassenansatz) = GetMassen(tmpIDTxt, tmpIDKoID, tmpIDKennung, tmpIDID.ToString)
                        Dim tmpMassen As clsMassenansatz = Nothing
                        Dim tmpBPMassenTabMasHead As cBaseTabMasHead = Nothing

                        If tmpAlleOutMassen.Count > 0 Then
                            tmpMassen = tmpAlleOutMassen(0)
                            tmpBPMassenTabMasHead = tmpMassen.BPMassenTabMasHead
                        End If

                        Dim tmpMengeOrig As Double = tmpDetailActual.Menge
                        If Not tmpBPMassenTabMasHead Is Nothing Then
                            tmpMengeOrig = tmpBPMassenTabMasHead.MasSumme
                        End If

                        ' The dialog appears when the entry differs from Menge, or when Menge
                        ' already differs from MasSumme. Example: Menge 98.5, MasSumme 98.5 and an
                        ' entry of 98.5 skip everything, WertChanged included, while an entry of
                        ' 100 opens the dialog.
                        If tmpDetailActual.Menge <> .ValueMatrix(parEditRow, parEditCol) OrElse tmpDetailActual.Menge <> tmpMengeOrig Then
                            RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit

                            Dim tmpErgebnisKZ As Integer = 1
                            ' Menge_BeibehaltenOrLoeschenOrAufschlagEinfuegen receives the row's
                            ' Nr and Bezeichnung after a line feed and returns the choice. Any
                            ' value other than 2 or 3 leaves the Massen untouched, but the rounded
                            ' Menge is still stored.
                            tmpErgebnisKZ = Menge_BeibehaltenOrLoeschenOrAufschlagEinfuegen(vbLf & tmpDetailActual.Nr & " " & tmpDetailActual.Bezeichnung)
                            Dim tmpMengeGerundet As Double
                            Dim tmpMengeNew As Double = .ValueMatrix(parEditRow, parEditCol)
                            ' The entry is rounded to three decimals with midpoints away from
                            ' zero, so 12.3456 becomes 12.346. This rounded value is what both
                            ' Menge and the Massen header receive.
                            tmpMengeGerundet = Math.Round(CDbl(tmpMengeNew.ToString), 3, MidpointRounding.AwayFromZero)
                            Select Case tmpErgebnisKZ
                                Case 1 'Eingegebene Massen beibehalten
                                Case 2 'Alle Massen löschen und als Menge (Gesamt) eintragen
                                    MassenLoeschen(tmpDetailActual)
                                Case 3 'Als Aufschlag eintragen
                                    ' Choice 3 with existing Massen sets the header total to the
                                    ' rounded entry and appends one line for the difference. The
                                    ' line is numbered after the existing lines (count + 1) and
                                    ' addressed by GetNextAdrNr, and both header and line are
                                    ' saved immediately. Without Massen this choice only changes
                                    ' Menge.
                                    If tmpAlleOutMassen.Count > 0 Then

                                        tmpBPMassenTabMasHead = tmpMassen.BPMassenTabMasHead
                                        tmpBPMassenTabMasHead.MasSumme = tmpMengeGerundet
                                        tmpBPMassenTabMasHead.Speichern()
                                        Dim tmpBPMassenTabMassen As New cBaseTabMassen
                                        tmpBPMassenTabMassen.FullDatabaseName = tmpDetailActual.FullDatabaseName
                                        ' IdVon and KennVon link the new line to the detail with
                                        ' the same ID and "KSDETAIL" Kennung used in the GetMassen
                                        ' query. Aktualisierung receives the current time.
                                        tmpBPMassenTabMassen.Aktualisierung = Date.Now
                                        tmpBPMassenTabMassen.IdVon = tmpDetailActual.ID
                                        tmpBPMassenTabMassen.KennVon = "KSDETAIL"
                                        tmpBPMassenTabMassen.MasAdr = GetNextAdrNr(tmpDetailActual.FullDatabaseName)
                                        tmpBPMassenTabMassen.MasZl = tmpMassen.CollOfBPMassenTabMassen.Count + 1
                                        ' The difference is taken against the stored take-off
                                        ' total: a total of 98.5 and an entry of 100 give
                                        ' ZlSum 1.5.
                                        tmpBPMassenTabMassen.ZlSum = tmpMengeGerundet - tmpMengeOrig
                                        ' RechenText holds the translated label and, on the next
                                        ' line, the subtraction as text, such as "100 - 98.5".
                                        ' Both numbers are formatted with the current culture.
                                        tmpStr = Trt("""Aufschlag/Rundung""")
                                        tmpStr = tmpStr & vbLf & tmpMengeGerundet.ToString & " - " & tmpMengeOrig.ToString
                                        tmpBPMassenTabMassen.RechenText = tmpStr
                                        tmpBPMassenTabMassen.ZlFaktor = 1
                                        tmpBPMassenTabMassen.Speichern()

                                    End If
                            End Select
                            ' From here on the same pricing rules apply to all three choices.
                            tmpDetailActual.Menge = tmpMengeGerundet
                            Dim tmpDetailTreeList As cKoBKBNetDetail
                            ' Percentage rows recompute GPSchaetz from the root GPBudget and set
                            ' EP to 0. As a result, the EP checks below leave that total alone.
                            If tmpDetailActual.KoBKBNetParent.WhatIsDimension(tmpDetailActual.Dimension) = 2 Then
                                tmpNode = tmpDetailActual.KoBKBNetParent.TvDetailTree.Nodes(0)
                                tmpDetailTreeList = tmpNode.Tag
                                tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = 0
                                tmpDetailActual.EPFaktor = 1
                                bTreeLevelAddendChanged = True
                                tmpDetailActual.GPSchaetz = (tmpDetailTreeList.GPBudget / 100) * tmpDetailActual.Menge
                                bWertChanged = True
                            End If

                            ' Under GesGeschaetztFix a non-PRONR row with a price recomputes
                            ' GPSchaetz. A PRONR row keeps GPSchaetz and, when Menge is not 0,
                            ' derives EPZuschlag and EP from it. Example for a position: GPSchaetz
                            ' 6000, Menge 150 and EPFaktor 2 give EPZuschlag 40 and EP 20.
                            If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                                If tmpDetailActual.Kennung <> "PRONR" Then
                                    If tmpDetailActual.EP <> 0 Then
                                        bTreeLevelAddendChanged = True
                                        If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                            tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                        Else
                                            tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                        End If
                                        bWertChanged = True
                                    End If
                                Else
                                    If tmpDetailActual.Menge <> 0 Then
                                        If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                            If tmpDetailActual.EPFaktor <> 0 Then
                                                tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                                tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                            End If
                                        Else
                                            tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                            tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                        End If
                                    End If
                                End If
                            Else
                                ' Without GesGeschaetztFix a row with EP 0 keeps its GPSchaetz.
                                ' Otherwise GPSchaetz is Menge × EPZuschlag for root elements and
                                ' positions, and Menge × EP for other rows; for example, Menge 12
                                ' and EP 25 on a plain row give 300.
                                If tmpDetailActual.EP <> 0 Then
                                    bTreeLevelAddendChanged = True
                                    If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                    Else
                                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                    End If
                                    bWertChanged = True
                                End If
                            End If
                            ' On this path WertChanged is set only when the dialog condition was
                            ' met. The text-source update after this branch depends on that flag.
                            tmpDetailActual.WertChanged = True
                            AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                        End If

                    Else
                        ' Direct path: the grid value is rounded to three decimals away from zero
                        ' and priced with the same rules as the dialog path. In its PRONR branch,
                        ' rows that are neither root element nor position also get EPFaktor 1.
                        tmpDetailActual.Menge = Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol).ToString), 3, MidpointRounding.AwayFromZero)
                        Dim tmpDetailTreeList As cKoBKBNetDetail
                        If tmpDetailActual.KoBKBNetParent.WhatIsDimension(tmpDetailActual.Dimension) = 2 Then
                            tmpNode = tmpDetailActual.KoBKBNetParent.TvDetailTree.Nodes(0)
                            tmpDetailTreeList = tmpNode.Tag
                            tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = 0
                            tmpDetailActual.EPFaktor = 1
                            bTreeLevelAddendChanged = True
                            tmpDetailActual.GPSchaetz = (tmpDetailTreeList.GPBudget / 100) * tmpDetailActual.Menge
                            bWertChanged = True
                        End If

                        If tmpBKBNetParent.GesGeschaetztFix Then  'Wenn nicht gefixt, dann nur bTreeLevelAddendChanged aber hier nicht den GPSchaetz löschen
                            If tmpDetailActual.Kennung <> "PRONR" Then
                                If tmpDetailActual.EP <> 0 Then
                                    bTreeLevelAddendChanged = True
                                    If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                    Else
                                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                    End If
                                    bWertChanged = True
                                End If
                            Else
                                If tmpDetailActual.Menge <> 0 Then
                                    If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                        If tmpDetailActual.EPFaktor <> 0 Then
                                            tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                            tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                        End If
                                    Else
                                        tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                        tmpDetailActual.EPFaktor = 1
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    End If
                                End If
                            End If
                        Else
                            If tmpDetailActual.EP <> 0 Then
                                bTreeLevelAddendChanged = True
                                If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                    tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                Else
                                    tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                End If
                                bWertChanged = True
                            End If
                        End If
                        tmpDetailActual.WertChanged = True
                    End If


                    'Massenansatz hier beim Verlassen der Menge!
                    If tmpDetailActual.WertChanged AndAlso Not tmpDetailActual.TextQuelle Is Nothing _
                        AndAlso tmpDetailActual.TextQuelle.ToUpper = "DBD-BIMELE" AndAlso _
                        tmpDetailActual.DetailIsROOTELEMENT Then

                        ' For a changed root element whose TextQuelle is DBD-BIMELE in any letter
                        ' case, the new Menge is written into the first cTextQuelleSTLBBau source
                        ' found. The source collection is then serialised back into
                        ' TextQuelleHistory.
                        Dim TQVarError As String = ""
                        Dim tmpAllTextQuellen As Collection = tmpDetailActual.GetCollectionOfTextQuellen
                        For Each tmpTQObj As Object In tmpAllTextQuellen
                            ' The type is matched by its simple name, so an object of a type
                            ' derived from cTextQuelleSTLBBau does not match.
                            If tmpTQObj.GetType.Name = GetType(cTextQuelleSTLBBau).Name Then
                                Dim tmpTQObjS As cTextQuelleSTLBBau = tmpTQObj
                                ' STLBDBDKosEleVariablen must split into exactly four parts at
                                ' "="; otherwise the loop stops with no change and TQVarError
                                ' stays empty. Only the fourth part is replaced, so "a=b=c=1.0"
                                ' becomes "a=b=c=12.5" for Menge 12.5.
                                Dim sVar() As String = tmpTQObjS.STLBDBDKosEleVariablen.Split("=")
                                If sVar.Length <> 4 Then
                                    Exit For
                                End If
                                ' Menge is formatted with a comma decimal separator. Dots are removed
                                ' first and then the comma becomes a point, so "12,5" becomes
                                ' "12.5".
                                Dim tmpMengeStr As String = tmpDetailActual.Menge.ToString(System.Globalization.CultureInfo.GetCultureInfo("de-DE"))
                                tmpMengeStr = tmpMengeStr.Replace(".", "")
                                tmpMengeStr = tmpMengeStr.Replace(",", ".")
                                ' TQVarError also serves as the marker that a source was
                                ' rewritten. Only a non-empty value causes TextQuelleHistory to be
                                ' rebuilt.
                                TQVarError = sVar(0) & "=" & sVar(1) & "=" & sVar(2) & "=" & tmpMengeStr
                                tmpTQObjS.STLBDBDKosEleVariablen = TQVarError
                                Exit For
                            End If
                        Next
                        If Not TQVarError = "" Then
                            ' The history is rebuilt from the whole collection, including the
                            ' source whose variable string was just changed.
                            tmpDetailActual.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(tmpAllTextQuellen)
                        End If
                    End If

                Case "EPFAKTOR"
                    'Wenn DETAILIS1POSITIONorROOT dann freigegeben, sonst readonly.
                    'Preis Ändern

                    If Not tmpDetailActual.DetailIsROOTELEMENT AndAlso Not tmpDetailActual.DetailIsPOSITION Then
                        ' Rows that are neither root element nor position do not carry a factor,
                        ' so the three factor cells are cleared. If EP and EPZuschlag differ,
                        ' EPFaktor returns to 1, EPFaktorKZ to False and EPZuschlag to EP, and the
                        ' tree is flagged for recalculation.
                        .TextMatrix(parEditRow, parEditCol) = Nothing
                        .TextMatrix(parEditRow, .ColIndex("EPFAKTORKZ")) = Nothing
                        .TextMatrix(parEditRow, .ColIndex("EPZUSCHLAG")) = Nothing
                        If tmpDetailActual.EP <> tmpDetailActual.EPZuschlag Then
                            tmpDetailActual.EPFaktor = 1
                            tmpDetailActual.EPFaktorKZ = False
                            tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                            bTreeLevelAddendChanged = True
                        End If
                    ElseIf tmpDetailActual.EPFaktor <> .ValueMatrix(parEditRow, parEditCol) And Not parComeFromMassenSave Then

                        ' Runs only when the entered factor differs from the stored one and the
                        ' call does not come from a Massen save. Existing EP-factor entries are
                        ' deleted only on Yes, but the new factor is applied either way.
                        RemoveHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                        If tmpDetailActual.EPFaktorKZ Then
                            If MsgBox(Trt("Soll der hinterlegte EP-Faktorenansatz gelöscht werden?") & " " & Trt("Fortfahren und Ansätze löschen?"), MsgBoxStyle.Question + MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, Trt("EP-Faktoransätze löschen")) = MsgBoxResult.Yes Then
                                EPFaktorMassenLoeschen(tmpDetailActual)
                            End If
                        End If
                        ' The factor is rounded to three decimals away from zero. EPZuschlag uses
                        ' Math.Round on a Decimal with MYDigitsEP places, which rounds midpoints
                        ' to even. Example: EP 10, factor 1.15 and Menge 3 give EPZuschlag 11.5
                        ' and GPSchaetz 34.5 when MYDigitsEP is at least 1.
                        tmpDetailActual.EPFaktor = Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol).ToString), 3, MidpointRounding.AwayFromZero)
                        tmpDetailActual.EPZuschlag = Math.Round(CDec(tmpDetailActual.EPFaktor * tmpDetailActual.EP), MYDigitsEP)
                        tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                        ' The final GPSchaetz is Menge times EPZuschlag (rounded to MYDigitsEP
                        ' places), rounded to two decimals. It replaces the unrounded product
                        ' assigned just before.
                        tmpDetailActual.GPSchaetz = Math.Round(CDec(tmpDetailActual.Menge * System.Convert.ToDouble((Math.Round(tmpDetailActual.EPZuschlag, MYDigitsEP)))), 2)
                        bTreeLevelAddendChanged = True
                        tmpDetailActual.WertChanged = True
                        bWertChanged = True
                        AddHandler C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
                    End If

                Case "EPFAKTORKZ"
                    ' CBool converts the cell text, which must be convertible, such as "True",
                    ' "False" or a number; otherwise the conversion throws before the save.
                    tmpDetailActual.EPFaktorKZ = CBool(.TextMatrix(parEditRow, parEditCol).ToString)
                Case "MENGEKZ"
                    tmpDetailActual.MengeKZ = CBool(.TextMatrix(parEditRow, parEditCol).ToString)

                Case "EP"
                    ' The entry is rounded to MYDigitsEP places with midpoints away from zero
                    ' before any branch uses it.
                    Dim tmpEP As Decimal = Math.Round(CDec(.ValueMatrix(parEditRow, parEditCol).ToString), MYDigitsEP, MidpointRounding.AwayFromZero)
                    Dim bEPChanged As Boolean = False
                    ' Under GesGeschaetztFix a non-PRONR row takes the new EP only when Menge is
                    ' not 0, and then recomputes GPSchaetz. With Menge 0 this branch assigns no
                    ' field, although WertChanged is still set after the branches.
                    If tmpBKBNetParent.GesGeschaetztFix Then
                        If tmpDetailActual.Kennung <> "PRONR" Then
                            If tmpDetailActual.Menge <> 0 Then
                                If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                    tmpDetailActual.EP = tmpEP
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP * tmpDetailActual.EPFaktor
                                    bEPChanged = True
                                    tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                    bWertChanged = True
                                Else
                                    tmpDetailActual.EP = tmpEP
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    tmpDetailActual.EPFaktor = 1
                                    bEPChanged = True
                                    tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                    bWertChanged = True
                                End If
                            End If
                        Else
                            ' For PRONR rows GPSchaetz is held and Menge is derived instead; for
                            ' example, GPSchaetz 10000 and a new EP of 50 with EPFaktor 1 give
                            ' Menge 200. This happens only when the current EP is not 0 and the
                            ' Dimension is not a parameter (code 1), since a parameter already
                            ' fixes Menge.
                            If tmpDetailActual.EP <> 0 Then
                                If tmpBKBNetParent.WhatIsDimension(tmpDetailActual.Dimension) <> 1 Then
                                    If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                        tmpDetailActual.EP = tmpEP
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP * tmpDetailActual.EPFaktor
                                        If tmpDetailActual.EPZuschlag <> 0 Then
                                            tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EPZuschlag
                                        End If
                                    Else
                                        tmpDetailActual.EP = tmpEP
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                        tmpDetailActual.EPFaktor = 1
                                        If tmpDetailActual.EP <> 0 Then
                                            tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EP
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' Without GesGeschaetztFix, EP and EPZuschlag = EP × EPFaktor are stored.
                        ' When Menge is set, GPSchaetz follows. When Menge is 0 and a GPSchaetz
                        ' exists, Menge is derived instead; GPSchaetz 900, EP 30 and factor 1 give
                        ' Menge 30.
                        tmpDetailActual.EP = tmpEP
                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP * tmpDetailActual.EPFaktor
                        If tmpDetailActual.Menge <> 0 Then
                            If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                bEPChanged = True
                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EPZuschlag
                                bWertChanged = True
                            Else
                                bEPChanged = True
                                tmpDetailActual.GPSchaetz = tmpDetailActual.Menge * tmpDetailActual.EP
                                bWertChanged = True
                            End If
                        Else
                            If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                If tmpDetailActual.GPSchaetz <> 0 And tmpDetailActual.EP <> 0 Then
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP * tmpDetailActual.EPFaktor
                                    If tmpDetailActual.EPZuschlag <> 0 Then
                                        tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EPZuschlag
                                    End If
                                End If
                            Else
                                If tmpDetailActual.GPSchaetz <> 0 And tmpDetailActual.EP <> 0 Then
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    tmpDetailActual.EPFaktor = 1
                                    tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EP
                                End If
                            End If
                        End If

                    End If
                    tmpDetailActual.WertChanged = True

                ' These three keys change no field, but the edit still passes through Speichern
                ' and RefreshFlex.
                Case "EPZUSCHLAG"

                Case "GPERRECHNET"

                Case "GPGESCHAETZT"

                Case "GPBUDGET"
                    ' IsWertGPBudgetOK checks the entered budget. If it passes, the budget is
                    ' stored rounded to two decimals away from zero and the tree is recalculated.
                    ' Otherwise GPBudget takes tmpGPBudgetAlt as left by the check and is marked
                    ' as changed.
                    Dim tmpGPBudget As Decimal = CDec(.ValueMatrix(parEditRow, parEditCol).ToString)
                    Dim tmpGPBudgetAlt As Decimal = 0
                    If tmpDetailActual.IsWertGPBudgetOK(tmpGPBudget, tmpGPBudgetAlt) Then
                        bTreeLevelAddendChanged = True
                        tmpDetailActual.GPBudget = Math.Round(CDec(.ValueMatrix(parEditRow, parEditCol).ToString), 2, MidpointRounding.AwayFromZero)
                    Else
                        ' For grid row 1 the tree recalculation also runs after a rejected value.
                        If parEditRow = 1 Then
                            bTreeLevelAddendChanged = True
                        End If

                        tmpDetailActual.GPBudget = tmpGPBudgetAlt
                        tmpDetailActual.WertChanged = True
                    End If
                Case "GPSCHAETZ"
                    ' The entered total is rounded to two decimals away from zero. What else
                    ' adapts depends on _EPAnpassenBeiEingabeGPSCHAETZ.
                    bTreeLevelAddendChanged = True
                    tmpDetailActual.GPSchaetz = Math.Round(CDec(.ValueMatrix(parEditRow, parEditCol).ToString), 2, MidpointRounding.AwayFromZero)
                    bWertChanged = True

                    ' With adjustment on and both Menge and GPSchaetz non-zero, the prices follow
                    ' the total. Positions keep EPFaktor (EP = EPZuschlag / EPFaktor). Root
                    ' elements keep EP and derive EPFaktor, so GPSchaetz 1200, Menge 10 and EP 100
                    ' give EPZuschlag 120 and EPFaktor 1.2. Other rows take EP = GPSchaetz / Menge
                    ' with factor 1.
                    If _EPAnpassenBeiEingabeGPSCHAETZ Then
                        If tmpDetailActual.Menge <> 0 And tmpDetailActual.GPSchaetz <> 0 Then
                            If tmpDetailActual.DetailIsPOSITION Then
                                tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                If tmpDetailActual.EPFaktor <> 0 Then
                                    tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                Else
                                    tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    tmpDetailActual.EPFaktor = 1
                                End If
                            ElseIf tmpDetailActual.DetailIsROOTELEMENT Then
                                tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                If tmpDetailActual.EP <> 0 Then
                                    tmpDetailActual.EPFaktor = tmpDetailActual.EPZuschlag / tmpDetailActual.EP
                                Else
                                    ' A root element with EP 0 gets EP and EPZuschlag 0 and
                                    ' EPFaktor 1, which discards the quotient computed just above.
                                    tmpDetailActual.EP = 0
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    tmpDetailActual.EPFaktor = 1
                                End If
                            Else
                                tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                tmpDetailActual.EPFaktor = 1
                            End If
                        End If
                    Else
                        ' With adjustment off and no Massen, the price is kept and Menge is
                        ' derived. Root elements and positions use GPSchaetz / EPZuschlag when
                        ' EPZuschlag is set, otherwise GPSchaetz / EP with the factor reset.
                        ' Example: GPSchaetz 1500 and EPZuschlag 60 give Menge 25.
                        If Not tmpDetailActual.MengeKZ Then 'keine Masse!
                            If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                If tmpDetailActual.EP <> 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                    If tmpDetailActual.EPZuschlag <> 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                        tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EPZuschlag
                                    Else
                                        tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EP
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                        tmpDetailActual.EPFaktor = 1
                                    End If
                                End If
                            Else
                                If tmpDetailActual.EP <> 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                    tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                    tmpDetailActual.EPFaktor = 1
                                    tmpDetailActual.Menge = tmpDetailActual.GPSchaetz / tmpDetailActual.EP
                                End If
                            End If
                        Else   'MassenAnsätze
                            ' With Massen, Menge is set by them, so the price is derived instead;
                            ' rows with ELEEingebunden set keep all their values. Example:
                            ' GPSchaetz 2000, Menge 50 and EPFaktor 1 give EPZuschlag and EP of
                            ' 40.
                            If Not tmpDetailActual.ELEEingebunden Then
                                If tmpDetailActual.Menge <> 0 And tmpDetailActual.GPSchaetz <> 0 Then
                                    If tmpDetailActual.DetailIsROOTELEMENT OrElse tmpDetailActual.DetailIsPOSITION Then
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                        If tmpDetailActual.EPFaktor <> 0 Then
                                            tmpDetailActual.EP = tmpDetailActual.EPZuschlag / tmpDetailActual.EPFaktor
                                        Else
                                            tmpDetailActual.EPZuschlag = 0
                                            tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                        End If
                                    Else
                                        tmpDetailActual.EP = tmpDetailActual.GPSchaetz / tmpDetailActual.Menge
                                        tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                                        tmpDetailActual.EPFaktor = 1
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case "MWST"
                    ' The rate is rounded to two decimals. An unchanged value leaves the method at
                    ' once, with no save, recalculation or refresh; a changed value flags the
                    ' tree.
                    Dim tmpMWSt As Double = Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol).ToString), 2, MidpointRounding.AwayFromZero)
                    If tmpDetailActual.MWSt = tmpMWSt Then
                        Exit Function
                    End If
                    bTreeLevelAddendChanged = True
                    tmpDetailActual.MWSt = tmpMWSt

                Case "HIERSTUFE"
                    ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
                    Dim tmpHierStufe As Integer = CInt(.ValueMatrix(parEditRow, parEditCol))
                    tmpDetailActual.HierStufe = tmpHierStufe

                Case "PRZVONGP"
                    ' Only a non-zero percentage on a row whose Dimension is empty or "%" is
                    ' applied, and only if it differs from PrzVonGP at two decimals. It turns the
                    ' row into a "%" row: Menge holds the percentage, EP and EPZuschlag are 0 and
                    ' EPFaktor is 1, and GPSchaetz = root GPBudget / 100 × Menge, so 800000 and
                    ' 2.5 give 20000.
                    If (Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol)), 2, MidpointRounding.AwayFromZero) <> 0 And (tmpDetailActual.Dimension = "" Or tmpDetailActual.Dimension = "%")) Then
                        If Math.Round(tmpDetailActual.PrzVonGP, 2, MidpointRounding.AwayFromZero) <> Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol)), 2, MidpointRounding.AwayFromZero) Then
                            tmpDetailActual.Dimension = "%"
                            .TextMatrix(parEditRow, .ColIndex("DIMENSION")) = tmpDetailActual.Dimension
                            .TextMatrix(parEditRow, .ColIndex("DIMENSIONONLY")) = tmpDetailActual.Dimension
                            .TextMatrix(parEditRow, .ColIndex("KENNWERTONLY")) = ""
                            tmpDetailActual.Menge = Math.Round(CDbl(.ValueMatrix(parEditRow, parEditCol)), 2, MidpointRounding.AwayFromZero)
                            tmpDetailActual.EP = 0 : tmpDetailActual.EPZuschlag = tmpDetailActual.EP
                            tmpDetailActual.EPFaktor = 1
                            tmpNode = tmpBKBNetParent.TvDetailTree.Nodes(0)
                            Dim tmpRootNodeTreeList As cKoBKBNetDetail = tmpNode.Tag
                            bTreeLevelAddendChanged = True
                            tmpDetailActual.GPSchaetz = (tmpRootNodeTreeList.GPBudget / 100) * tmpDetailActual.Menge
                            bWertChanged = True
                        End If

                    End If
                    ' WertChanged and the row colours are updated even when the entry was not
                    ' applied.
                    tmpDetailActual.WertChanged = True
                    setCellColors(parEditRow, parEditRow, False, False)

                Case "BEMERKUNG"
                    ' Plain text columns are copied to the detail without checks.
                    tmpDetailActual.Bemerkung = .TextMatrix(parEditRow, parEditCol)
                Case "LBNR"
                    tmpDetailActual.LBNr = .TextMatrix(parEditRow, parEditCol)

                Case "DIN06NR"
                    tmpDetailActual.DIN06Nr = .TextMatrix(parEditRow, parEditCol)

                Case "DIN18NR"
                    tmpDetailActual.DIN18Nr = .TextMatrix(parEditRow, parEditCol)

                Case "DINFREINR"
                    tmpDetailActual.DINFreiNr = .TextMatrix(parEditRow, parEditCol)

                Case "POSTYP"
                    ' PosTyp edits on PRONR rows change nothing.
                    If tmpDetailActual.Kennung <> "PRONR" Then
                        Dim PostypAlt As String = If(tmpDetailActual.PosTyp Is Nothing, "", tmpDetailActual.PosTyp).ToString.ToUpper 'NEU 30.09.2020
                        Dim PostypNew As String = .TextMatrix(parEditRow, parEditCol).ToUpper
                        ' Combo entries may carry text after sPosTypComboBoxEintragTrenner, and
                        ' only the uppercased part before it is the key. A separator at index 0 is
                        ' not cut, so the whole text is looked up.
                        Dim iTrennerPos As Integer = PostypNew.IndexOf(sPosTypComboBoxEintragTrenner)
                        If iTrennerPos > 0 Then
                            PostypNew = PostypNew.Substring(0, iTrennerPos)
                        End If
                        Dim clsPosTypAlt As clsPosTyp = Nothing
                        Dim clsPosTypNew As clsPosTyp = Nothing
                        ' Unknown old or new keys fall back to the "NNN" entry of
                        ' clsKoPosTypen.Liste, which must exist for the lookup to succeed. The
                        ' stored PosTyp comes from the entry found, so an unknown entry stores the
                        ' PosTyp of "NNN".
                        If clsKoPosTypen.Liste.ContainsKey(PostypAlt) Then
                            clsPosTypAlt = clsKoPosTypen.Liste(PostypAlt)
                        Else
                            clsPosTypAlt = clsKoPosTypen.Liste("NNN")
                        End If
                        If clsKoPosTypen.Liste.ContainsKey(PostypNew) Then
                            clsPosTypNew = clsKoPosTypen.Liste(PostypNew)
                        Else
                            clsPosTypNew = clsKoPosTypen.Liste("NNN")
                        End If
                        ' Only a change of OhneGP between the old and new type affects totals, so
                        ' only then is the tree recalculated.
                        If clsPosTypNew.OhneGP <> clsPosTypAlt.OhneGP Then
                            bTreeLevelAddendChanged = True
                        End If
                        tmpDetailActual.PosTyp = clsPosTypNew.PosTyp
                        tmpDetailActual.WertChanged = True
                    End If

            End Select

            Try
                ' Every path that reaches this point saves the detail, even when the column
                ' changed nothing. On failure the error text is shown with the column caption from
                ' header row 0 as the title. The method then returns before recalculation and
                ' refresh, and the fields changed above stay on the detail.
                tmpDetailActual.Speichern()
            Catch
                Dim tmpErrorS As String = Err.Description
                MsgBox(Trt("Speichern schlug fehl!") & vbLf + vbLf + tmpErrorS, MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, C1FlexGridClassicDetail.TextMatrix(0, parEditCol))
                Exit Function

            End Try
            If bTreeLevelAddendChanged Then
                ' Node 0's Tag supplies the root detail whose GPBudget serves as the base for the
                ' "%" rows below.
                tmpNode = tmpBKBNetParent.TvDetailTree.Nodes(0)
                Dim tmpRootNodeTreeList As cKoBKBNetDetail = tmpNode.Tag

                'Wert in child Objekte übertragen!!!!
                If tmpKeyOfColumn = "GPBUDGET" Then
                    ' A budget change also rescales every "%" detail: each one gets GPSchaetz =
                    ' root GPBudget / 100 × Menge, is saved and is recalculated on its own, so
                    ' root GPBudget 500000 and Menge 2 give 10000. Every detail with a non-zero
                    ' GPSchaetz is then flagged WertChanged.
                    KoProjektAktuell.KoBKBNetAktuell.NewCalc(tmpDetailActual, "GPBudget", Nothing, False)
                    For Each tmpChildObj As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                        If tmpChildObj.Dimension = "%" Then
                            tmpChildObj.GPSchaetz = (tmpRootNodeTreeList.GPBudget / 100) * tmpChildObj.Menge
                            tmpChildObj.Speichern()
                            KoProjektAktuell.KoBKBNetAktuell.NewCalc(tmpChildObj, "GPSchaetz", Nothing, False)
                        End If
                        If tmpChildObj.GPSchaetz <> 0 Then
                            tmpChildObj.WertChanged = True
                        End If
                    Next
                Else
                    ' For all other columns the recalculation starts from the edited detail and
                    ' names GPSchaetz as the changed value.
                    KoProjektAktuell.KoBKBNetAktuell.NewCalc(tmpDetailActual, "GPSchaetz", Nothing, False)
                End If

            End If


            If Not parNoRefresh Then
                ' bWertChanged tells RefreshFlex whether totals changed. When parNoRefresh is set,
                ' the grid is not refreshed here.
                RefreshFlex(bWertChanged)
            End If
        End With


        flexDetailAfterEdit = tmpDetailChanged

    End Function

#End Region

End Class
