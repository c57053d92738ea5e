' Lets the user jump through the cost-estimate detail grid and imports an MDI file as a new
' estimate. The toolbar buttons pass a direction, and the TSCBMoveTo index picks a row category.
' MoveGridPosition then scans the grid rows, turning each row into its detail object through
' getKoBKBNetDetailByRowIdx, which reads the key stored in RowData. fill_TSCBMoveTo fills both
' navigation combo boxes in the same order as the category cases, so the list order and the case
' numbers must stay in step. MDIImportSchaetzung reads a chosen file into the current project,
' selects the resulting estimate in the project tree and sets permissions for it.
Imports C1.Win.C1FlexGrid

Imports bp_DBDElemente.bp.tools.frmDBDElementAddTODBDElemente.bp_DBDElemente_vb.modJSONAccess

Imports C1.Win.C1FlexGrid.Classic

Imports bp_DBDElemente.bp.tools.frmDBDElementAddTODBDElemente
Imports BPNET_MDIEinlesen.bp_bp_MDIEinlesen_net
Imports BPNET_MDIEinlesen.bp_bp_MDIEinlesen_net.modMain
Imports BPSAPImport.modMisc



Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Ribbon combo box that fill_TSCBMoveTo fills with the same category list as TSCBMoveTo and
    ''' resets to index 0 along with it.
    ''' </summary>
    Private WithEvents RibbonComboBoxGeheZuSchaetzungNavigation As C1.Win.C1Ribbon.RibbonComboBox

    ''' <summary>
    ''' Moves the detail grid's current row. parArt is FIRST, PREV, NEXT or LAST and is compared in
    ''' upper case, so the letter case does not matter. parPositioniereZu picks the row category.
    ''' Index 0 steps by plain rows. Indexes 1 to 8 look for the nearest row whose detail meets that
    ''' category's test. Any other index or direction, or a search with no match, leaves the target
    ''' equal to the start row, so the grid is not touched. Nothing happens outside the
    ''' cost-estimate view.
    ''' </summary>
    Private Sub MoveGridPosition(parArt As String, parPositioniereZu As Integer)
        If bIsKostenschaetzungView Then
            Dim titleIndex As Integer = parPositioniereZu
            ' The start row is kept so the final step can tell whether a new target was found at
            ' all.
            Dim FlexRowStart As Integer = C1FlexGridClassicDetail.Row
            Dim FlexRow As Integer = FlexRowStart
            Dim StrM As String = ""

            StrM = parArt

            With C1FlexGridClassicDetail
                ' These case numbers follow the item order written by fill_TSCBMoveTo. Index 0 is
                ' the "---" entry, so with no category chosen the buttons move one row at a time.
                Select Case titleIndex
                    Case 0 'Feld Position
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                ' FIRST goes to the first non-fixed row and LAST to the last row.
                                ' PREV and NEXT do no bounds check here: with FixedRows 1, Rows 10
                                ' and the cursor on row 1, PREV yields 0, which the range check
                                ' further down rejects.
                                FlexRow = .FixedRows
                            Case "PREV".ToUpper
                                FlexRow = .Row - 1
                            Case "NEXT".ToUpper
                                FlexRow = .Row + 1
                            Case "LAST".ToUpper
                                FlexRow = .Rows - 1
                        End Select
                    Case 1 'Feld Frenr
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                ' A FIRST search starts at the top data row and stops at the first
                                ' match. If that match is the current row, the target equals the
                                ' start row and nothing moves.
                                For i = .FixedRows To .Rows - 1
                                    ' A row with no detail object yields Nothing, so the row is
                                    ' skipped. Fixed or unkeyed rows therefore never count as
                                    ' matches.
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' A row counts only when its Kennung is FRENR and its
                                        ' FRENRTyp is POSITION. Both values are compared exactly
                                        ' as stored, so the letter case matters.
                                        If CurrDet.Kennung = "FRENR" And CurrDet.FRENRTyp = "POSITION" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                ' A PREV search starts one row above the cursor and walks up to
                                ' FixedRows. When the cursor is already on the top data row, the
                                ' loop runs zero times.
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "FRENR" And CurrDet.FRENRTyp = "POSITION" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                ' A NEXT search starts one row below the cursor. When the cursor
                                ' is on the last row, the start is .Rows, which is past the end,
                                ' so the loop runs zero times.
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "FRENR" And CurrDet.FRENRTyp = "POSITION" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                ' A LAST search walks upward from the bottom row and takes the
                                ' first match it meets, which is the lowest matching row in the
                                ' grid.
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "FRENR" And CurrDet.FRENRTyp = "POSITION" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 2 'Feld KG_LB
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Both ordinary and free KG/LB details qualify, using the
                                        ' detail's own flags.
                                        If CurrDet.DetailIsKGorLB Or CurrDet.DetailIsFREIEKGorLB Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsKGorLB Or CurrDet.DetailIsFREIEKGorLB Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsKGorLB Or CurrDet.DetailIsFREIEKGorLB Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsKGorLB Or CurrDet.DetailIsFREIEKGorLB Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 3 'Feld Schätzwert
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Only details with a nonzero GPSchaetz whose
                                        ' GPSchaetzErrechnet flag is False match. A nonzero value
                                        ' with the flag set is passed over.
                                        If Not CurrDet.GPSchaetzErrechnet And CurrDet.GPSchaetz <> 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If Not CurrDet.GPSchaetzErrechnet And CurrDet.GPSchaetz <> 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If Not CurrDet.GPSchaetzErrechnet And CurrDet.GPSchaetz <> 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If Not CurrDet.GPSchaetzErrechnet And CurrDet.GPSchaetz <> 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 4 'Feld BauNr
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Category 4 compares Kennung with BAUNR only, with no
                                        ' subtype check, unlike the FRENR case.
                                        If CurrDet.Kennung = "BAUNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "BAUNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "BAUNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "BAUNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 5 'Feld LosNr
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Category 5 matches LOSNR rows by Kennung alone.
                                        If CurrDet.Kennung = "LOSNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "LOSNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "LOSNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "LOSNR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 6 'Feld ElementNr
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Category 6 matches ELENR rows by Kennung alone.
                                        If CurrDet.Kennung = "ELENR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "ELENR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "ELENR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.Kennung = "ELENR" Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 7 'Feld Überschrift
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' The heading test comes entirely from the detail's
                                        ' DetailIsUEBERSCHRIFT property.
                                        If CurrDet.DetailIsUEBERSCHRIFT Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsUEBERSCHRIFT Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsUEBERSCHRIFT Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.DetailIsUEBERSCHRIFT Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                    Case 8 'Feld Nur Schätzwert = 0
                        Select Case StrM.ToUpper
                            Case "FIRST".ToUpper
                                For i = .FixedRows To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        ' Category 8 matches any detail whose GPSchaetz is exactly
                                        ' zero, whatever its GPSchaetzErrechnet flag is. This
                                        ' makes it the counterpart of category 3.
                                        If CurrDet.GPSchaetz = 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "PREV".ToUpper
                                For i = .Row - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.GPSchaetz = 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "NEXT".ToUpper
                                For i = .Row + 1 To .Rows - 1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.GPSchaetz = 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            Case "LAST".ToUpper
                                For i = .Rows - 1 To .FixedRows Step -1
                                    Dim CurrDet As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                    If CurrDet IsNot Nothing Then
                                        If CurrDet.GPSchaetz = 0 Then
                                            FlexRow = i
                                            Exit For
                                        End If
                                    End If
                                Next
                        End Select
                End Select


                ' The grid is changed only when a different row was found, so an unchanged target
                ' causes no scrolling.
                If (FlexRow <> FlexRowStart) Then
                    ' This range check stops the plain PREV and NEXT steps of category 0 from
                    ' leaving the data rows. For example, NEXT on the last row gives .Rows and is
                    ' dropped here.
                    If FlexRow <= .Rows - 1 And FlexRow >= .FixedRows Then
                        ' The row is scrolled into view first, and only then made the current row.
                        Flex_MakeRowVisible(C1FlexGridClassicDetail, FlexRow)
                        .Row = FlexRow
                    End If
                End If
            End With

        End If

    End Sub

    ''' <summary>
    ''' One handler serves all four move buttons. The direction comes from the clicked button's
    ''' name, compared in upper case.
    ''' </summary>
    Private Sub TSBMoveXXXX_Click(sender As Object, e As EventArgs) Handles TSBMoveFirst.Click, TSBMovePrev.Click, TSBMoveNext.Click, TSBMoveLast.Click
        If bIsKostenschaetzungView Then
            ' The category is read before the direction is worked out. A SelectedIndex of -1,
            ' meaning nothing is selected, matches no case in MoveGridPosition, so no move
            ' happens.
            Dim parPositioniereZu As Integer = TSCBMoveTo.SelectedIndex

            ' The sender is treated as a ToolStripButton, because only the four buttons listed in
            ' Handles are wired to this method.
            Dim curTSB As ToolStripButton = sender
            Dim strArt As String = ""
            Select Case curTSB.Name.ToUpper
                Case "TSBMoveFirst".ToUpper : strArt = "FIRST"
                Case "TSBMovePrev".ToUpper : strArt = "PREV"
                Case "TSBMoveNext".ToUpper : strArt = "NEXT"
                Case "TSBMoveLast".ToUpper : strArt = "LAST"
                ' Any other button name leaves no direction, so the method stops before calling
                ' MoveGridPosition.
                Case Else : Exit Sub
            End Select

            MoveGridPosition(strArt, parPositioniereZu)
        End If

    End Sub

    ''' <summary>
    ''' Maps a grid row to its detail object. The row's RowData holds the key into the current
    ''' estimate's KoBKBNetDetailCol. The method returns Nothing when there is no current project or
    ''' estimate, or when the key is not in the collection.
    ''' </summary>
    Private Function getKoBKBNetDetailByRowIdx(parRowIdx As Integer) As cKoBKBNetDetail
        Dim functionReturnValue As cKoBKBNetDetail = Nothing

        With C1FlexGridClassicDetail
            ' A row without RowData is given an empty key instead of Nothing, so the Contains
            ' lookup below always receives a string.
            Dim DetailUuid As String = CStr(IIf(.RowData(parRowIdx) IsNot Nothing, .RowData(parRowIdx), "")).ToString

            If KoProjektAktuell IsNot Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                    ' Contains is checked before the indexer is used, so an unknown key returns
                    ' Nothing rather than being read from the collection.
                    If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Contains(DetailUuid) Then
                        functionReturnValue = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(DetailUuid)
                    End If
                End If
            End If
        End With

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Fills both navigation combo boxes with the same nine entries. Their positions are the
    ''' category indexes that MoveGridPosition switches on. Inserting or reordering an entry here
    ''' moves every category after it unless the cases change too.
    ''' </summary>
    Private Sub fill_TSCBMoveTo()

        With TSCBMoveTo
            .Items.Clear()
            ' The placeholder stays at index 0, which MoveGridPosition handles as a plain one-row
            ' step.
            .Items.Add("---")
            .Items.Add(Trt("Position"))
            .Items.Add(Trt("KG/LB"))
            .Items.Add(Trt("Schätzwert"))
            .Items.Add(Trt("Bauteil"))
            .Items.Add(Trt("Los"))
            .Items.Add(Trt("Element"))
            .Items.Add(Trt("Überschrift"))
            ' "Ohne Schätzwert" is index 8, the zero-GPSchaetz search.
            .Items.Add(Trt("Ohne Schätzwert"))
        End With

        With RibbonComboBoxGeheZuSchaetzungNavigation
            .Items.Clear()
            .Items.Add("---")
            .Items.Add(Trt("Position"))
            .Items.Add(Trt("KG/LB"))
            .Items.Add(Trt("Schätzwert"))
            .Items.Add(Trt("Bauteil"))
            .Items.Add(Trt("Los"))
            .Items.Add(Trt("Element"))
            .Items.Add(Trt("Überschrift"))
            .Items.Add(Trt("Ohne Schätzwert"))
        End With
        ' Both combo boxes are reset to the placeholder after each refill, so a category chosen
        ' earlier does not carry over.
        TSCBMoveTo.SelectedIndex = 0
        RibbonComboBoxGeheZuSchaetzungNavigation.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Starts an import from LV data. The user is asked whether to import into a new or an existing
    ''' estimate only when the cost-estimate view is open and the current project has a current
    ''' estimate. In every other case the new-estimate path runs without asking.
    ''' </summary>
    Private Sub mnuAusLVsToolStripMenuItem_Click(sender As System.Object, e As EventArgs) Handles mnuAusLVs.Click
        Dim bFrageNeu As Boolean = False

        If bIsKostenschaetzungView Then
            If KoProjektAktuell IsNot Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                    bFrageNeu = True
                End If
            End If
        End If

        Dim bNeueSchaetzung As Boolean = True
        If bFrageNeu Then
            ' The dialog starts with NeueSchaetzung set to True, and its value after closing
            ' decides the path. Cancel ends the import with nothing done.
            Dim fNeuOVorh As New frmNeuOrVorhanden()
            fNeuOVorh.NeueSchaetzung = True
            fNeuOVorh.ShowDialog()
            If fNeuOVorh.DialogResult = DialogResult.Cancel Then
                Exit Sub
            Else
                bNeueSchaetzung = fNeuOVorh.NeueSchaetzung
            End If
        End If

        If bNeueSchaetzung Then
            ' The target handlers are called directly with Nothing for sender and event args.
            mnuAusLVsInNeueSchaetzung_Click(Nothing, Nothing)
        Else
            mnuAusLVsInBestehendeSchaetzung_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The context-menu entry only forwards to the main menu handler for removing comparison
    ''' projects.
    ''' </summary>
    Private Sub popmnuVergleichsprojekteEntfernen_Click(sender As System.Object, e As EventArgs) Handles popmnuVergleichsprojekteEntfernen.Click
        mnuVergleichsprojekteEntfernen_Click(Nothing, Nothing)
    End Sub


    Private Sub mnuAusMDIDatei_Click(sender As System.Object, e As EventArgs) Handles mnuAusMDIDatei.Click
        MDIImportSchaetzung()

    End Sub


    ''' <summary>
    ''' Asks for an MDI file and imports it into the current project as a new estimate. With no
    ''' current project, nothing is shown. doTheMDIImport returns the new estimate's index, and only
    ''' a value above zero leads to the tree view and permission updates. Every error inside the
    ''' Try, including a tree node that cannot be found, is shown in a message box.
    ''' </summary>
    Public Sub MDIImportSchaetzung()
        Dim curProjekt As cKoProjekt = KoProjektAktuell
        If curProjekt IsNot Nothing Then
            Dim MDIDatei As String

            OFDialog.Title = Trt("Auswahl der MDI-Datei für Schätzungsimport")
            OFDialog.Multiselect = False
            OFDialog.CheckPathExists = True
            OFDialog.CheckFileExists = True
            ' The pattern accepts any file extension that begins with .mdi.
            OFDialog.Filter = "MDI Dateien (*.mdi)|*.mdi*"
            ' The file name is cleared before the dialog opens, and the dialog result is not read.
            ' A cancelled dialog therefore leaves an empty name, and the check below skips the
            ' import.
            OFDialog.FileName = ""
            OFDialog.ShowDialog()

            MDIDatei = OFDialog.FileName.Trim
            If MDIDatei <> "" Then
                Try
                    ' The cursor animation starts inside the Try, so the Finally block always ends
                    ' it, even when the import throws.
                    StartCursorAnimation(False)
                    Dim iIdxNeueSchaetzung As Integer = doTheMDIImport(MDIDatei, curProjekt)
                    If iIdxNeueSchaetzung > 0 Then
                        ' Estimates are stored in KoBKBNetCol under "K" followed by their index.
                        ' An import that returns 3 is therefore looked up as "K3" and made the
                        ' current estimate.
                        Dim selKoBKBNetString As String = "K" & iIdxNeueSchaetzung
                        curProjekt.KoBKBNetAktuell = curProjekt.KoBKBNetCol(selKoBKBNetString)

                        '2. ersthier den Treeview aktualisieren
                        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                        ' The AfterSelect handler is detached while the project node is selected,
                        ' so this selection does not run tvProjekte_AfterSelect. Find(...)(0)
                        ' throws when no node has key "P" plus the ID, and the Catch below reports
                        ' it.
                        tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & curProjekt.ID, False)(0)

                        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        ' When the project now holds one or two estimates, a child node keyed "K"
                        ' plus the project ID is added under the project node.
                        If curProjekt.KoBKBNetCol.Count = 1 Or curProjekt.KoBKBNetCol.Count = 2 Then
                            tvProjekte.SelectedNode.Nodes.Add("K" & curProjekt.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                        End If
                        ' The project node is selected again, this time with the handler attached,
                        ' so tvProjekte_AfterSelect runs for it. The collapse and expand that
                        ' follow rebuild its visible children.
                        tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & curProjekt.ID, False)(0)
                        tvProjekte.SelectedNode.Collapse()
                        tvProjekte.SelectedNode.Expand()
                        If curProjekt.KoBKBNetAktuell IsNot Nothing Then
                            If KoProjektAktuell IsNot Nothing Then
                                If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                                    ' The permission object is the project number plus ".BP3KS".
                                    ' For project number 4711, the object is "4711.BP3KS".
                                    Dim sBerechtigungsArt As String = "KS"
                                    Dim sBerechtigungsObjekt As String = KoProjektAktuell.ProNr & ".BP3KS"
                                    ' The permissions are first set for the logged-in user. The
                                    ' dictionary copy is then updated with the same flags, and
                                    ' finally VererbeBerechtigung is called for the same kind and
                                    ' object.
                                    SetBerechtigungen(lLoggedInUserId, sBerechtigungsArt, sBerechtigungsObjekt, True, True, True, False) 'Berechtigungen setzen
                                    SetBerechtigungenInDic(sBerechtigungsArt, sBerechtigungsObjekt, True, True, True, Nothing)    'Dic aktualisieren
                                    VererbeBerechtigung(sBerechtigungsArt, sBerechtigungsObjekt)
                                End If
                            End If
                            ' The handler is detached again while the "X" node for the estimate's
                            ' NachLBoderDIN value is selected. Only the final selection of the
                            ' estimate node, keyed as built above, runs with the handler attached.
                            RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & curProjekt.KoBKBNetAktuell.NachLBoderDIN, False)(0)
                            AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                            tvProjekte.SelectedNode.Expand()
                            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(selKoBKBNetString, False)(0)
                        End If
                    End If

                Catch ex As Exception
                    ' The message names this method before the exception text, so the failing step
                    ' can be traced. The cursor is still restored in Finally.
                    MsgBox("MDIImportSchaetzung:" & vbCrLf & ex.Message, vbInformation + vbSystemModal, "KPL")

                Finally
                    EndCursorAnimation()

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the current project's number when a project is loaded, then hands control to
    ''' BeendenToolStripMenuItem_Click with no sender or event args.
    ''' </summary>
    Private Sub btnCallProjektverwaltung_Click(sender As Object, e As EventArgs) Handles btnCallProjektverwaltung.Click
        Dim sProNr As String = ""

        If KoProjektAktuell IsNot Nothing Then
            sProNr = KoProjektAktuell.ProNr
        End If

        BeendenToolStripMenuItem_Click(Nothing, Nothing)

    End Sub
End Class
