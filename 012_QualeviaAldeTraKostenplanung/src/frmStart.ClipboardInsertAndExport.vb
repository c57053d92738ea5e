' Pastes clipboard text down one column of the detail grid, exports the active grid through
' C1FlexExportieren, forwards cut/copy/paste menu clicks to the toolbar handlers, and builds a
' DIN81 cost estimate from a DIN93, DIN06 or DIN18 estimate. For the detail-grid export, a helper
' ZEILENART column is added and the GPSCHAETZ header gets " Netto" or " Brutto" appended. Both
' changes are undone after the export call. Pasting and tree reselection detach grid or tree event
' handlers around programmatic changes and reattach them afterwards. The DIN81 path creates,
' copies, extends and then recalculates the new estimate in that fixed order.
#Region "Imports"

Imports BauPortalWSDropDown_Net
Imports BPDB_Prog_Funktionen
Imports BPMassen_NET
Imports C1.C1Excel
Imports C1.Win
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports OleDbStandIn
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions
Imports C1.C1Excel.Import
Imports BPDB_Prog_Funktionen.cBPDBError
Imports BPDB_Prog_Funktionen_C1FlexGrid
Imports System.Media
Imports System.Security.Principal
Imports Kostenplanung.Kostenplanung.ModKoFunc

#End Region

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Writes clipboard lines into the current column of C1FlexGridClassicDetail, one line per
    ''' visible row, starting at the selection's top row. The first tab-separated field of each line
    ''' is the value written. It acts only when the grid is the target, the selection mode is free
    ''' and the selection is a single column.
    ''' </summary>
    Private Sub TryClipboardInsert()
        Dim oFlex As C1FlexGridClassic
        Dim oObject As System.Object

        Dim oGetInnerTextBoxParent As Control
        Dim oActiveTextBox As TextBox

        Dim oClipboardData() As String
        Dim oClipboardzeilen() As String
        Dim bFlagBreak As Boolean

        Dim oActiveControl As Control

        Dim oCheckFormatted As Control

        Dim sBearbeitungsZeilenArt As String


        ' If no active control is found, the detail grid is still used as the paste target.
        oActiveControl = GetAbsolutAktiveControl(Me)
        If IsNothing(oActiveControl) OrElse oActiveControl.Name.ToUpper = "C1FlexGridClassicDetail".ToUpper Then
            With Me.C1FlexGridClassicDetail
                If .SelectionMode = SelModeSettings.flexSelectionFree Then
                    Dim sel As CellRange = .Selection
                    If .Selection.IsValid AndAlso sel.RightCol = sel.LeftCol Then
                        ' Requires a cursor row above 0, a selection end row of at least 2, a
                        ' column above 0 and one selected column (Col = ColSel).
                        If .Row > 0 And .RowSel > 1 AndAlso .Col > 0 And .ColSel > 0 AndAlso .Col = .ColSel Then
                            Dim sClipBoardText As String = Clipboard.GetText
                            If sClipBoardText = "" Then
                                Exit Sub
                            End If
                            ' Splitting with StringSplitOptions.None keeps empty entries, so a
                            ' trailing line break yields a final empty string that is processed
                            ' like any other line.
                            oClipboardData = sClipBoardText.Split(New String() {vbCrLf}, StringSplitOptions.None)
                            If oClipboardData.Length = 0 Then Exit Sub
                            Dim i As Integer = 0
                            Dim iSelTopRow As Integer = sel.TopRow
                            Dim iSelBottomRow As Integer = sel.BottomRow
                            ' With a single-row selection the target range runs to the last grid
                            ' row, so the clipboard fills downward until its lines run out.
                            ' Example: cursor on row 5 and 3 lines gives rows 5, 6 and 7, or later
                            ' rows if some are hidden.
                            If .Row = .RowSel Then
                                iSelBottomRow = .Rows - 1

                                ' Confirmation is asked only in the single-row case with more than
                                ' one line. The preview lists at most the first 10 lines and adds
                                ' "..." when there are more; for 12 lines it shows 10 lines and
                                ' "...".
                                If oClipboardData.Length > 1 Then
                                    Dim s As String = ""
                                    Dim j As Integer = 0
                                    For Each sVal As String In oClipboardData
                                        j += 1
                                        s += sVal + vbCrLf
                                        If j = 10 Then
                                            If oClipboardData.Length > 10 Then
                                                s += "..." + vbCrLf
                                            End If
                                            Exit For
                                        End If
                                    Next
                                    If MsgBox(Trt("Sollen die folgenden Werte aus der Zwischenablage übernommen werden?") + vbCrLf + vbCrLf + s, vbQuestion + vbSystemModal + vbYesNo, Trt("Zwischenablageinhalt übernehmen?")) = vbNo Then
                                        Exit Sub
                                    End If
                                End If

                            End If

                            ' i is the index of the next clipboard line. It advances only for
                            ' visible rows, so hidden rows neither receive a value nor consume a
                            ' line.
                            i = 0
                            For iRow As Integer = iSelTopRow To iSelBottomRow
                                ' check if !flex.RowHidden(iRow)
                                If Not .RowHidden(iRow) Then
                                    ' Ends the loop once every clipboard line has been consumed,
                                    ' even if selected rows remain.
                                    If i > oClipboardData.GetUpperBound(0) Then
                                        Exit For
                                    End If
                                    Dim sDataAusClipboard() As String
                                    ' Only field 0 of the tab split is used, so extra columns in a
                                    ' multi-column clipboard are ignored.
                                    sDataAusClipboard = oClipboardData(i).Split(New String() {vbTab}, StringSplitOptions.None)
                                    If sDataAusClipboard.Length > 0 Then
                                        'Gefundene Bearbeitungszeile nur berücksichtigen, wenn diese als bearbeitbare Spalte formatiert ist
                                        Dim sDaten As String
                                        sDaten = sDataAusClipboard(0)
                                        ' Only cells whose back color equals
                                        ' ModC1FlexNetC.entsperrFarbeFlex are written. A visible
                                        ' row with another color still consumes its clipboard
                                        ' line, because i is incremented outside this check.
                                        If .Cell(CellPropertySettings.flexcpBackColor, iRow, .Col).Equals(ModC1FlexNetC.entsperrFarbeFlex) Then
                                            ' Numeric text is written only into Decimal or Double
                                            ' columns. Non-numeric text is written only into
                                            ' untyped columns or columns of any other type.
                                            ' Numeric text aimed at an untyped or non-numeric
                                            ' column is skipped, and so is non-numeric text aimed
                                            ' at a Decimal or Double column.
                                            If IsNumeric(sDaten) Then
                                                If Not IsNothing(.ColumnCollection(.Col).DataType) AndAlso (.ColumnCollection(.Col).DataType.Equals(GetType(Decimal)) Or .ColumnCollection(.Col).DataType.Equals(GetType(Double))) Then
                                                    ' BeforeEdit and AfterEdit are detached so the
                                                    ' TextMatrix write does not raise the grid's edit
                                                    ' events. flexDetailAfterEdit is then called
                                                    ' directly for that cell, and both handlers are
                                                    ' reattached afterwards.
                                                    RemoveHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit
                                                    RemoveHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit

                                                    .TextMatrix(iRow, .Col) = sDaten
                                                    flexDetailAfterEdit(iRow, .Col, False, False)
                                                    AddHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit
                                                    AddHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit
                                                End If
                                            Else
                                                ' An untyped column accepts the non-numeric value as
                                                ' text.
                                                If IsNothing(.ColumnCollection(.Col).DataType) Then

                                                    RemoveHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit
                                                    RemoveHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit

                                                    .TextMatrix(iRow, .Col) = sDaten
                                                    flexDetailAfterEdit(iRow, .Col, False, False)
                                                    AddHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit
                                                    AddHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit

                                                ElseIf Not (.ColumnCollection(.Col).DataType.Equals(GetType(Decimal)) Or .ColumnCollection(.Col).DataType.Equals(GetType(Double))) Then

                                                    RemoveHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit
                                                    RemoveHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit

                                                    .TextMatrix(iRow, .Col) = sDaten
                                                    flexDetailAfterEdit(iRow, .Col, False, False)
                                                    AddHandler Me.C1FlexGridClassicDetail.BeforeEdit, AddressOf Me.C1FlexGridClassicDetail_BeforeEdit
                                                    AddHandler Me.C1FlexGridClassicDetail.AfterEdit, AddressOf Me.C1FlexGridClassicDetail_AfterEdit

                                                End If
                                            End If

                                        End If
                                    End If
                                    ' Reached for every visible row that had a clipboard line,
                                    ' whether or not a value was written.
                                    i += 1

                                End If
                            Next


                        End If
                    End If
                End If

            End With
        End If

    End Sub
    ''' <summary>
    ''' Looks for the innermost focused control by following ContainerControl.ActiveControl downward
    ''' and exports the grid found there. With no grid in focus, it falls back to the grid of the
    ''' current view. Each step first sets sErrMSG, so the Catch can report which step failed.
    ''' </summary>
    Private Sub mnuExportierenNach_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportierenNach.Click


        Dim oTopCtrl As System.Windows.Forms.Control = Me.ActiveControl

        Dim bActiveIsC1FlexGridClassic As Boolean
        Dim sErrMSG As String

        Dim oActiveControl As System.Windows.Forms.Control

        Dim sKey As String
        Dim sExportFileQuerverweis As String


        Try

            bActiveIsC1FlexGridClassic = False
            sErrMSG = ""
            sErrMSG = "No Active Control"
            ' VorgangsNr from C1FlexGridClassicDetail
            ' vorgangsNamen zusammenstellen aus Node und C1FlexGridClassicDetail


            ' Find Active Control Handler siehe 
            While (Not oTopCtrl Is Nothing) AndAlso (oTopCtrl.Controls.Count > 0)
                ' The loop only continues while the current control has child controls. A grid
                ' without children therefore ends the loop before this test, which is why the type
                ' is checked again after the loop.
                If oTopCtrl.GetType Is GetType(C1FlexGridClassic) Then
                    bActiveIsC1FlexGridClassic = True
                End If

                ' Bedingung für verlassen!
                If bActiveIsC1FlexGridClassic Then
                    Exit While
                End If

                ' Descent stops at any control that is not a ContainerControl, because only those
                ' expose a nested ActiveControl.
                If Not TypeOf (oTopCtrl) Is ContainerControl Then Exit While
                oTopCtrl = CType(oTopCtrl, ContainerControl).ActiveControl
                If oTopCtrl Is Nothing Then
                    Exit While
                End If
            End While

            sErrMSG = "Find KoProjektAktuell"
            ' The export goes to the directory of the current project.
            Dim sDateiPfad As String = getProjektDirOfKoProjektAktuell()
            Dim sDocTitle As String = ""

            ' The title is the project number, "__", and either the estimate's display name
            ' (estimate view) or the selected tree node's text. Example: ProNr "100" and node text
            ' "Los A" give "100__Los A". If no node is selected, the resulting exception is
            ' reported with the step text "Find KoProjektAktuell".
            If bIsKostenschaetzungView Then
                sDocTitle = KoProjektAktuell.ProNr + "__" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN)
            Else
                sDocTitle = KoProjektAktuell.ProNr + "__" + tvProjekte.SelectedNode.Text
            End If

            sErrMSG = "GetType C1.Win.C1FlexGrid.Classic.C1FlexGridClassic"


            ' Check Active Control is C1FlexGrid!
            If (Not oTopCtrl Is Nothing) AndAlso (oTopCtrl.GetType Is GetType(C1FlexGridClassic)) Then

                oActiveControl = oTopCtrl
                ' Grid names are compared case-insensitively through ToUpper on both sides.
                If oActiveControl.Name.ToUpper = "C1FlexGridClassicDetail".ToUpper Then

                    sErrMSG = "Get C1.Win.C1FlexGrid.Classic C1FlexGridClassicDetail"

                    ' Export Flex Einträge nur für Vorgänge! relevant, nicht für Titelzeilen
                    ' the only way for a loop over data cells

                    Dim oSourceGrid As C1FlexGridClassic = CType(oActiveControl, C1FlexGridClassic)

                    ' Zeilenart hinzufügen
                    addSpalteZeilenartToFlex(oSourceGrid)
                    ' Netto Brutto
                    addNettoBruttoToSpalteGPSCHAETZ(oSourceGrid)


                    ' The helper column and header suffix were added just before this. They are
                    ' removed again after the export whatever the dialog returned, so the grid
                    ' returns to its previous layout.
                    Dim sFlagKplExport As String
                    ' Flag string passed to C1FlexExportieren, naming the required fields and the
                    ' KPL_REIMPORT special format. It is cleared when the user declines the
                    ' reimport format.
                    sFlagKplExport = "MUSSFELDER:NR;BEZEICHNUNG;GPSCHAETZ;ZEILENART|SONDERFORMAT:KPL_REIMPORT"

                    ' Defaults to No, so estimates by ELEMENTE are exported without the reimport
                    ' flag and without a question. Yes keeps the flag, No clears it, and Cancel
                    ' skips the export but still runs the cleanup.
                    Dim result As MsgBoxResult = MsgBoxResult.No
                    If Not (KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE) Then

                        result = MsgBox(Trt("Soll der Export für einen eventualen Kostenplanungs-Reimport erfolgen?"), vbYesNoCancel + vbSystemModal, Trt("Excel Export"))

                    End If
                    If result = MsgBoxResult.No Then
                        sFlagKplExport = ""
                    End If

                    If Not (result = MsgBoxResult.Cancel) Then
                        ' IIf returns Object, hence the ToString before concatenation.
                        sErrMSG = "C1FlexExportieren " + IIf(Not (sFlagKplExport = ""), "REIMPORT", "").ToString
                        Call C1FlexExportieren(Me, CType(oActiveControl, C1FlexGridClassic), sDateiPfad, sDocTitle, sFlagKplExport)
                    End If
                    removeSpalteZeilenartFromFlex(oSourceGrid)
                    removeNettoBruttoFromSpalteGPSCHAETZ(oSourceGrid)

                ElseIf oActiveControl.Name.ToUpper = "C1FlexGridClassicNachDINNR".ToUpper Then
                    sErrMSG = "Get C1.Win.C1FlexGrid.Classic C1FlexGridClassicNachDINNR C1FlexExportieren"
                    Call C1FlexExportieren(Me, CType(oActiveControl, C1FlexGridClassic), sDateiPfad, sDocTitle, "")
                ElseIf oActiveControl.Name.ToUpper = "C1FlexGridClassicVgl".ToUpper Then
                    sErrMSG = "Get C1.Win.C1FlexGrid.Classic C1FlexGridClassicVgl C1FlexExportieren"
                    Call C1FlexExportieren(Me, CType(oActiveControl, C1FlexGridClassic), sDateiPfad, sDocTitle, "")
                End If
            Else
                ' No focused grid: the estimate view exports the detail grid and the summary view
                ' exports the comparison grid. If neither view is active, nothing is exported.
                If bIsKostenschaetzungView Then
                    sErrMSG = "Get C1.Win.C1FlexGrid.Classic bIsKostenschaetzungView"
                    ' Export Flex Einträge nur für Vorgänge! relevant, nicht für Titelzeilen
                    ' the only way for a loop over data cells

                    Dim oSourceGrid As C1FlexGridClassic = Me.C1FlexGridClassicDetail

                    ' Zeilenart hinzufügen
                    addSpalteZeilenartToFlex(oSourceGrid)
                    ' Netto Brutto
                    addNettoBruttoToSpalteGPSCHAETZ(oSourceGrid)
                    Dim sFlagKplExport As String
                    sFlagKplExport = "MUSSFELDER:NR;BEZEICHNUNG;GPSCHAETZ;ZEILENART|SONDERFORMAT:KPL_REIMPORT"

                    Dim result As MsgBoxResult = MsgBoxResult.No
                    If Not (KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE) Then

                        result = MsgBox(Trt("Soll der Export für einen eventualen Kostenplanungs-Reimport erfolgen?"), vbYesNoCancel + vbSystemModal, Trt("Excel Export"))

                    End If
                    ' Unlike the focused-grid branch, No here also hides the ZEILENART column so
                    ' it is left out of the export. The column is removed afterwards either way.
                    If result = MsgBoxResult.No Then
                        sFlagKplExport = ""
                        If oSourceGrid.ColumnCollection.Contains("ZEILENART") Then
                            oSourceGrid.ColHidden(oSourceGrid.ColIndex("ZEILENART")) = True
                        End If

                    End If
                    If Not (result = MsgBoxResult.Cancel) Then
                        sErrMSG = "Get C1.Win.C1FlexGrid.Classic bIsKostenschaetzungView " + IIf(Not (sFlagKplExport = ""), "REIMPORT", "").ToString + _
                                    "C1FlexExportieren"""

                        Call C1FlexExportieren(Me, C1FlexGridClassicDetail, sDateiPfad, sDocTitle, sFlagKplExport)
                    End If
                    removeSpalteZeilenartFromFlex(oSourceGrid)
                    removeNettoBruttoFromSpalteGPSCHAETZ(oSourceGrid)

                ElseIf bIsZusammenfassungView Then
                    sErrMSG = "Get C1.Win.C1FlexGrid.Classic bIsZusammenfassungView C1FlexExportieren"

                    Call C1FlexExportieren(Me, C1FlexGridClassicVgl, sDateiPfad, sDocTitle, "")
                End If

            End If


        Catch ex As Exception
            ' Err.Description reflects the caught exception. The message shows it together with
            ' the last step recorded in sErrMSG.
            MsgBox(Err.Description + vbLf + sErrMSG, MsgBoxStyle.Exclamation, "mnuExportierenNach")
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Adds a ZEILENART column, or reuses an existing one, and fills it for each data row. Each
    ''' row's RowData is used as the key into KoBKBNetDetailCol. Rows not found there and rows with
    ''' Kennung "DINNR" are left untouched. Nothing happens without a current project and estimate.
    ''' </summary>
    Private Sub addSpalteZeilenartToFlex(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)

        ' add col ZEILENART to PARflex
        If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then

            Dim oKoBRK As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

            Dim oCol As C1.Win.C1FlexGrid.Column = Nothing
            If Not parFlex.ColumnCollection.Contains("ZEILENART") Then
                oCol = parFlex.ColumnCollection.Add()
                oCol.Name = "ZEILENART"
                ' The header text goes into the last fixed row. With FixedRows = 1 this is row 0.
                oCol(parFlex.FixedRows - 1) = "Zeilenart"
            Else
                oCol = parFlex.ColumnCollection("ZEILENART")
            End If

            With parFlex
                Dim s As String
                Dim sZeilenart As String

                ' start fixedRows Index
                For i As Integer = .FixedRows To .Rows - 1
                    ' Every data row needs RowData, since ToString is called on it directly.
                    s = .RowData(i).ToString
                    sZeilenart = ""
                    If oKoBRK.KoBKBNetDetailCol.Contains(s) Then

                        Dim cKBKBD As cKoBKBNetDetail = CType(oKoBRK.KoBKBNetDetailCol(s), cKoBKBNetDetail)

                        If cKBKBD.Kennung <> "DINNR" Then

                            ' Maps the Kennung values PRONR, LOSNR, BAUNR and POSNR to PRO, LOS,
                            ' BT and POS. Any other Kennung except DINNR writes an empty string.
                            Select Case cKBKBD.Kennung
                                Case "PRONR"
                                    sZeilenart = "PRO"
                                Case "LOSNR"
                                    sZeilenart = "LOS"
                                Case "BAUNR"
                                    sZeilenart = "BT"
                                Case "POSNR"
                                    sZeilenart = "POS"
                            End Select

                            oCol(i) = sZeilenart
                        End If

                    End If
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Appends " Brutto" or " Netto" to the GPSCHAETZ header in the last fixed row, depending on
    ''' the estimate's BruttoFlag. Example: "Gesamt" becomes "Gesamt Brutto". Each call appends
    ''' again, so calls must be paired with removeNettoBruttoFromSpalteGPSCHAETZ.
    ''' </summary>
    Private Sub addNettoBruttoToSpalteGPSCHAETZ(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)

        If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then

            Dim oKoBRK As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell


            Dim bIstBrutto As Boolean = oKoBRK.BruttoFlag
            Dim sNettoBrutto As String = IIf(bIstBrutto, "Brutto", "Netto").ToString

            If parFlex.ColumnCollection.Contains("GPSCHAETZ") Then
                Dim col As C1.Win.C1FlexGrid.Column = parFlex.ColumnCollection("GPSCHAETZ")
                Dim s As String = col(parFlex.FixedRows - 1).ToString
                s = s + " " + sNettoBrutto

                col(parFlex.FixedRows - 1) = s
            End If

        End If
    End Sub
    ''' <summary>
    ''' Removes the whole column, values included. Does nothing if the column is absent.
    ''' </summary>
    Private Sub removeSpalteZeilenartFromFlex(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)

        If parFlex.ColumnCollection.Contains("ZEILENART") Then
            parFlex.ColumnCollection.Remove("ZEILENART")
        End If


    End Sub
    ''' <summary>
    ''' Strips every occurrence of Netto/Brutto in mixed case and in upper case from the GPSCHAETZ
    ''' header and trims the result. "Gesamt Netto" becomes "Gesamt". A word already in the header
    ''' before the append is removed as well.
    ''' </summary>
    Private Sub removeNettoBruttoFromSpalteGPSCHAETZ(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)

        If parFlex.ColumnCollection.Contains("GPSCHAETZ") Then

            Dim col As C1.Win.C1FlexGrid.Column = parFlex.ColumnCollection("GPSCHAETZ")
            Dim s As String = col(parFlex.FixedRows - 1).ToString

            s = s.Replace("Netto", "").Trim
            s = s.Replace("Brutto", "").Trim

            s = s.Replace("NETTO", "").Trim
            s = s.Replace("BRUTTO", "").Trim

            col(parFlex.FixedRows - 1) = s
        End If


    End Sub


#Region "Tastenkombo Steuerung"
    ' See also ESC Function from DETAIL CONTROL

    Private Sub popmnuMassenberechnung_Click(sender As System.Object, e As System.EventArgs) Handles popmnuMassenberechnung.Click
        ' Moves the cursor to the MENGEKZ column and reuses the grid's double-click handler with
        ' Nothing arguments. This runs only when a data row is current.
        With C1FlexGridClassicDetail
            If .Row > 0 And .Rows > 1 Then
                .Col = .ColIndex("MENGEKZ")
                Call C1FlexGridClassicDetail_DoubleClick(Nothing, Nothing)
            End If
        End With
    End Sub
    ''' <summary>
    ''' These menu items forward to the toolbar button handlers with Nothing sender and args, so
    ''' those handlers must not rely on their arguments.
    ''' </summary>
    Private Sub popmnuAusschneiden_Click(sender As System.Object, e As System.EventArgs) Handles popmnuAusschneiden.Click
        Call AusschneidenToolStripButton_Click(Nothing, Nothing)
    End Sub
    Private Sub popmnuKopieren_Click(sender As System.Object, e As System.EventArgs) Handles popmnuKopieren.Click
        Call KopierenToolStripButton_Click(Nothing, Nothing)
    End Sub
    Private Sub popmnuEinfuegen_Click(sender As System.Object, e As System.EventArgs) Handles popmnuEinfuegen.Click
        Call EinfuegenToolStripButton_Click(Nothing, Nothing)
    End Sub
    Private Sub mnuAusschneiden_Click(sender As System.Object, e As System.EventArgs) Handles mnuAusschneiden.Click
        Call AusschneidenToolStripButton_Click(Nothing, Nothing)
    End Sub
    Private Sub mnuKopieren_Click(sender As System.Object, e As System.EventArgs) Handles mnuKopieren.Click
        Call KopierenToolStripButton_Click(Nothing, Nothing)
    End Sub
    Private Sub mnuEinfuegen_Click(sender As System.Object, e As System.EventArgs) Handles mnuEinfuegen.Click
        Call EinfuegenToolStripButton_Click(Nothing, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Only a DIN93, DIN06 or DIN18 estimate is converted. After the conversion, the project tree
    ''' is reselected down to the new estimate's node.
    ''' </summary>
    Private Sub popmnuErstelleSchaetzungNachDIN27681_Click(sender As System.Object, e As System.EventArgs) Handles popmnuErstelleSchaetzungNachDIN27681.Click
        If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            Dim oKoBKBNetQuelle As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            If oKoBKBNetQuelle.NachLBoderDIN = "DIN93" Or oKoBKBNetQuelle.NachLBoderDIN = "DIN06" Or oKoBKBNetQuelle.NachLBoderDIN = "DIN18" Then
                Dim oKoBKBNetNeu As cKoBKBNet = Nothing
                Try
                    StartCursorAnimation(False)
                    ' erstelleSchaetzungDIN81 catches its own exceptions, so this message appears
                    ' only for failures outside that function's Try.
                    oKoBKBNetNeu = erstelleSchaetzungDIN81(oKoBKBNetQuelle)
                Catch ex As Exception
                    MsgBox("popmnuErstelleSchaetzungNachDIN27681_Click:" + Trt("Es ist ein Fehler beim erstellen der Schätzung nach DIN276 '81 aus einer Schätzung nach DIN276 '06 aufgetreten!"), vbCritical + vbSystemModal, Trt("Fehler beim 'Erstellen einer Schätzung nach DIN276 81'"))
                Finally
                    EndCursorAnimation()
                End Try

                ' Tree navigation requires the project node keyed "P" plus the project ID to
                ' exist.
                If Not oKoBKBNetNeu Is Nothing AndAlso Not tvProjekte.Nodes("P" & oKoBKBNetNeu.KoProjektParent.ID) Is Nothing Then
                    KoProjektAktuell = oKoBKBNetNeu.KoProjektParent
                    ' AfterSelect is detached while the project node is selected programmatically,
                    ' so tvProjekte_AfterSelect does not run for this intermediate selection.
                    RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    tvProjekte.SelectedNode = tvProjekte.Nodes("P" & KoProjektAktuell.ID)
                    AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    ' A node without children gets a "K" plus project ID child. Collapse followed
                    ' by Expand then re-expands the node afresh.
                    If tvProjekte.SelectedNode.Nodes.Count = 0 Then
                        tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                    End If
                    tvProjekte.SelectedNode.Collapse()
                    tvProjekte.SelectedNode.Expand()
                    If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        Dim sKey As String
                        Dim sNachLBoderDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                        sKey = "K" & KoProjektAktuell.KoBKBNetAktuell.ID
                        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        ' Selects the direct child keyed "X" plus the estimate's NachLBoderDIN,
                        ' for example "XDIN81", with AfterSelect detached. Find(...)(0) requires
                        ' that such a node exists after the expand.
                        tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoderDIN, False)(0)
                        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        tvProjekte.SelectedNode.Expand()
                        ' This final selection of the "K" plus estimate ID node happens with
                        ' AfterSelect attached, so tvProjekte_AfterSelect runs for it.
                        tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(sKey, False)(0)
                    End If
                End If
            End If
        End If
    End Sub

    Private Function erstelleSchaetzungDIN81(parBKBNetQuelle As cKoBKBNet) As cKoBKBNet
        Dim oKoBKBNetNeu As cKoBKBNet = Nothing

        If parBKBNetQuelle Is Nothing Then
            Return oKoBKBNetNeu
        End If
        If Not (parBKBNetQuelle.NachLBoderDIN = "DIN93" Or parBKBNetQuelle.NachLBoderDIN = "DIN06" Or parBKBNetQuelle.NachLBoderDIN = "DIN18") Then
            Return oKoBKBNetNeu
        End If

        Dim oKoProjekt As cKoProjekt = parBKBNetQuelle.KoProjektParent
        If oKoProjekt Is Nothing Then
            Return oKoBKBNetNeu
        End If

        Dim oKoBKBNetZiel As cKoBKBNet = Nothing
        Try
            ' The new estimate takes over the source's BruttoFlag, Waehrung and MWStLosBauFre.
            oKoProjekt.neuKostenschaetzung("DIN81", "", parBKBNetQuelle.BruttoFlag, parBKBNetQuelle.Waehrung, parBKBNetQuelle.MWStLosBauFre, 0, True)
            ' The target is read from KoBKBNetAktuell, so this relies on neuKostenschaetzung
            ' making the new estimate current.
            oKoBKBNetZiel = oKoProjekt.KoBKBNetAktuell
            oKoBKBNetZiel.Laden()
            Dim bOption1 As Boolean = True
            Dim bOption2 As Boolean = False
            Dim bOption3 As Boolean = False
            oKoProjekt.copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(parBKBNetQuelle, oKoBKBNetZiel, bOption1, bOption2, bOption3, False)
            oKoBKBNetZiel.Laden()
            ' Recalculation is suppressed while the two addDIN81_KGs calls run. It is re-enabled
            ' before NewCalcAll explicitly recalculates both columns.
            oKoBKBNetZiel.bNoNewCalc = True
            addDIN81_KGs(parBKBNetQuelle, oKoBKBNetZiel, "GPSCHAETZ")
            addDIN81_KGs(parBKBNetQuelle, oKoBKBNetZiel, "GPBUDGET")
            oKoBKBNetZiel.bNoNewCalc = False
            oKoBKBNetZiel.NewCalcAll("GPSCHAETZ", False)
            oKoBKBNetZiel.NewCalcAll("GPBUDGET", False)
        Catch ex As Exception
            MsgBox("erstelleSchaetzungDIN81: " + Trt("Es ist ein Fehler beim erstellen der Schätzung nach DIN276 '81 aus einer Schätzung nach DIN276 '06 aufgetreten!"), vbCritical + vbSystemModal, Trt("Fehler beim 'Erstellen einer Schätzung nach DIN276 81'"))
        End Try

        oKoBKBNetNeu = oKoBKBNetZiel
        Return oKoBKBNetNeu
    End Function


End Class
