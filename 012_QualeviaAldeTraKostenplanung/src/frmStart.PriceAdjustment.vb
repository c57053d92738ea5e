' Adjusts the prices of the cost-estimate details shown in C1FlexGridClassicDetail, and collects
' detail IDs from that grid. doThePreisAnpassung takes its IDs from
' getSelectedObjectsOfGrid_GPSchaetzErrechnetFALSE and works on the details of
' KoProjektAktuell.KoBKBNetAktuell. For each one it finds a new unit price through getNewPreis,
' rounds it with doPreisrundung, rewrites the derived totals and the remark, and saves the detail.
' getIdxFaktor turns two quarter strings of the form "Q/YYYY" into a ratio of index values read
' from the BKB_IDX table. The net is recalculated once after the loop, over all rows or only over
' the saved details, and the grid is then refreshed.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Qualevia.ExportI.BPExportI
Imports Qualevia.CsvHelper
Imports Qualevia.Allgemein.DB
Imports System.Data.SqlClient
Imports System.Linq

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Returns the RowData of each selected row in the order SelectedRow reports them. It does not
    ''' check whether a detail exists for that ID.
    ''' </summary>
    Private Function getSelectedObjectsOfGridWYSIWYG() As Collection
        Dim RetCol As New Collection
        With C1FlexGridClassicDetail
            For i As Integer = 0 To .SelectedRows - 1
                RetCol.Add(.RowData(.SelectedRow(i)))
            Next
        End With
        Return RetCol
    End Function
    ''' <summary>
    ''' Collects the IDs of details whose GPSchaetz is 0 and whose GPSchaetzErrechnet is False. It
    ''' skips details with Kennung "PRONR" and row IDs missing from KoBKBNetDetailCol. The walk runs
    ''' from the last row up to the first non-fixed row, so the IDs come out in reverse grid order.
    ''' </summary>
    Private Function getNULLWerteObjects() As Collection
        Dim RetCol As New Collection
        With C1FlexGridClassicDetail
            For i As Integer = .Rows - 1 To .FixedRows Step -1
                'hier wird die ID drin gespeichert
                Dim hKoBKBNetDetailID As String = .RowData(i).ToString
                Dim aKoBKBNetDetail As cKoBKBNetDetail = Nothing
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Contains(hKoBKBNetDetailID) Then
                    aKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(hKoBKBNetDetailID)
                    If aKoBKBNetDetail.Kennung = "PRONR" Then
                    Else
                        If aKoBKBNetDetail.GPSchaetz = 0 And Not aKoBKBNetDetail.GPSchaetzErrechnet Then
                            RetCol.Add(hKoBKBNetDetailID)
                        End If
                    End If
                End If
            Next i
        End With
        Return RetCol
    End Function
    ''' <summary>
    ''' Returns the IDs of details that have a unit price or an estimated total (EP or GPSchaetz
    ''' non-zero) and whose GPSchaetzErrechnet is False. With parKompletteSchaetzung every non-fixed
    ''' row is checked, otherwise only the current selection. The grid row indices of the matches
    ''' come back through parRetRowIndexStringSepByKomma, comma-separated in the order found: rows
    ''' 4, 7 and 9 give "4,7,9", and no match gives an empty string.
    ''' </summary>
    Private Function getSelectedObjectsOfGrid_GPSchaetzErrechnetFALSE(parKompletteSchaetzung As Boolean, ByRef parRetRowIndexStringSepByKomma As String) As Collection
        Dim RetRowIndexStringSepByKomma As String = ""
        parRetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma

        Dim RetCol As New Collection
        ' Without a current project or net nothing is collected, and the caller gets an empty
        ' collection and an empty index string.
        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                Dim myKoBKBNetDetailColOfKalk As Hashtable = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol
                With C1FlexGridClassicDetail
                    If parKompletteSchaetzung Then
                        For i As Integer = .FixedRows To .Rows - 1
                            'hier wird die ID drin gespeichert
                            Dim hKoBKBNetDetailID As String = .RowData(i).ToString
                            If myKoBKBNetDetailColOfKalk.Contains(hKoBKBNetDetailID) Then
                                Dim aKoBKBNetDetail As cKoBKBNetDetail = myKoBKBNetDetailColOfKalk.Item(hKoBKBNetDetailID)
                                ' A detail with both EP and GPSchaetz at zero has no price to
                                ' adjust and is left out.
                                If aKoBKBNetDetail.GPSchaetz <> 0 OrElse aKoBKBNetDetail.EP <> 0 Then
                                    If Not aKoBKBNetDetail.GPSchaetzErrechnet Then
                                        RetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma & i & ","
                                        RetCol.Add(hKoBKBNetDetailID)
                                    End If
                                End If
                            End If
                        Next
                    Else
                        doCompleteSelectionBySelectionModeListBox()
                        ' In list-box and by-row mode the selected rows can be scattered, so they
                        ' are read one by one through SelectedRow. Any other mode is handled as
                        ' one contiguous block taken from GetSelection.
                        If .SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox Or .SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow Then
                            'bei SELECTIONMODELISTBOX werden alle Selektion-Meldungen in EINEN gemeinen Call umgewandelt
                            ' flexSelectionFree haben wir dann mehrere einzelne Selections
                            'SELECTIONBYROW
                            For I1 As Integer = 0 To .SelectedRows - 1
                                Dim hRowIndex As Integer = .SelectedRow(I1)
                                'hier wird die ID drin gespeichert
                                Dim hKoBKBNetDetailID As String = .RowData(hRowIndex).ToString
                                If myKoBKBNetDetailColOfKalk.Contains(hKoBKBNetDetailID) Then
                                    Dim aKoBKBNetDetail As cKoBKBNetDetail = myKoBKBNetDetailColOfKalk.Item(hKoBKBNetDetailID)
                                    If aKoBKBNetDetail.GPSchaetz <> 0 OrElse aKoBKBNetDetail.EP <> 0 Then
                                        If Not aKoBKBNetDetail.GPSchaetzErrechnet Then
                                            RetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma & hRowIndex & ","
                                            RetCol.Add(hKoBKBNetDetailID)
                                        End If
                                    End If
                                End If
                            Next I1

                        Else
                            doCompleteSelectionBySelectionModeFree()
                            'bei FREI kann man auch in die Fixrows selektieren .... 
                            Dim FirstRowSel As Integer = 0
                            Dim FirstColSel As Integer = 0
                            Dim LastRowSel As Integer = 0
                            Dim LastColSel As Integer = 0
                            'Anhang des Cursors ist immer: <ziel> - <Selekt zu Beginn der Selektion>
                            .GetSelection(FirstColSel, FirstRowSel, LastColSel, LastRowSel)
                            Dim myFirstRowSel As Integer = 0
                            Dim myLastRowSel As Integer = 0
                            ' The selection can be dragged upward, so its ends can arrive in
                            ' either order. The smaller of the first and third values that
                            ' GetSelection returns becomes the start, so the loop always counts
                            ' upward: values 12 and 5 give rows 5 to 12.
                            If FirstColSel <= LastColSel Then
                                myFirstRowSel = FirstColSel
                                myLastRowSel = LastColSel
                            Else
                                myFirstRowSel = LastColSel
                                myLastRowSel = FirstColSel
                            End If
                            For I1 As Integer = myFirstRowSel To myLastRowSel
                                Dim hRowIndex As Integer = I1
                                'hier wird die ID drin gespeichert
                                Dim hKoBKBNetDetailID As String = .RowData(hRowIndex).ToString
                                If myKoBKBNetDetailColOfKalk.Contains(hKoBKBNetDetailID) Then
                                    Dim aKoBKBNetDetail As cKoBKBNetDetail = myKoBKBNetDetailColOfKalk.Item(hKoBKBNetDetailID)
                                    If aKoBKBNetDetail.GPSchaetz <> 0 OrElse aKoBKBNetDetail.EP <> 0 Then
                                        If Not aKoBKBNetDetail.GPSchaetzErrechnet Then
                                            RetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma & hRowIndex & ","
                                            RetCol.Add(hKoBKBNetDetailID)
                                        End If
                                    End If
                                End If
                            Next I1
                        End If
                    End If
                End With
            End If
        End If
        ' Strips the separator left after the last index, so "4,7,9," becomes "4,7,9".
        If RetRowIndexStringSepByKomma.EndsWith(",") Then
            RetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma.Substring(0, RetRowIndexStringSepByKomma.Length - 1)
        End If
        parRetRowIndexStringSepByKomma = RetRowIndexStringSepByKomma
        Return RetCol
    End Function
    ''' <summary>
    ''' Applies one price adjustment to the collected details. parPreisGewinnung picks how the new
    ''' price is found. Modes 0 and 1 read it from the detail's LB text source through getNewPreis,
    ''' and mode 1 forces price column parPreisspalte. Mode 2 scales by the index ratio from the
    ''' net's IndexDatum quarter to parBezugsdatum. Mode 3 multiplies by parFaktor. parPreisrundung
    ''' -1 means no rounding; any other value is the doPreisrundung mode. A non-empty
    ''' parTextInBemerkung is merged into each changed remark according to parBemerkungWo.
    ''' </summary>
    Private Sub doThePreisAnpassung(parPreisGewinnung As Integer, _
                       parKompletteSchaetzung As Boolean, _
                       parFaktor As Double, _
                       parPreisspalte As Short, _
                       parBezugsdatum As String, _
                       parIndexpreisAusStamm As Boolean, _
                       parPreisrundung As Integer, _
                       parTextInBemerkung As String, _
                       parBemerkungWo As Byte, _
                       parWorkOnGrid As Boolean _
                       )
        ' Any mode outside 0 to 3 leaves everything unchanged.
        If parPreisGewinnung < 0 OrElse parPreisGewinnung > 3 Then
            Exit Sub
        End If
        'siehe Anmerkungen unten
        Dim myFaktor As Double = parFaktor
        ' Factor mode with factor 1 and no rounding would reproduce every price exactly, so the
        ' run stops before any row is touched.
        If parPreisGewinnung = 3 AndAlso myFaktor = 1 AndAlso parPreisrundung = -1 Then
            'macht also einfach keinen Sinn
            Exit Sub
        End If
        Dim doTest As Integer = 0

        Dim selectedObjectsOfCurrentGridPlusGPSschaetzErrechnetFALSE As Collection = Nothing
        Dim RowIndexStringSepByKomma As String = ""
        ' The ID list is fixed before any detail changes, so the loop works on the rows chosen at
        ' the start, whatever the adjustment does to their values.
        selectedObjectsOfCurrentGridPlusGPSschaetzErrechnetFALSE = getSelectedObjectsOfGrid_GPSchaetzErrechnetFALSE(parKompletteSchaetzung, RowIndexStringSepByKomma)
        ' An empty remark text means no remark is touched.
        Dim bBemerkungPreisaenderung As Boolean = parTextInBemerkung <> ""

        With C1FlexGridClassicDetail
            If doTest <> 0 Then
                'Anfang Test

                Dim myGPSCHAETZ As Integer = .ColIndex("GPSCHAETZ")
                Dim myEP As Integer = .ColIndex("EP")
                Dim myMENGE As Integer = .ColIndex("MENGE")
                Dim myBEMERKUNG As Integer = .ColIndex("BEMERKUNG")
                Dim myDIMENSION As Integer = .ColIndex("DIMENSION")
                Dim myEPFAKTOR As Integer = .ColIndex("EPFAKTOR")
                Dim myEPZUSCHLAG As Integer = .ColIndex("EPZUSCHLAG")
                Dim myZeilenGPSchaetz As Decimal
                Dim myZeilenEP As Decimal
                Dim myMENGEClassic As Double
                Dim myZeilenBemerkung As String
                Dim myEPFAKTORClassic As Double
                Dim myEPZUSCHLAGClassic As Decimal
                Dim RowIndexArray() As String = RowIndexStringSepByKomma.Split(CChar(","))
                For Each RowIndexz As String In RowIndexArray
                    Dim RowIndex As Integer = 0
                    If Integer.TryParse(RowIndexz, RowIndex) Then
                        'hier hat sich doch tatsächlich ein "%" eingeschmuggelt
                        If .TextMatrix(RowIndex, myDIMENSION) = "%" Then
                            Continue For
                        End If
                        myZeilenGPSchaetz = .ValueMatrix(RowIndex, myGPSCHAETZ)
                        myZeilenEP = .ValueMatrix(RowIndex, myEP)
                        myMENGEClassic = .ValueMatrix(RowIndex, myMENGE)
                        myZeilenBemerkung = .TextMatrix(RowIndex, myBEMERKUNG)
                        myEPFAKTORClassic = .ValueMatrix(RowIndex, myEPFAKTOR)
                        myEPZUSCHLAGClassic = .ValueMatrix(RowIndex, myEPZUSCHLAG)
                        Dim bPreisAenderungOK As Boolean = False
                        If myZeilenEP <> 0 And myMENGEClassic <> 0 Then
                            'hier spielt Faktor vor
                            If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, RowIndex, myEP).Equals(sperrFarbeFlex) Then
                                'gesperrt 
                            Else
                                Dim newEP As Decimal = myZeilenEP * myFaktor

                                .TextMatrix(RowIndex, myEP) = newEP.ToString
                                flexDetailAfterEdit(RowIndex, myEP, False, False)
                                'Je nach Einstellung der Optionen im frmOptions soll auch die Bemerkung zugewiesen werden?
                                bPreisAenderungOK = True
                            End If
                        ElseIf myZeilenGPSchaetz <> 0 Then
                            'hier spielt Faktor vor
                            If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, RowIndex, myEP).Equals(sperrFarbeFlex) Then
                                'gesperrt 
                            Else
                                Dim newGPSchaetz As Decimal = myZeilenGPSchaetz * myFaktor
                                .TextMatrix(RowIndex, myGPSCHAETZ) = newGPSchaetz.ToString
                                flexDetailAfterEdit(RowIndex, myGPSCHAETZ, False, False)
                                bPreisAenderungOK = True
                            End If
                        Else
                            'kann nicht sein
                        End If
                        If bPreisAenderungOK And bBemerkungPreisaenderung Then
                            If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, RowIndex, myBEMERKUNG).Equals(sperrFarbeFlex) Then
                                'gesperrt
                            Else
                                Dim myGridBemerkung As String = ""
                                myGridBemerkung = .TextMatrix(RowIndex, myBEMERKUNG)
                                Dim myNewBemerkung As String = parTextInBemerkung
                                If myGridBemerkung <> "" Then
                                    If parBemerkungWo = 1 Then
                                        'ganz vorne 
                                    ElseIf parBemerkungWo = 2 Then
                                        'ganz hinten 
                                        myNewBemerkung = myNewBemerkung & "; " & myGridBemerkung
                                    ElseIf parBemerkungWo = 3 Then
                                        'überschreiben 
                                        myNewBemerkung = myNewBemerkung & "; " & myGridBemerkung
                                    End If
                                End If
                                If myNewBemerkung.Length > 255 Then
                                    myNewBemerkung = myNewBemerkung.Substring(0, 255)
                                End If
                                .TextMatrix(RowIndex, myBEMERKUNG) = myNewBemerkung
                                flexDetailAfterEdit(RowIndex, myBEMERKUNG, False, False)
                            End If
                        End If
                    End If
                Next
            Else
                Dim myKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                ' bNoNewCalc stays True for the whole loop and is reset just before the one
                ' explicit NewCalcAll or NewCalcByColl call. That way the net is recalculated
                ' once, after all details have changed.
                myKoBKBNet.bNoNewCalc = True
                ' Gathers each saved detail, keyed by its ID. NewCalcByColl uses it when only a
                ' selection is adjusted.
                Dim myNewKoBKBNetDetailCol As New Hashtable
                ' bNurNichtRechenzeilen stays True until the first "%" row with a total is met, so
                ' the conversion question is asked at most once per run.
                ' bNichtRechenzeilenMitPC100Versortung keeps the answer for all later "%" rows.
                Dim bNurNichtRechenzeilen As Boolean = True
                Dim bNichtRechenzeilenMitPC100Versortung As Boolean = False
                Dim IdxFaktor As Double = 1.0
                ' The base quarter is built as "Q/YYYY" from the net's IndexDatum; quarter 2 of
                ' 2020 gives "2/2020". IdxFaktor then scales from that quarter to parBezugsdatum.
                If parPreisGewinnung = 2 Then
                    Dim myGrundBezugsdatum As String = DateToQuarter(myKoBKBNet.IndexDatum).ToString & "/" & myKoBKBNet.IndexDatum.Year.ToString
                    IdxFaktor = getIdxFaktor(myGrundBezugsdatum, parBezugsdatum)
                End If
                ' Modes 0 and 1 take prices from the LB source and mode 3 from parFaktor, so only
                ' mode 2 carries an IdxFaktor other than 1.
                If parPreisGewinnung = 0 OrElse parPreisGewinnung = 1 Then
                    IdxFaktor = 1.0
                End If
                For Each detailID As String In selectedObjectsOfCurrentGridPlusGPSschaetzErrechnetFALSE
                    ' DoEvents lets the form handle pending messages between details during a long
                    ' run. The conversion question below can also appear in the middle of the
                    ' loop.
                    Application.DoEvents()
                    Dim aDetail As cKoBKBNetDetail = Nothing
                    If myKoBKBNet.KoBKBNetDetailCol.Contains(detailID) Then
                        aDetail = myKoBKBNet.KoBKBNetDetailCol.Item(detailID)
                        ' Element rows whose ELEEingebunden is False are skipped entirely: they
                        ' are neither changed nor saved.
                        If aDetail.Kennung = "ELENR" AndAlso Not aDetail.ELEEingebunden Then
                            Continue For
                        End If
                        ' Rows with Dimension "%" go to the other branch below. There they change
                        ' only if the user agrees to turn them into lump sums.
                        If aDetail.Dimension <> "%" Then
                            Dim myGPSchaetz As Decimal = aDetail.GPSchaetz
                            Dim myZeilenEP As Decimal = aDetail.EP
                            Dim myMENGEClassic As Double = aDetail.Menge
                            Dim myBemerkung As String = aDetail.Bemerkung
                            Dim myEPFAKTORClassic As Double = aDetail.EPFaktor
                            Dim myEPZUSCHLAGClassic As Decimal = aDetail.EPZuschlag

                            Dim bPreisAenderungOK As Boolean = True
                            ' For an element row the prices sit in its POSITION children. All
                            ' descendants are collected below the cached tree node keyed "D" & ID,
                            ' and each POSITION gets a new ELEPreis. NewCalcELE_EP is then run on
                            ' the element itself.
                            If aDetail.Kennung = "ELENR" Then
                                'da müssen die SUBBELE-POSITION-Details angepasst werden ...
                                Dim myDetailTvNodeOfKoELE As New Hashtable
                                Dim myElementPosTvNode As TreeNode = myKoBKBNet.TvDetailTreeNodeCache("D" & aDetail.ID)

                                myKoBKBNet.getAllChildsBKBNetDetailRekursiv(myElementPosTvNode, myDetailTvNodeOfKoELE)
                                For Each myKoELEPosDetail As cKoBKBNetDetail In myDetailTvNodeOfKoELE.Values
                                    If myKoELEPosDetail.Kennung = "ELENR" AndAlso myKoELEPosDetail.ELENRTyp = "POSITION" Then
                                        Dim myDetailKoOfStammdaten As String = ""

                                        ' In modes 0 and 1, parBezugsdatum is passed on only when
                                        ' parIndexpreisAusStamm is set, so that getNewPreis can
                                        ' index the LB price to that date. In mode 2 the string
                                        ' stays empty, so getNewPreis uses IdxFaktor as given.
                                        If parPreisGewinnung = 1 OrElse parPreisGewinnung = 0 Then
                                            If parIndexpreisAusStamm Then
                                                myDetailKoOfStammdaten = parBezugsdatum
                                            End If
                                        End If
                                        myKoELEPosDetail.ELEPreis = getNewPreis(parPreisGewinnung, _
                                                                                 myKoELEPosDetail, parFaktor, parPreisspalte, _
                                                                                 myDetailKoOfStammdaten, IdxFaktor)
                                        'im gridClassicDetail können wir auch mal was Normal machen
                                        If parPreisrundung > -1 Then
                                            myKoELEPosDetail.ELEPreis = doPreisrundung(parPreisrundung, myKoELEPosDetail.ELEPreis)
                                        End If
                                    End If
                                Next

                                'die wurden schon kalkuliert
                                myKoBKBNet.NewCalcELE_EP(aDetail)
                                ' GPSchaetz is taken from the EPZuschlag left by NewCalcELE_EP,
                                ' with no rounding here: EPZuschlag 250 and Menge 4 give 1000.
                                aDetail.GPSchaetz = aDetail.EPZuschlag * aDetail.Menge
                                aDetail.WertChanged = True
                            ElseIf myZeilenEP <> 0 Then
                                Dim myDetailKoOfStammdaten As String = ""

                                If parPreisGewinnung = 1 OrElse parPreisGewinnung = 0 Then
                                    If parIndexpreisAusStamm Then
                                        myDetailKoOfStammdaten = parBezugsdatum
                                    End If
                                End If
                                Dim newEP As Decimal = getNewPreis(parPreisGewinnung, _
                                                                   aDetail, parFaktor, parPreisspalte, _
                                                                   myDetailKoOfStammdaten, IdxFaktor)
                                'im gridClassicDetail können wir auch mal was Normal machen
                                If parPreisrundung > -1 Then
                                    newEP = doPreisrundung(parPreisrundung, newEP)
                                End If
                                aDetail.EP = newEP

                                ' Each derived value is rounded on its own after it is computed.
                                ' Mode 3 with parFaktor 1.1, EP 10, EPFaktor 1.2 and Menge 3 gives
                                ' EP 11, EPZuschlag 13.2 and GPSchaetz 39.6 before rounding.
                                aDetail.EPZuschlag = aDetail.EP * aDetail.EPFaktor
                                If parPreisrundung > -1 Then
                                    aDetail.EPZuschlag = doPreisrundung(parPreisrundung, aDetail.EPZuschlag)
                                End If
                                aDetail.GPSchaetz = aDetail.EPZuschlag * aDetail.Menge
                                If parPreisrundung > -1 Then
                                    aDetail.GPSchaetz = doPreisrundung(parPreisrundung, aDetail.GPSchaetz)
                                End If
                                aDetail.WertChanged = True
                            ElseIf myGPSchaetz <> 0 Then
                                'hier spielt Faktor NICHT VOR
                                If parPreisGewinnung = 2 Then
                                    Dim newGPSChaetz As Decimal = myGPSchaetz * IdxFaktor
                                    If parPreisrundung > -1 Then
                                        newGPSChaetz = doPreisrundung(parPreisrundung, newGPSChaetz)
                                    End If
                                    aDetail.GPSchaetz = newGPSChaetz
                                    aDetail.WertChanged = True
                                End If
                                If parPreisGewinnung = 3 Then

                                    Dim newGPSChaetz As Decimal = myGPSchaetz * myFaktor
                                    If parPreisrundung > -1 Then
                                        newGPSChaetz = doPreisrundung(parPreisrundung, newGPSChaetz)
                                    End If
                                    aDetail.GPSchaetz = newGPSChaetz
                                    aDetail.WertChanged = True
                                End If
                            Else
                                'kann nicht sein "GRAUZONE" .... aber waht solls sein dann ist die Bemerkung auch egal und man laesst die Finger davon
                                'noch mal eine EncGrenze
                                bPreisAenderungOK = False
                            End If
                            ' parBemerkungWo 1 replaces the old remark. With 2 the new text comes
                            ' first and the old remark follows after "; ", with 3 the old remark
                            ' comes first. The cut to 255 characters drops the end of the text.
                            If bPreisAenderungOK And bBemerkungPreisaenderung Then
                                Dim myGridBemerkung As String = ""
                                myGridBemerkung = aDetail.Bemerkung
                                Dim myNewBemerkung As String = parTextInBemerkung
                                If myGridBemerkung <> "" Then
                                    If parBemerkungWo = 1 Then
                                        'vorhandene Bemerkung löschen 
                                    ElseIf parBemerkungWo = 2 Then
                                        'vorhandener Bemerkung voranstellen 
                                        myNewBemerkung = myNewBemerkung & "; " & myGridBemerkung
                                    ElseIf parBemerkungWo = 3 Then
                                        'vorhandener Bemerkung anhängen 
                                        myNewBemerkung = myGridBemerkung & "; " & myNewBemerkung
                                    End If
                                End If
                                If myNewBemerkung.Length > 255 Then
                                    myNewBemerkung = myNewBemerkung.Substring(0, 255)
                                End If
                                aDetail.Bemerkung = myNewBemerkung
                                aDetail.WertChanged = True
                            End If
                            ' Every non-"%" detail that gets this far is saved and handed to the
                            ' recalculation, whether or not a value changed.
                            aDetail.Speichern()
                            myNewKoBKBNetDetailCol.Add(detailID, aDetail)
                        Else
                            'sonst nur die GPSchaetz-Sachen tun???
                            Dim myGPSchaetz As Decimal = aDetail.GPSchaetz
                            ' A "%" row counts only when it has a total. On the first such row the
                            ' user is asked once whether to convert "%" rows to "psch".
                            If myGPSchaetz <> 0 Then
                                If bNurNichtRechenzeilen Then
                                    ' The cursor animation timer is paused while the modal
                                    ' question is open, then set back to its earlier state.
                                    Dim bSaveCursorAnimationIsEnabled As Boolean = timerCursorAnimation.Enabled
                                    timerCursorAnimation.Enabled = False
                                    If MsgBox(Trt("Es befinden sich Zeilen mit Dimension ""%"" in der Auswahl.") & vbCrLf & Trt("Sollen diese Zeilen durch in Zeilen mit Dimension ""psch"" umgewandelt werden (so gilt Preisanpassung auch für diese Zeilen)?"), vbYesNo Or vbSystemModal, Trt("Preisanpassung")) = MsgBoxResult.Yes Then
                                        bNichtRechenzeilenMitPC100Versortung = True
                                    End If
                                    timerCursorAnimation.Enabled = bSaveCursorAnimationIsEnabled
                                    bNurNichtRechenzeilen = False
                                End If
                                ' A converted row becomes a lump sum of one unit: Dimension
                                ' "psch", Menge 1, and EP equal to the scaled total. GPSchaetz 500
                                ' with parFaktor 1.05 gives EP 525 and GPSchaetz 525. This path
                                ' uses parFaktor whatever parPreisGewinnung is. After a No, "%"
                                ' rows are neither changed nor saved.
                                If bNichtRechenzeilenMitPC100Versortung Then
                                    Dim newGPSChaetz As Decimal = myGPSchaetz
                                    Dim myMengenEinheit As Double = 1.0
                                    Dim myBemerkung As String = aDetail.Bemerkung
                                    Dim doNewZeile As Boolean = True
                                    If newGPSChaetz <> 0 And myMengenEinheit <> 0 Then
                                        Dim newGPSChaetzFW As Decimal = myGPSchaetz * myFaktor
                                        If parPreisrundung > -1 Then
                                            newGPSChaetzFW = doPreisrundung(parPreisrundung, newGPSChaetzFW)
                                        End If
                                        aDetail.Dimension = "psch"
                                        aDetail.Menge = myMengenEinheit
                                        aDetail.EP = newGPSChaetzFW
                                        aDetail.GPSchaetz = aDetail.EP * aDetail.Menge
                                        aDetail.WertChanged = True
                                    ElseIf myGPSchaetz <> 0 Then
                                        'diese Werte werden dann halt nicht umgerechnet
                                        Dim newGPSChaetzFW As Decimal = myGPSchaetz * myFaktor
                                        If parPreisrundung > -1 Then
                                            newGPSChaetzFW = doPreisrundung(parPreisrundung, newGPSChaetzFW)
                                        End If
                                        aDetail.GPSchaetz = newGPSChaetzFW
                                        aDetail.Dimension = "psch"
                                        aDetail.Menge = myMengenEinheit
                                        aDetail.EP = aDetail.GPSchaetz
                                        aDetail.WertChanged = True
                                    Else
                                        doNewZeile = False
                                    End If
                                    ' The remark is merged the same way as for normal rows, but
                                    ' only on rows that were converted.
                                    If doNewZeile And bBemerkungPreisaenderung Then
                                        Dim myGridBemerkung As String = ""
                                        myGridBemerkung = aDetail.Bemerkung
                                        Dim myNewBemerkung As String = parTextInBemerkung
                                        If myGridBemerkung <> "" Then
                                            If parBemerkungWo = 1 Then
                                                'vorhandene Bemerkung löschen 
                                            ElseIf parBemerkungWo = 2 Then
                                                'vorhandener Bemerkung voranstellen 
                                                myNewBemerkung = myNewBemerkung & "; " & myGridBemerkung
                                            ElseIf parBemerkungWo = 3 Then
                                                'vorhandener Bemerkung anhängen 
                                                myNewBemerkung = myGridBemerkung & "; " & myNewBemerkung
                                            End If
                                        End If
                                        If myNewBemerkung.Length > 255 Then
                                            myNewBemerkung = myNewBemerkung.Substring(0, 255)
                                        End If
                                        aDetail.Bemerkung = myNewBemerkung
                                        aDetail.WertChanged = True
                                    End If
                                    aDetail.Speichern()
                                    ' Converted rows are saved and queued for recalculation like
                                    ' normal rows.
                                    myNewKoBKBNetDetailCol.Add(detailID, aDetail)
                                End If
                            End If
                        End If
                    End If

                Next
                ' A complete estimate recalculates the whole net. Otherwise only the details saved
                ' in this run are recalculated. Both paths work on the GPSCHAETZ column.
                myKoBKBNet.bNoNewCalc = False
                If parKompletteSchaetzung Then
                    myKoBKBNet.NewCalcAll("GPSCHAETZ", False)
                Else
                    myKoBKBNet.NewCalcByColl(myNewKoBKBNetDetailCol, "GPSCHAETZ", False)
                End If
                ' After an index adjustment the net's IndexDatum moves to the target quarter and
                ' the net is saved. The next index run therefore takes parBezugsdatum as its base
                ' quarter.
                If parPreisGewinnung = 2 Then
                    myKoBKBNet.IndexDatum = QuarterToDate2(parBezugsdatum, "")
                    myKoBKBNet.Speichern()
                End If

                ' The grid is redrawn from the updated details only once, at the end.
                RefreshFlex(True)
            End If

        End With
    End Sub
    ''' <summary>
    ''' Rounds a price according to the mode: 0 to two decimals, 2 to one decimal, 4 to whole units,
    ''' 3 to the nearest half unit, and 1 to the nearest 0.05. Midpoints go away from zero. Any
    ''' other mode returns the value unchanged, only converted to Decimal.
    ''' </summary>
    Private Function doPreisrundung(parPreisrundungArt As Integer, parZahlToRund As Double) As Decimal
        Dim retVal As Decimal = parZahlToRund
        Select Case parPreisrundungArt
            Case 0
                retVal = Math.Round(retVal, 2, MidpointRounding.AwayFromZero)
            Case 1, 3
                If parPreisrundungArt = 1 Then      'erst Multiplikation mit 10, später wieder Division mit 10 
                    retVal = retVal * 10
                End If
                ' Half-step rounding on the fraction f. An f of 0.75 or more rounds up to the next
                ' integer, an f from 0.25 up to below 0.75 becomes .5, and a smaller f drops to
                ' the integer. Mode 1 works on ten times the value: 12.34 becomes 123.4, then
                ' 123.5, then 12.35. Mode 3 turns 7.8 into 8 and 7.3 into 7.5.
                If Int(retVal + 0.25) <> Int(retVal) Then
                    retVal = Int(retVal) + 1        'Weiter wird auch für 3 benötigt
                ElseIf Int(retVal + 0.75) <> Int(retVal) Then       'Nachkommastellen kleiner gleich 75 gehen auf 0,5 
                    retVal = Int(retVal) + 0.5
                Else                                'Zahlen bis .25 gehen auf .0 
                    retVal = Int(retVal)
                End If
                If parPreisrundungArt = 1 Then      'erst Multiplikation mit 10, später wieder Division mit 10 
                    retVal = retVal / 10
                    retVal = Math.Round(retVal, 2, MidpointRounding.AwayFromZero)
                Else
                    retVal = Math.Round(retVal, 1, MidpointRounding.AwayFromZero)
                End If

            Case 2
                retVal = Math.Round(retVal, 1, MidpointRounding.AwayFromZero)
            Case 4
                retVal = Math.Round(retVal, 0, MidpointRounding.AwayFromZero)
        End Select
        Return retVal
    End Function
    ''' <summary>
    ''' Computes a new unit price for one detail, starting from its current price: EP, or ELEPreis
    ''' when DetailIsSUBELE_POSITION is set. Modes 0 and 1 replace it with the LB price when
    ''' TextQuelle starts with "LB:", and return the current price otherwise. Mode 2 multiplies by
    ''' an index factor and mode 3 by parFaktor.
    ''' </summary>
    Private Function getNewPreis(parPreisGewinnung As Integer, _
                           parKoBKBNetDetail As cKoBKBNetDetail, _
                           parFaktor As Double, _
                           parPreisspalte As Short, _
                           parBezugsdatum As String, _
                           parIdxFaktor As Double) As Decimal
        Dim retEP As Decimal = parKoBKBNetDetail.EP
        If parKoBKBNetDetail.DetailIsSUBELE_POSITION Then
            retEP = parKoBKBNetDetail.ELEPreis
        End If
        Dim hDigitsEP As Integer = MYDigitsEP

        Select Case parPreisGewinnung
            Case 0, 1 'FESTSETZEN, AUS STAMMDATEN LESEN 
                'hier muss eine neuer LBAbruf gefeuert werden
                If parKoBKBNetDetail.TextQuelle IsNot Nothing AndAlso parKoBKBNetDetail.TextQuelle.StartsWith("LB:") Then
                    Dim myNewQuellenPreisSpalte As Short = -1
                    Dim myColl As Collection = parKoBKBNetDetail.GetCollectionOfTextQuellen
                    For Each aTextQuelleObj As Object In myColl
                        If aTextQuelleObj.GetType.Name = GetType(cTextQuelleLB).Name Then
                            Dim aTextQuelle As cTextQuelleLB = aTextQuelleObj
                            Dim myLBNr As String = aTextQuelle.LBNr
                            Dim LBDBName As String = aTextQuelle.LBDBNameOhneExt
                            Dim texteID As Integer = aTextQuelle.TexteID
                            Dim StammTextKey As String = aTextQuelle.StammtextKey
                            Dim StammtextSelection As String = aTextQuelle.StammtextSelection
                            Dim PreisSpalte As Short = aTextQuelle.PreisSpalte
                            ' Mode 1 overrides the column stored in the source with
                            ' parPreisspalte. Mode 0 keeps the stored column.
                            If parPreisGewinnung = 1 Then
                                PreisSpalte = parPreisspalte
                            End If
                            Dim myDetailKoNr As String = ""
                            ' getPreisFromLB returns the LB price for that column. The index
                            ' factor below is applied only when the call leaves myDetailKoNr
                            ' filled and parBezugsdatum is given. It then scales from that stamp
                            ' to parBezugsdatum.
                            retEP = getPreisFromLB(LBDBName, texteID, StammTextKey, PreisSpalte, myDetailKoNr)
                            Dim DetailKoIdxFaktor As Double = 1.0
                            'also die StammDatenKalkuolation ist nicht IMMER der ausgewählte Projekt-Index-Stand der Leistungsbuch-Eintrag muss bei jeder Stammdaten(ko)rückholung angepasst werden
                            If myDetailKoNr <> "" AndAlso parBezugsdatum <> "" Then
                                DetailKoIdxFaktor = getIdxFaktor(myDetailKoNr, parBezugsdatum)
                            End If
                            If DetailKoIdxFaktor <> 0 Then
                                retEP = retEP * DetailKoIdxFaktor
                            End If
                            'und aber irgendwo müssen wir ja auch die Brutto-Flag doch irgendwie behandeln
                            If parKoBKBNetDetail.KoBKBNetParent.BruttoFlag Then
                                retEP = retEP + retEP * parKoBKBNetDetail.KoBKBNetParent.MWStLosBauFre / 100
                            End If

                            ' A zero from the chosen column brings back the current price, so an
                            ' empty column never clears a price. In that case the stored column
                            ' stays as it was.
                            If retEP = 0 Then
                                'naja wird zumindest nich angepasst weil es gibt in der jetzt aktuellen Preisspalte nun mal nichts
                                retEP = parKoBKBNetDetail.EP
                                If parKoBKBNetDetail.DetailIsSUBELE_POSITION Then
                                    retEP = parKoBKBNetDetail.ELEPreis
                                End If
                                Exit For
                            Else
                                'dann wird hier in der ausführung keine Umnummerierung 
                                If aTextQuelle.PreisSpalte <> PreisSpalte Then
                                    myNewQuellenPreisSpalte = PreisSpalte
                                    Exit For
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    ' The source list is fetched again, its first LB source gets the new column,
                    ' and the list is stored back as XML in TextQuelleHistory, so later lookups
                    ' use that column. Only a column number above 0 is written back.
                    If myNewQuellenPreisSpalte > 0 Then
                        'nochmal suchen und dann ändern 
                        Dim myColl2 As Collection = parKoBKBNetDetail.GetCollectionOfTextQuellen
                        For Each aTextQuelleObj As Object In myColl2
                            If aTextQuelleObj.GetType.Name = GetType(cTextQuelleLB).Name Then
                                Dim aTextQuelle As cTextQuelleLB = aTextQuelleObj
                                aTextQuelle.PreisSpalte = myNewQuellenPreisSpalte
                                Exit For
                            End If
                        Next
                        parKoBKBNetDetail.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(myColl2)
                    End If
                End If
            ' A non-empty parBezugsdatum makes the factor be recomputed from the parent net's
            ' IndexDatum quarter to that date. doThePreisAnpassung passes an empty string in mode
            ' 2, so parIdxFaktor is used as given: factor 1.2 turns EP 50 into 60.
            Case 2  'mit Index
                Dim DetailKoNr As String = parBezugsdatum
                '07.04.2022 da wir bei allen anderen Preisgewinnungen auch die Subel-Position Preise durch ko-Rückhollung abholen lassen können,
                'sollen die auch bei der idx-Preisgewinnung so laufen
                If DetailKoNr <> "" Then
                    Dim aKoBKBNet As cKoBKBNet = parKoBKBNetDetail.KoBKBNetParent
                    Dim GrundBezugsdatum As String
                    GrundBezugsdatum = DateToQuarter(aKoBKBNet.IndexDatum).ToString & "/" & aKoBKBNet.IndexDatum.Year.ToString
                    parIdxFaktor = getIdxFaktor(GrundBezugsdatum, DetailKoNr)
                End If
                retEP = retEP * parIdxFaktor
            Case 3  'faktor  
                retEP = retEP * parFaktor
        End Select


        Return retEP
    End Function
    ''' <summary>
    ''' Returns the index value of quarter parBezugsdatum divided by that of parGrundBezugsdatum,
    ''' both written "Q/YYYY". Values come from columns Q1 to Q4 of the first BKB_IDX row whose JAHR
    ''' matches, in BKB_IDX.BP3DB under the WinPfad "SYSTEM" folder. Q2 = 105 for 2020 and Q4 = 126
    ''' for 2022 give 1.2 for "2/2020" to "4/2022". It returns 1 when a date lacks "/", a year has
    ''' no row, a quarter is not a number from 1 to 4, the base index is 0, or the ratio is 0.
    ''' </summary>
    Private Function getIdxFaktor(parGrundBezugsdatum As String, parBezugsdatum As String) As Double
        Dim retfaktor As Double = 1
        Dim YEarPart As String = ""
        Dim QuartalsPart As String = ""

        Dim vorgabeIdx As Double = 0
        Dim zielIdx As Double = 0

        Dim nID As String = "SYSTEM"
        Dim nID2 As Boolean = False
        Dim myFBvarFullName As String = WinPfad(nID, nID2) & "BKB_IDX.BP3DB"
        Dim mySQLQuery As String = "SELECT * FROM BKB_IDX WHERE JAHR = '%PLATZHALTER%'"
        If parGrundBezugsdatum.Contains("/") Then
            YEarPart = parGrundBezugsdatum.Substring(parGrundBezugsdatum.IndexOf("/") + 1)
            QuartalsPart = parGrundBezugsdatum.Substring(0, parGrundBezugsdatum.IndexOf("/"))
            ' The year goes into the SQL text with its single quotes doubled, so it stays inside
            ' the quoted literal.
            Dim aSQLQuery = mySQLQuery.Replace("%PLATZHALTER%", YEarPart.Replace("'", "''"))

            Dim aHandle As List(Of Hashtable) = BPDBEngine.SetUpSELECT(myFBvarFullName, aSQLQuery)

            If aHandle.Count > 0 Then
                Dim vorgabeQuartal As Integer = 1
                If Integer.TryParse(QuartalsPart, vorgabeQuartal) Then
                    Select Case vorgabeQuartal
                        Case 1
                            vorgabeIdx = CDbl(aHandle(0).Item("Q1"))
                        Case 2
                            vorgabeIdx = CDbl(aHandle(0).Item("Q2"))
                        Case 3
                            vorgabeIdx = CDbl(aHandle(0).Item("Q3"))
                        Case 4
                            vorgabeIdx = CDbl(aHandle(0).Item("Q4"))
                        Case Else
                            Return retfaktor
                    End Select
                    If parBezugsdatum.Contains("/") Then
                        YEarPart = parBezugsdatum.Substring(parBezugsdatum.IndexOf("/") + 1)
                        QuartalsPart = parBezugsdatum.Substring(0, parBezugsdatum.IndexOf("/"))
                        Dim bSQLQuery = mySQLQuery.Replace("%PLATZHALTER%", YEarPart.Replace("'", "''"))
                        Dim zielHandle As List(Of Hashtable) = BPDBEngine.SetUpSELECT(myFBvarFullName, bSQLQuery)
                        If zielHandle.Count > 0 Then
                            Dim zielQuartal As Integer = 1
                            If Integer.TryParse(QuartalsPart, zielQuartal) Then
                                Select Case zielQuartal
                                    Case 1
                                        zielIdx = CDbl(zielHandle(0).Item("Q1"))
                                    Case 2
                                        zielIdx = CDbl(zielHandle(0).Item("Q2"))
                                    Case 3
                                        zielIdx = CDbl(zielHandle(0).Item("Q3"))
                                    Case 4
                                        zielIdx = CDbl(zielHandle(0).Item("Q4"))
                                    Case Else
                                        Return retfaktor
                                End Select
                                ' A zero base index would divide by zero, so the neutral factor 1
                                ' is returned instead.
                                If vorgabeIdx <> 0 Then
                                    retfaktor = zielIdx / vorgabeIdx
                                Else
                                    Return retfaktor
                                End If
                                ' A zero target index would zero every price, so it also falls
                                ' back to 1.
                                If retfaktor = 0 Then retfaktor = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return retfaktor
    End Function
End Class
