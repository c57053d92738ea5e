' Inserts free positions and headings into the cost-estimate detail tree, opens the matching edit
' form for the selected detail, and handles collapse and edit events of the detail grid. Both
' insert routines follow the same path. They check the view and the selected detail, ask for data
' in a modal form, and work out the container and neighbour IDs from the selection. They then call
' the model's insert method, recalculate when the new item carries a nonzero GPSchaetz, and redraw
' through fillFlexNeu and RefreshFlex. A grid edit is applied to the edited cell and then copied
' to every remembered selected row, with the edit handlers detached during the copy.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports BauSAP_Import
Imports System.IO.File
Imports System.Drawing

Imports bpClassLib.cComponent7

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Detail"
    ''' <summary>
    ''' Adds a free position next to or inside the selected detail; parWithHinweis is only passed on
    ''' to the nested call for "Übernehmen &amp; neu".
    ''' </summary>
    Private Sub insFreieEingabePosition(parWithHinweis As Boolean)
        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If

        If (KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing) Then
            Exit Sub
        End If

        Dim blnPermitted As Boolean = False
        Dim objKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        Dim objKoDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        ' Insertion is allowed on a detail without children, or on one whose children include a
        ' DINNR, FRENR or ELENR entry; Or evaluates all three checks.
        If Not objKoBKBNet.bHasChildren(objKoDetail) Then
            blnPermitted = True
        ElseIf objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "DINNR") Or
            objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "FRENR") Or
            objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "ELENR") Then
            blnPermitted = True
        End If

        If blnPermitted = False Then
            MsgBox(Trt("Hier kann keine 'Position' erstellt werden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "'" & Trt("Position") & "'" & Trt("einfügen"))
            Exit Sub
        End If


        ' Passing Nothing opens the long-text form empty; the dialog is only disposed at the end,
        ' so BKBNetDetailOut and WhatBtnPressed stay readable after it closes.
        Dim frmPosLangformExempl As frmPosLangform = New frmPosLangform(Nothing)
        frmPosLangformExempl.ShowDialog()

        Dim BKBNetDetail As cBaseBKBNetDetail = frmPosLangformExempl.BKBNetDetailOut

        Dim news_ID As Integer
        Dim news_TypParentID As Integer = 0
        Dim news_TypBeforeID As Integer = 0

        Dim ActDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        With ActDetail
            ' Position, heading or root selected: the selection's parent becomes the container,
            ' the selection's ID is passed as type parent, and its next sibling is the element
            ' before which to insert. Example: position 40 under heading 12 with next sibling 41
            ' gives 12, 40, 41. Without a next sibling the last value stays 0.
            If (.DetailIsPOSITION OrElse .DetailIsUEBERSCHRIFT OrElse .DetailIsROOTELEMENT) Then
                news_ID = .KoBKBNetParent.GetParent(ActDetail).ID
                news_TypParentID = .ID

                Dim NewModel_TypNextID As cKoBKBNetDetail
                NewModel_TypNextID = .KoBKBNetParent.GetNachbarNext(ActDetail)
                If Not (NewModel_TypNextID Is Nothing) Then news_TypBeforeID = NewModel_TypNextID.ID
            Else
                'ATTENTION: über DINNRID soll das Element ersetzt werden!
                news_ID = .ID
                news_TypParentID = 0

                Dim NewModel_TypNextID As cKoBKBNetDetail
                NewModel_TypNextID = .KoBKBNetParent.GetFirstChild(ActDetail)
                If Not (NewModel_TypNextID Is Nothing) Then news_TypBeforeID = NewModel_TypNextID.ID
            End If
        End With

        Dim blnHinweisGeaendert As Boolean = False

        ' Only buttons 1 and 2 insert anything; any other value skips straight to disposal and
        ' RefreshFlex(False).
        Select Case frmPosLangformExempl.WhatBtnPressed
            Case 1 'Übernehmen & neu

                Dim NewStandardChild As cKoBKBNetDetail = Nothing

                Dim AnzahlExemplare As Double = 1
                ' Creates the item with Kennung "FREIEPOSITION" and a count of one copy, taking
                ' every other value from the form's output detail.
                NewStandardChild = KoProjektAktuell.KoBKBNetAktuell.insPosition(news_ID, news_TypParentID, news_TypBeforeID, BKBNetDetail.Nr, BKBNetDetail.Bezeichnung, BKBNetDetail.Langtext, BKBNetDetail.LBNr, "FREIEPOSITION", BKBNetDetail.DIN81Nr, BKBNetDetail.DIN93Nr, BKBNetDetail.DIN06Nr, BKBNetDetail.DIN18Nr, BKBNetDetail.AKSNr, "", BKBNetDetail.EP, BKBNetDetail.Dimension, BKBNetDetail.Menge, "", Nothing, AnzahlExemplare, 0)

                ' The estimate is only recalculated from the new item, and the refresh only told
                ' of a change, when the item carries a nonzero GPSchaetz.
                If NewStandardChild.GPSchaetz <> 0 Then
                    'Kostenschaetzung hochzählen!
                    Call objKoBKBNet.NewCalc(NewStandardChild, "GPSCHAETZ", Nothing, False)
                    blnHinweisGeaendert = True
                End If

                Dim ActNode As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                ' Tree nodes are cached under "D" plus the container ID, e.g. "D12". The row
                ' highlight is removed before fillFlexNeu redraws that branch with the new child.
                Dim tnODER As TreeNode = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & news_ID)
                Call zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)
                fillFlexNeu(tnODER, NewStandardChild, False)

                frmPosLangformExempl.Dispose()
                ' Reopens an empty form by calling itself. The selection is checked again, and
                ' after the nested call returns this call still runs the final refresh with its
                ' own flag.
                Call insFreieEingabePosition(parWithHinweis)

            Case 2 'Übernehmen
                Dim NewStandardChild As cKoBKBNetDetail = Nothing
                Dim AnzahlExemplare As Double = 1
                NewStandardChild = KoProjektAktuell.KoBKBNetAktuell.insPosition(news_ID, news_TypParentID, news_TypBeforeID, BKBNetDetail.Nr, BKBNetDetail.Bezeichnung, BKBNetDetail.Langtext, BKBNetDetail.LBNr, "FREIEPOSITION", BKBNetDetail.DIN81Nr, BKBNetDetail.DIN93Nr, BKBNetDetail.DIN06Nr, BKBNetDetail.DIN18Nr, BKBNetDetail.AKSNr, "", BKBNetDetail.EP, BKBNetDetail.Dimension, BKBNetDetail.Menge, "", Nothing, AnzahlExemplare, 0)

                If NewStandardChild.GPSchaetz <> 0 Then
                    'Kostenschaetzung hochzählen!
                    Call objKoBKBNet.NewCalc(NewStandardChild, "GPSCHAETZ", Nothing, False)
                    blnHinweisGeaendert = True
                End If

                ' Same as button 1 but without reopening the form; the highlight is removed twice
                ' here.
                With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    Call zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)
                    Dim tnODER As TreeNode = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & news_ID)
                    Call zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)
                    fillFlexNeu(tnODER, NewStandardChild, False)
                End With
        End Select
        ' RefreshFlex receives whether any recalculation took place in this call.
        frmPosLangformExempl.Dispose()
        Call RefreshFlex(blnHinweisGeaendert)
    End Sub
    ''' <summary>
    ''' Adds a heading using the same permission check, placement rules and button handling as the
    ''' free position.
    ''' </summary>
    Private Sub insUeberschrift(parWithHinweis As Boolean)
        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If

        If (KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing) Then
            Exit Sub
        End If

        Dim blnPermitted As Boolean = False
        Dim objKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        Dim objKoDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        If Not objKoBKBNet.bHasChildren(objKoDetail) Then
            blnPermitted = True
        ElseIf objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "DINNR") Or
            objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "FRENR") Or
            objKoBKBNet.bHasChildrenOfKennung(objKoDetail, "ELENR") Then
            blnPermitted = True
        End If

        If blnPermitted = False Then
            MsgBox(Trt("Hier kann keine 'Überschrift' erstellt werden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "'" & Trt("Überschrift") & "'" & Trt("einfügen"))
            Exit Sub
        End If

        ' The FRENR/UEBERSCHRIFT form is used only for its Bez value, which becomes the heading
        ' text.
        Dim frmNeuLosBauteilExempl As frmNeuLosBauteil = New frmNeuLosBauteil("FRENR", "UEBERSCHRIFT")
        frmNeuLosBauteilExempl.ShowDialog()
        Dim strBez As String = frmNeuLosBauteilExempl.Bez

        Dim news_ID As Integer
        Dim news_TypParentID As Integer = 0
        Dim news_TypBeforeID As Integer = 0

        Dim ActDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        With ActDetail
            If (.DetailIsPOSITION OrElse .DetailIsUEBERSCHRIFT OrElse .DetailIsROOTELEMENT) Then
                news_ID = .KoBKBNetParent.GetParent(ActDetail).ID
                news_TypParentID = .ID

                Dim NewModel_TypNextID As cKoBKBNetDetail
                NewModel_TypNextID = .KoBKBNetParent.GetNachbarNext(ActDetail)
                If Not (NewModel_TypNextID Is Nothing) Then news_TypBeforeID = NewModel_TypNextID.ID
            Else
                'ATTENTION: über DINNRID soll das Element ersetzt werden!
                news_ID = .ID
                news_TypParentID = 0

                Dim NewModel_TypNextID As cKoBKBNetDetail
                NewModel_TypNextID = .KoBKBNetParent.GetFirstChild(ActDetail)
                If Not (NewModel_TypNextID Is Nothing) Then news_TypBeforeID = NewModel_TypNextID.ID
            End If
        End With

        Dim blnHinweisGeaendert As Boolean = False

        Select Case frmNeuLosBauteilExempl.WhatBtnPressed
            Case 1 'Übernehmen & neu
                Dim NewStandardChild As cKoBKBNetDetail = Nothing
                ' The model creates the heading from container, type parent and following IDs plus
                ' the entered text.
                NewStandardChild = KoProjektAktuell.KoBKBNetAktuell.insUeberschrift(news_ID, news_TypParentID, news_TypBeforeID, strBez, Nothing)

                If NewStandardChild.GPSchaetz <> 0 Then
                    'Kostenschaetzung hochzählen!
                    Call objKoBKBNet.NewCalc(NewStandardChild, "GPSCHAETZ", Nothing, False)
                    blnHinweisGeaendert = True
                End If

                Dim ActNode As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                Dim tnFRENR As TreeNode = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & news_ID)
                Call zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)
                fillFlexNeu(tnFRENR, NewStandardChild, False)

                frmNeuLosBauteilExempl.Dispose()
                ' Opens a fresh heading dialog; the selection is re-evaluated there.
                Call insUeberschrift(parWithHinweis)

            Case 2 'Übernehmen
                Dim NewStandardChild As cKoBKBNetDetail = Nothing
                NewStandardChild = KoProjektAktuell.KoBKBNetAktuell.insUeberschrift(news_ID, news_TypParentID, news_TypBeforeID, strBez, Nothing)

                If NewStandardChild.GPSchaetz <> 0 Then
                    'Kostenschaetzung hochzählen!
                    Call objKoBKBNet.NewCalc(NewStandardChild, "GPSCHAETZ", Nothing, False)
                    blnHinweisGeaendert = True
                End If

                With KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    Dim tnODER As TreeNode = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & news_ID)
                    Call zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)
                    fillFlexNeu(tnODER, NewStandardChild, False)
                End With
        End Select
        frmNeuLosBauteilExempl.Dispose()
        Call RefreshFlex(blnHinweisGeaendert)
    End Sub
    ''' <summary>
    ''' Opens the editor that fits the selected detail, chosen by its Kennung and type.
    ''' </summary>
    Private Sub updDetailPosition()
        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If

        If (KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing) Then
            Exit Sub
        End If

        Dim ActDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        With ActDetail
            ' DINNR and PRONR entries are left unchanged here.
            If .Kennung = "DINNR" Or .Kennung = "PRONR" Then
                'Din und Projekt bearbeitet man über den Container
            ElseIf .Kennung = "FRENR" And .FRENRTyp = "POSITION" Then
                'Langtextform anzeigen!
                Dim frmTMP As frmPosLangform

                ' One non-modal long-text form is kept globally; it is created on first use and
                ' refilled with NewFill afterwards, so repeated calls reuse the same window.
                If (globFrmPosLangform Is Nothing) Then
                    globFrmPosLangform = New frmPosLangform(ActDetail)
                Else
                    Call globFrmPosLangform.NewFill(ActDetail)
                End If

                frmTMP = globFrmPosLangform

                ' The form is shown owned by this form only when hidden, avoiding a second Show on
                ' a visible window.
                If Not frmTMP.Visible Then
                    frmTMP.Show(Me)
                End If

                frmTMP.TopLevel = True
            ' Element entries open the element form only when ELEEingebunden is set; otherwise
            ' they fall to the generic dialog below.
            ElseIf .Kennung = "ELENR" And .ELEEingebunden = True Then
                'Elementform anzeigen!
                If (frmElementDetails Is Nothing) Then
                    frmElementDetails = New frmElemente()
                End If
                ' ElementRoot is reassigned on every call so the reused form shows the current
                ' selection.
                frmElementDetails.ElementRoot = ActDetail

                If Not frmElementDetails.Visible Then
                    frmElementDetails.Show(Me)
                End If

                ' Setting TopMost on and off again brings the form to the front without keeping it
                ' above other windows.
                frmElementDetails.TopMost = True
                frmElementDetails.TopMost = False
            Else
                ' Everything else, including FRENR entries that are not positions, is edited in a
                ' modal dialog prefilled with the detail's current values.
                Dim frmNeuLosBauteilExempl As frmNeuLosBauteil = New frmNeuLosBauteil(.Kennung, .FRENRTyp, .ID, .Nr, .Bezeichnung, .Langtext, .LBNr)
                Dim strCursorAnimationActive As Boolean
                ' The cursor animation is paused for the modal dialog and resumed only if it was
                ' running before.
                strCursorAnimationActive = timerCursorAnimation.Enabled
                Call EndCursorAnimation()
                frmNeuLosBauteilExempl.ShowDialog()
                If strCursorAnimationActive Then
                    Call StartCursorAnimation(False)
                End If

                ' Both confirming buttons copy the four fields back, mark the detail changed, save
                ' it and refresh with a change notice; any other result discards the input.
                Select Case frmNeuLosBauteilExempl.WhatBtnPressed
                    Case 1, 2 'OK
                        .WertChanged = True

                        .Nr = frmNeuLosBauteilExempl.Nr
                        .Bezeichnung = frmNeuLosBauteilExempl.Bez
                        .Langtext = frmNeuLosBauteilExempl.Langtext
                        .LBNr = frmNeuLosBauteilExempl.LBNr

                        Call .Speichern()
                        Call RefreshFlex(True)
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' Menu and popup entries share this handler; any error is shown as a message, and
    ''' doMenuConfiguration runs in every case through Finally.
    ''' </summary>
    Private Sub mnuKostengruppenEinfuegen_Click(sender As Object, e As EventArgs) Handles mnuKostengruppenEinfuegen.Click,
        popmnuKostengruppenEinfuegen.Click

        Try
            Call insKostengruppen()
        Catch ex As Exception
            MsgBox("Sub mnuKostengruppenEinfuegen_Click: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Kostenschätzung")
        Finally
            Call doMenuConfiguration()
        End Try
    End Sub


#Region "C1FlexGridClassicDetail "

    ''' <summary>
    ''' Moves the current row to the event row. The visible region is reformatted only when that row
    ''' is not fixed and is now expanded, so collapsing does not trigger it.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_AfterCollapse(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.AfterCollapse
        With Me.C1FlexGridClassicDetail
            .Row = e.Row
            If .Row >= .FixedRows Then
                If Not (.IsCollapsed(.Row)) Then
                    Call formatVisibleGridRegionFlexDetail()
                End If
            End If
        End With
    End Sub


    Private Sub C1FlexGridClassicDetail_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) _
    Handles C1FlexGridClassicDetail.AfterEdit
        '# Nur bei Wertänderung aufrufen, gleiche Werte ignorieren! #
        Dim curr_row As Integer = e.Row
        Dim curr_col As Integer = e.Col
        Dim CurrentValue As Object = Nothing

        CurrentValue = Me.C1FlexGridClassicDetail.TextMatrix(e.Row, e.Col)

        ' The cell text is compared with the grid's Tag; when both are equal the edit is ignored
        ' entirely.
        If CurrentValue.ToString <> Me.C1FlexGridClassicDetail.Tag.ToString Then
            ' The result of flexDetailAfterEdit for the edited cell decides whether the edit is
            ' cancelled.
            e.Cancel = flexDetailAfterEdit(curr_row, curr_col, False, False)
            ' Both edit handlers are detached while values are copied to other rows and reattached
            ' afterwards, so no edit events re-enter this handler during the loop.
            RemoveHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf C1FlexGridClassicDetail_AfterEdit
            RemoveHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit

            ' Each remembered selected row gets the same text in the edited column and is
            ' processed like a manual edit. Example: rows 5, 7 and 9 remembered, column 3 set to
            ' "12", gives "12" in all three rows. If the edited row is in the list, it is
            ' processed twice.
            If merkSelectedRows.Length > 0 Then
                Call StartCursorAnimation(False)
                For Each selectedRow In merkSelectedRows
                    'if value have been changed, set into all selected rows ...
                    Me.C1FlexGridClassicDetail.TextMatrix(selectedRow, curr_col) = CurrentValue.ToString
                    Call flexDetailAfterEdit(selectedRow, curr_col, False, False)
                Next
                ' Emptying the list stops the next edit from being copied to the old selection.
                Array.Resize(merkSelectedRows, 0)
                Call EndCursorAnimation()
            End If

            AddHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf C1FlexGridClassicDetail_BeforeEdit
            AddHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf C1FlexGridClassicDetail_AfterEdit
        End If

    End Sub

#End Region

#End Region

End Class
