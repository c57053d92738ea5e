' Handles the factor (quantity) calculation for rows of the element detail grid, and the
' master-text browser, for the elements form. The context menu checks that the current row's
' factor cell is not locked, then MassenCall creates the quantity component once and loads the
' quantities for that row's detail. The component answers through events. MassenChangePos moves
' the grid row, MassenSaved writes the factor into the grid and the detail, then recalculates,
' saves and refreshes, and MassenFocusBack reactivates this form. These handlers may arrive off
' the UI thread, so row moves and activation are sent back to it with Invoke. Selecting a text tab
' moves the shared history checkbox and text box onto that tab's panel.
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports BPCoreLib

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

#Region "Delegates"
    Private Delegate Sub TakeEleKatNETElementsDetail(ByVal parXML As String, ByVal parStrElementeQuelle As String)
    Private Delegate Sub SetFocusDelegate()
    Private Delegate Sub SettxtELERootEPTextDelegate(ByVal parELERootEPText As String)
    Private Delegate Sub AddStammtextPositions()
    Private Delegate Sub refresh_flexDelegate()
    Public Delegate Sub BeforeElementChangedEventHandler(ByVal sender As Object, ByVal parOldElementRoot As cKoBKBNetDetail, ByVal parNewElementRoot As cKoBKBNetDetail)
    Public Delegate Sub EventDoDBDKostenelementeEventHandler(ByVal sender As Object, ByVal parDBDElement As cKoBKBNetDetail)
    Public Delegate Sub MoveToPrevNextElementInSchaetzungEventHandler(ByVal sender As Object, ByVal parDirection As String)
    Public Delegate Sub SaveButtonClickedEventHandler(ByVal sender As Object, ByVal parElementRoot As cKoBKBNetDetail)
    Private Delegate Sub StammtextPositionenAddedEventHandler()
#End Region



#Region "Massendefinition"


    '*****************************************************************************************************
    '! Methode: MassenChangePos
    '! Beschreibung: Haldefinitionen neuer Index, NR
    '*****************************************************************************************************
    Private Delegate Sub MassenChangePosDelegate(ByVal parId As Integer,
                                                 ByVal parPosNr As String,
                                                 ByVal parVorwaerts As Boolean,
                                                 ByVal parRueckwaerts As Boolean)
    ''' <summary>
    ''' Runs on the UI thread, re-entering through Invoke if needed, and applies three optional
    ''' steps in order: a one-row step, a jump to the row for the detail ID, and a search for the
    ''' position number. Each later step overrides the earlier ones. If both direction flags are
    ''' set, PREV wins because it is assigned second. Example: with Row 5 of 10, forward gives Row
    ''' 6, while on the last row (9) it stays put.
    ''' </summary>
    Private Sub MassenChangePos(ByVal parId As Integer,
                                ByVal parPosNr As String,
                                ByVal parVorwaerts As Boolean,
                                ByVal parRueckwaerts As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New MassenChangePosDelegate(AddressOf MassenChangePos), parId, parPosNr, parVorwaerts, parRueckwaerts)
        Else
            Dim strRichtung As String = ""

            If parVorwaerts Then strRichtung = "NEXT"
            If parRueckwaerts Then strRichtung = "PREV"

            If strRichtung <> "" Then
                With C1FlexRootElementDetail
                    Select Case strRichtung
                        Case "NEXT"
                            ' .Rows - 1 is the last row index. Stepping never leaves the data rows
                            ' or lands on a fixed header row.
                            If .Row < .Rows - 1 Then
                                .Row += 1
                            End If
                        Case "PREV"
                            If .Row > .FixedRows Then
                                .Row -= 1
                            End If
                    End Select
                End With
            End If


            If parId > 0 Then
                With C1FlexRootElementDetail
                    ' This is the same "D" plus detail ID lookup that MassenSaved uses to find a
                    ' row.
                    Dim lRow As Integer = .FindRow("D" & parId.ToString)

                    ' A result outside the data rows, such as a not-found result, leaves the
                    ' current row unchanged.
                    If lRow >= .FixedRows And lRow <= .Rows - 1 Then
                        .Row = lRow
                    End If
                End With
            End If

            If parPosNr <> "" Then
                With C1FlexRootElementDetail
                    ' The search runs in the NR column, starting at the row already selected by
                    ' the earlier steps.
                    Dim lRow As Integer = .FindRow(parPosNr, .Row, .get_ColIndex("NR"), True)

                    If lRow >= .FixedRows And lRow <= .Rows - 1 Then
                        .Row = lRow
                    End If
                End With
            End If
        End If
    End Sub
    Private Sub clsMassen_MassenClosed()
        ' MassenCall clears this flag before opening the quantity form, so it means the form has
        ' closed since the last call.
        bMassenClosed = True
    End Sub
    Private Sub clsMassen_MassenFocusBack(ByRef lHWND_MassenFenster As Integer)
        ' SetFocus runs on a new thread and marshals itself back with Invoke, so this handler
        ' returns to the quantity component without waiting for the activation.
        Dim thrSetFocus As New Thread(AddressOf SetFocus)
        thrSetFocus.Start()
    End Sub
    ''' <summary>
    ''' Finds the row for the component's lIdVon and writes the flag and sum into the grid and the
    ''' detail. Only when the rounded factor changed, or quantities are in use, does it recompute
    ''' EP, save and recalculate. The grid shows the unrounded sum formatted to three decimals,
    ''' while the detail stores it rounded to three decimals, with midpoints rounded away from zero.
    ''' </summary>
    Private Sub clsMassen_MassenSaved(ByRef dMassenSumme As Double, ByRef bMitMassen As Boolean)
        Try
            With C1FlexRootElementDetail
#If DEBUG Then
                MsgBox("clsMassen_MassenSaved, " & dMassenSumme)
#End If
                'Massen sichern
                Dim nRow As Double = .FindRow("D" & clsMassen.lIdVon)
                Dim iUniqueId As String = .get_RowData(nRow)
                Dim KoBKBNetDetail As cKoBKBNetDetail
                KoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(iUniqueId)
                .set_TextMatrix(nRow, .get_ColIndex("ELEFAKTORKZ"), bMitMassen.ToString)
                .set_TextMatrix(nRow, .get_ColIndex("ELEFAKTOR"), dMassenSumme.ToString("#,###,###,##0.000"))
                KoBKBNetDetail.ELEFaktorKZ = bMitMassen
                Dim dOldELEFaktor As Double = KoBKBNetDetail.ELEFaktor
                KoBKBNetDetail.ELEFaktor = Math.Round(dMassenSumme, 3, MidpointRounding.AwayFromZero)
                Dim dCurrELEFaktor As Double = KoBKBNetDetail.ELEFaktor
                If dOldELEFaktor <> dCurrELEFaktor OrElse bMitMassen Then
#If DEBUG Then
                    MsgBox("clsMassen_MassenClosed, Preise neu berechnen", MsgBoxStyle.SystemModal, "clsMassen_MassenClosed")
#End If
                    ' EP is the factor times the element price. Example: a factor of 2.5 and an
                    ' ELEPreis of 40 give an EP of 100.
                    KoBKBNetDetail.EP = CDec(KoBKBNetDetail.ELEFaktor * KoBKBNetDetail.ELEPreis)
                    KoBKBNetDetail.WertChanged = True
                    KoBKBNetDetail.Speichern()
                    doNewCalc(KoBKBNetDetail)

                    ' The grid refresh runs on its own thread, so this event handler does not wait
                    ' for it.
                    Dim thrRefreshFlex As New Threading.Thread(AddressOf refresh_flex)
                    thrRefreshFlex.Start()
#If DEBUG Then
                Else
                    MsgBox("Neu berechnet nicht ", MsgBoxStyle.SystemModal, "clsMassen_MassenClosed")
                    MsgBox("Neuberechnet nicht", MsgBoxStyle.SystemModal, "")
#End If
                End If

            End With

        Catch EX As Exception
            ' Every error shows a message; in design mode the message names this handler.
            If IsDesignNET() Then
                MsgBox("clsMassen_MassenSaved Exception: " & EX.Message, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "frmElemente (Faktorberechnung)")
            Else
                MsgBox(Trt("Die Massen und der Faktor konnten nicht gespeichert werden!") & vbCrLf & EX.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, Trt("Faktorberechnung"))
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Calls itself again through Invoke when on a worker thread, and activates the form only while
    ''' it is visible.
    ''' </summary>
    Private Sub SetFocus()
        If Me.InvokeRequired Then
            Me.Invoke(New SetFocusDelegate(AddressOf SetFocus))
        Else
            If Visible Then
                Me.Activate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves pending quantity changes before hiding the form, so hiding does not leave them
    ''' unwritten. It does nothing if the component was never created.
    ''' </summary>
    Private Sub MassenHide()
        If clsMassen IsNot Nothing Then
            If clsMassen.bMasChanged Then
                clsMassen.Save(True)
            End If
            clsMassen.bHide()
        End If
    End Sub


#End Region

#Region "eleTexteMenuKlick"

    ''' <summary>
    ''' Faktorberechnung mit oder ohne Massen durchführen und Element mit Ergebnis speichern
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub popmnuFaktorberechnungELEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles popmnuFaktorberechnungELEToolStripMenuItem.Click
#If Not DEBUG Then
        ' In release builds the body runs only when IsDesignNET and Kz_Entw are both true. In
        ' debug builds this If is compiled out and the body always runs.
        If IsDesignNET() AndAlso ModAllgTranNet.Kz_Entw Then
#End If
            With C1FlexRootElementDetail
                'Faktorunabhängiges Element
                If .get_Cell(CellPropertySettings.flexcpBackColor, .Row, .get_ColIndex("ELEFAKTOR")).Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                    MsgBox(Trt("Für die aktuelle Zeile ist keine Faktorberechnung möglich!"), vbInformation + vbSystemModal, Trt("Faktorberechnung"))
                    Exit Sub
                End If
            End With

            bMassenClosed = False
            Call MassenCall()
#If Not DEBUG Then
        End If
#End If
    End Sub
    ''' <summary>
    ''' The history checkbox and text box are shared by three panels. They are first detached from
    ''' every panel, then added to the panel on the selected tab and brought above its other
    ''' controls.
    ''' </summary>
    Private Sub TabControlTexte_Selected(sender As Object, e As EventArgs) Handles TabControlTexte.Selected
        Dim SelectedTab As TabPage = TabControlTexte.SelectedTab


        If SelectedTab IsNot Nothing Then

            Dim panelELE As Panel = Nothing

            If panelELETexteW.Controls.Contains(chkShowTextQuellenHistoryXML) Then panelELETexteW.Controls.Remove(chkShowTextQuellenHistoryXML)
            If panelELETexteW.Controls.Contains(txtTextQuellenHistory) Then panelELETexteW.Controls.Remove(txtTextQuellenHistory)

            If panelELETexteU.Controls.Contains(chkShowTextQuellenHistoryXML) Then panelELETexteU.Controls.Remove(chkShowTextQuellenHistoryXML)
            If panelELETexteU.Controls.Contains(txtTextQuellenHistory) Then panelELETexteU.Controls.Remove(txtTextQuellenHistory)

            If panelELEPosition.Controls.Contains(chkShowTextQuellenHistoryXML) Then panelELEPosition.Controls.Remove(chkShowTextQuellenHistoryXML)
            If panelELEPosition.Controls.Contains(txtTextQuellenHistory) Then panelELEPosition.Controls.Remove(txtTextQuellenHistory)

            If SelectedTab.Controls.Contains(panelELETexteW) Then
                panelELE = panelELETexteW

            ElseIf SelectedTab.Controls.Contains(panelELETexteU) Then
                panelELE = panelELETexteU

            ElseIf SelectedTab.Controls.Contains(panelELEPosition) Then
                panelELE = panelELEPosition

            End If


            panelELE.Controls.Add(chkShowTextQuellenHistoryXML)
            panelELE.Controls.Add(txtTextQuellenHistory)
            chkShowTextQuellenHistoryXML.BringToFront()
            txtTextQuellenHistory.BringToFront()
            ' Calling the handler with Nothing arguments updates the history display for its new
            ' panel, so that handler must not rely on sender or e.
            chkShowTextQuellenHistoryXML_CheckedChanged(Nothing, Nothing)

        End If
    End Sub


#End Region


#Region "Master texts and quantities"

    ''' <summary>
    ''' Creates the master-text browser on first use and joins its events: a selection put into
    ''' the clip table arrives through TakeData, the closing through Schliessen. It opens in the
    ''' database last used.
    ''' </summary>
    Private Sub StammtexteCreate()
        If clsStammtexte Is Nothing Then
            clsStammtexte = New bpClsStammtext.clsBpStamm32
            clsStammtexte.bMitUebernahme = True
            AddHandler clsStammtexte.TakeData, AddressOf clsStammtexte_TakeData
            AddHandler clsStammtexte.Schliessen, AddressOf clsStammtexte_Schliessen
        End If
        If clsClip Is Nothing Then clsClip = New bp_Runtime.bp_Clip()
        If LastStammtextDB <> "" Then clsStammtexte.sLvDbName = LastStammtextDB
    End Sub

    ''' <summary>
    ''' Opens the quantity form for the factor of the current row of the element, or moves the open
    ''' one to it. The factor's quantities are kept in the estimate's file under "KSELEFAKTOR" and
    ''' the row's detail ID; the form answers through the Massen* events, joined here.
    ''' </summary>
    Private Sub MassenCall()
        ' Exits quietly when there is no project or estimate, when the current row is a header or
        ' has no row data, or when its key is not in the detail collection.
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub
        With C1FlexRootElementDetail
            If .Row < .FixedRows OrElse .get_RowData(.Row) Is Nothing Then Exit Sub
            Dim sDetailKey As String = CStr(.get_RowData(.Row))
            If Not KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Contains(sDetailKey) Then Exit Sub
            Dim oDetail As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(sDetailKey), cKoBKBNetDetail)

            ' The component and its four handlers are set up only once, so calling again reuses it
            ' and does not attach the handlers twice.
            If clsMassen Is Nothing Then
                clsMassen = New bradaVel.bp_Massen
                AddHandler clsMassen.MassenChangePos, AddressOf clsMassen_MassenChangePos
                AddHandler clsMassen.MassenClosed, AddressOf clsMassen_MassenClosed
                AddHandler clsMassen.MassenFocusBack, AddressOf clsMassen_MassenFocusBack
                AddHandler clsMassen.MassenSaved, AddressOf clsMassen_MassenSaved
            End If
            clsMassen.HWND_ParentForm = Handle.ToInt32()
            clsMassen.sCaption = Trt("Faktorberechnung") & ": " & oDetail.Nr & " " & oDetail.Bezeichnung
            clsMassen.sPosNr = oDetail.Nr
            clsMassen.sWaehrung = KoProjektAktuell.KoBKBNetAktuell.Waehrung

            Dim sPfad As String = WinPfad("BKB", False)
            ' The file name is the project number with the extension BP3KS. For example, project
            ' number 4711 gives "4711.BP3KS".
            Dim sDatei As String = KoProjektAktuell.ProNr & ".BP3KS"
            Dim sKennVon As String = "KSELEFAKTOR"
            ' MassenSaved later finds its grid row through clsMassen.lIdVon, using the "D" plus ID
            ' key.
            Dim lIdVon As Integer = oDetail.ID
            Dim lLVIdInPro As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
            Dim lProId As Integer = KoProjektAktuell.ID
            clsMassen.NewFill(sPfad, sDatei, sKennVon, lIdVon, lLVIdInPro, lProId)
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Only the reference is dropped, so the next StammtexteCreate builds a new browser and joins
    ''' its events again.
    ''' </summary>
    Private Sub StammtexteDestroy()
        clsStammtexte = Nothing
    End Sub

End Class
