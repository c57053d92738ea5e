' Copies values from the current project's cost net into the form's grids and formats them.
' RefreshFlex pulls changed details into the detail grid and then triggers the DIN summary grid
' and the comparison-project grid. The budget-buffer grid is set up by init_FlexBudgetPuffer, gets
' its rows from fill_FlexBudgetPuffer and its values from refresh_FlexBudgetPuffer, in that order.
' doFormatFlexCompleteThread formats the whole detail grid. It uses a flag so other code can tell
' whether formatting has finished. All grids are addressed through column keys via ColIndex, so
' renaming a key breaks the matching writes.
Imports C1.Win.C1FlexGrid

Imports System.Threading
Imports Microsoft.VisualBasic
Imports System.Convert
Imports System.Linq

Imports BPDL = BauPlanDatenLayer
Imports BauPlanKundenSpezifisch

Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Writes every detail whose WertChanged flag is set into its detail-grid row, re-colours that
    ''' row and, if the parameter is True, recomputes the percentage columns. It then refreshes the
    ''' DIN summary (only when that menu item is checked) and the comparison-project grid.
    ''' </summary>
    Private Sub RefreshFlex(ByVal parPRZvonGPSchaetzRichtigstellen As Boolean) 'hinweiß: hier Richtigstellen von PRZvonGPSchaetz und PRZvonGPSchaetzRoot ergänzt
        If Me.InvokeRequired Then
            ' When called off the UI thread, the same call is queued on the UI thread with
            ' BeginInvoke and this call returns at once, so the grid is not yet updated when the
            ' caller continues.
            Me.BeginInvoke(New DelegateRefreshFlex(AddressOf RefreshFlex), New Object() {parPRZvonGPSchaetzRichtigstellen})
        Else
            'nur neu befüllen, wenn es auch pronr gibt
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                ' Erstmal herausfinden in welchen Zeilen welcher Detail dargestellt wird
                Dim htDetailZuZeilen As Hashtable = New Hashtable() 'Key ist DetailID.ToString, Data[row]
                ' Builds a map from each row's RowData text to its row index, so a detail can be
                ' found by key without searching the grid. Add throws if two rows carry the same
                ' RowData text, and rows with empty or missing RowData are left out.
                With Me.C1FlexGridClassicDetail
                    For zwerg As Integer = .FixedRows To .Rows - 1
                        If Not .RowData(zwerg) Is Nothing Then
                            If Not .RowData(zwerg).ToString = "" Then
                                htDetailZuZeilen.Add(.RowData(zwerg).ToString, zwerg)
                            End If
                        End If
                    Next
                End With
                ' Ietzt Durchlaufe ich Details im ht und Suche die zugh. Zeile die ist mein Index im flex undfailsd >0 dann mach ich da die werte
                Dim Richtigstellung As String = "NIXDA"

                'Refresh Spezialbrauch EP_Budget wegen Bezug auf Menge
                For Each myentry As Collections.DictionaryEntry In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol
                    ' The loop walks every detail of the current net, but only details flagged
                    ' WertChanged are written.
                    With DirectCast(myentry.Value, cKoBKBNetDetail)
                        'wenn es sich um einen der üblichen Refreshs handelt wird einfach alles aktuell geladen
                        If .WertChanged Then
                            ' The flag is cleared before writing, so each change is shown once and
                            ' later refreshes skip the detail until it changes again.
                            .WertChanged = False
                            Dim FlexGribRowNr As Integer
                            Dim MyCapSDEP As C1FlexGridClassic = Me.C1FlexGridClassicDetail

                            ' A key that has no grid row gives Nothing from the Hashtable, which
                            ' converts to 0 as an Integer, so the check below skips details that
                            ' are not shown.
                            FlexGribRowNr = htDetailZuZeilen(myentry.Key)
                            If FlexGribRowNr >= 1 Then
                                ' Richtigstellung starts as the marker "NIXDA" and is replaced by
                                ' the first row number. It then collects a comma list such as
                                ' "5,9," for setBOLD_GPBudgetOrGPSchaetz. If no row was written,
                                ' the marker itself is passed on.
                                If Richtigstellung.StartsWith("NIXDA") Then
                                    Richtigstellung = ""
                                End If
                                Richtigstellung = Richtigstellung & CType(FlexGribRowNr, String) & ","
                                ' The "#,###,###,##0.00" pattern groups thousands and keeps two
                                ' decimals with the current culture's separators, e.g. 1234.5
                                ' becomes "1,234.50" under an English culture.
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("GPBUDGET")) = .GPBudget.ToString("#,###,###,##0.00")
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("GPSCHAETZ")) = .GPSchaetz.ToString("#,###,###,##0.00")
                                ' The difference is shown with its sign flipped: a
                                ' DiffBudgetSchaetz of 250 is displayed as "-250.00".
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIFFBUDGETSCHAETZ")) = (-.DiffBudgetSchaetz).ToString("#,###,###,##0.00")

                                ' Quantities keep three decimals, e.g. 12.5 becomes "12.500".
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("MENGE")) = .Menge.ToString("#,###,###,##0.000")
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("MENGEKZ")) = .MengeKZ.ToString

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("EP")) = .EP.ToString(MYNumberFormatEP)
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIMENSION")) = .Dimension
                                ' Ermittele Unterscheidung nach Dimension
                                ' .LZWas 0=Dimension und Kenngröße, 1=Kenngröße, 2=nur Dimension, 3=nichts
                                Select Case .KoBKBNetParent.WhatIsDimension(.Dimension)
                                    ' Codes 0 and 2 put the dimension into DIMENSIONONLY and clear
                                    ' KENNWERTONLY.
                                    Case 0, 2
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIMENSIONONLY")) = .Dimension
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("KENNWERTONLY")) = ""
                                    ' Code 1 writes only KENNWERTONLY, so DIMENSIONONLY keeps
                                    ' whatever text it had before.
                                    Case 1
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("KENNWERTONLY")) = .Dimension
                                    Case 3
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIMENSIONONLY")) = ""
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("KENNWERTONLY")) = ""
                                    Case Else
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIMENSIONONLY")) = ""
                                        MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("KENNWERTONLY")) = ""
                                End Select

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("PRZVONGP")) = .PrzVonGP.ToString("#,###,###,##0.00")
                                ' The flag chooses which percentage goes into PRZVONGPSCHAETZ: the
                                ' one from the root element or the one from the parent group. The
                                ' same flag chooses the recalculation routine further down.
                                If bShowPRZVONGPSCHAETZByRoot Then
                                    MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("PRZVONGPSCHAETZ")) = .PrzVonGPSchaetzRoot.ToString("#,###,###,##0.00")
                                Else
                                    MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("PRZVONGPSCHAETZ")) = .PrzVonGPSchaetz.ToString("#,###,###,##0.00")
                                End If

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("MWSTTATSAECHLICH")) = .MWStTatsaechlichNeu("GPSchaetz").ToString("#,###,###,##0.00")
                                ' This reads the detail's default indexed property with the key
                                ' "GPSchaetz". It is distinct from the MWStTatsaechlichNeu call on
                                ' the line above.
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("MWSTBETRAGNEU")) = DirectCast(myentry.Value, cKoBKBNetDetail)("GPSchaetz").ToString("#,###,###,##0.00")
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("MWST")) = .MWSt.ToString("#,###,###,##0.00")

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("EPPROBRI")) = .EPproBRI.ToString(MYNumberFormatEP)
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("EPPROBGF")) = .EPproBGF.ToString(MYNumberFormatEP)
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("EPPROWF")) = .EPproWF.ToString(MYNumberFormatEP)
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("EPPROHNF")) = .EPproHNF.ToString(MYNumberFormatEP)

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("NR")) = .Nr
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("BEZEICHNUNG")) = .Bezeichnung
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("BEMERKUNG")) = .Bemerkung
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("POSTYP")) = .PosTyp

                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIN06NR")) = .DIN06Nr
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DIN18NR")) = .DIN18Nr
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("LBNR")) = .LBNr
                                MyCapSDEP.TextMatrix(FlexGribRowNr, MyCapSDEP.ColIndex("DINFREINR")) = .DINFreiNr

                                ' The factor and surcharge columns are written only for positions
                                ' and the root element. In other rows these cells keep their
                                ' previous text.
                                If .DetailIsPOSITION OrElse .DetailIsROOTELEMENT Then
                                    Dim indEPFaktor As Integer = MyCapSDEP.ColIndex("EPFAKTOR")
                                    Dim indEPFaktorKZ As Integer = MyCapSDEP.ColIndex("EPFAKTORKZ")
                                    Dim indEPZuschlag As Integer = MyCapSDEP.ColIndex("EPZUSCHLAG")

                                    MyCapSDEP.TextMatrix(FlexGribRowNr, indEPFaktor) = .EPFaktor.ToString("#,###,###,##0.000")
                                    MyCapSDEP.TextMatrix(FlexGribRowNr, indEPFaktorKZ) = .EPFaktorKZ.ToString
                                    MyCapSDEP.TextMatrix(FlexGribRowNr, indEPZuschlag) = .EPZuschlag.ToString(MYNumberFormatEP)
                                End If

                                ' Only the single updated row is re-coloured here;
                                ' doFormatFlexCompleteThread is the routine that colours the whole
                                ' grid.
                                setCellColors(FlexGribRowNr, FlexGribRowNr, False, False)
                                ' The percentage recalculation runs inside the per-detail loop, so
                                ' it repeats once for each changed detail.
                                If parPRZvonGPSchaetzRichtigstellen Then
                                    Dim myBKBNet As cKoBKBNet = .KoBKBNetParent
                                    ' Jetzt muss ich die Prozentzahlen wiede neu rechnen lassen.
                                    If bShowPRZVONGPSCHAETZByRoot Then
                                        ' zuerst für jeden Childknoten die Prozentzahlen richtig stellen
                                        ' hierzu muss ich die Eltern suchen und von dort die Children der Elterngruppe finden
                                        For Each MyKind As cKoBKBNetDetail In myBKBNet.KoBKBNetDetailCol.Values
                                            ' Wenn habe ich ja die IDNr Koprojekt-Bez, um dann diese Gruppe neu zu rechnen.
                                            Dim GruppenZeilenNrDesKindes As Integer
                                            ' Grid rows for this lookup are keyed as "D" followed
                                            ' by the detail ID. In root mode, every detail of the
                                            ' net that has a row is recalculated, not only those
                                            ' related to the changed detail.
                                            GruppenZeilenNrDesKindes = htDetailZuZeilen("D" & CType(MyKind.ID, String))
                                            If GruppenZeilenNrDesKindes > 0 Then richtePRZVONGPSCHAETZByRoot(GruppenZeilenNrDesKindes)
                                        Next
                                    Else
                                        ' zuerst für jeden Childknoten die Prozentzahlen richtig stellen
                                        ' hierzu muss ich die Eltern suchen und von dort die Children der Elterngruppe finden
                                        Dim MyDetailElter As cKoBKBNetDetail = myBKBNet.GetParent(DirectCast(myentry.Value, cKoBKBNetDetail))
                                        If Not MyDetailElter Is Nothing Then
                                            For Each MyKind As cKoBKBNetDetail In myBKBNet.getAllDirectChildsBKBNetDetail(MyDetailElter)
                                                ' MyDetailElter ist die Gruppe der Kinder
                                                ' Wenn habe ich ja die IDNr Koprojekt-Bez, um dann diese Gruppe neu zu rechnen.
                                                Dim GruppenZeilenNrDesKindes As Integer
                                                GruppenZeilenNrDesKindes = htDetailZuZeilen("D" & CType(MyKind.ID, String))
                                                If GruppenZeilenNrDesKindes > 0 Then richtePRZVONGPSCHAETZ(GruppenZeilenNrDesKindes)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
                ' Runs once after all rows are written, using the collected row list, or the
                ' "NIXDA" marker if nothing changed.
                setBOLD_GPBudgetOrGPSchaetz(Richtigstellung, False)
            End If
            ' Passing Nothing makes refreshFlexNachDINNR fall back to the root node of the detail
            ' tree.
            If Me.mnuZusfasGridEin.Checked Then
                refreshFlexNachDINNR(Nothing)
            End If

            ' Runs even when no net is loaded; the routine checks for that itself.
            refreshFlexVglProsINFO()

        End If

    End Sub

    ''' <summary>
    ''' Fills the AKTUELLE_SCHAETZUNG column of the comparison grid. Each key-figure abbreviation
    ''' owns a block of three rows below the fixed rows: offset 1 holds the estimate per unit,
    ''' offset 2 the total estimate and offset 3 the key-figure quantity.
    ''' </summary>
    Private Sub refreshFlexVglProsINFO()
        If thereAreVglProsEingeblendet Then
            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    ' These are the row offsets inside a three-row block; row = offset + 3 * block
                    ' number.
                    Dim oderKunikenngroessemenge As Integer = 3
                    Dim oderKunikenngroessefaktor As Integer = 2
                    Dim oderKunikenngroessefaktor_EPpEHkunde As Integer = 1

                    With C1FlexGridClassicVglProINFO
                        Dim colAktuelleSchaetzung As Integer = .ColIndex("AKTUELLE_SCHAETZUNG")
                        Dim colschaetzung As Integer
                        Dim colKuerzelColl As New Collection

                        '''''' jetzt muss ich die Kunikennung aus allen Kunikennungen im GRid erstellen =>  in colKuerzelColl

                        'einfacher: Ich gehe durch alle Zeilen und hole mir aus den RowData
                        For rowi As Integer = .FixedRows To .Rows - 1
                            ' Rows whose RowData starts with "EP_KUERZEL_" name an abbreviation.
                            ' The remaining text, trimmed, is collected once, using the text
                            ' itself as the Collection key.
                            Dim RowDatenString As String = .RowData(rowi).ToString
                            If RowDatenString.StartsWith("EP_KUERZEL_") Then
                                Dim steueString As String = RowDatenString.Substring("EP_KUERZEL_".Length)
                                If steueString.Trim.Length > 0 Then
                                    If Not colKuerzelColl.Contains(steueString.Trim) Then
                                        colKuerzelColl.Add(steueString.Trim, steueString.Trim)
                                    End If
                                End If
                            End If

                        Next
                        '''''' Kunikennung End
                        If colAktuelleSchaetzung > 0 And colKuerzelColl.Count > 0 Then
                            ' Each abbreviation is evaluated against the total estimate of the
                            ' root node of the detail tree.
                            For Each KKennung As String In colKuerzelColl
                                Dim WertGPSchaetz As Decimal = DirectCast(KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
                                ' The quantity defaults to 1, and a matching key figure with
                                ' quantity 0 leaves it at 1. In that case the per-unit value
                                ' equals the total and the quantity cell shows "1.000", with no
                                ' division by zero.
                                Dim KuunBezMenge As Double = 1
                                ' Jetzt muss ich die Kunizeile in KoBKBNetKenngroessen finden und da die Menge lesen
                                For Each MyKoKenn As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
                                    If MyKoKenn.KoKenngroessenKuerzel = KKennung Then
                                        If MyKoKenn.Menge = 0 Then Exit For '=0 => Schätzung = 0
                                        KuunBezMenge = MyKoKenn.Menge
                                        Exit For
                                    End If
                                Next
                                colschaetzung = 0
                                ' FindRow gives the abbreviation's first row, which is turned into
                                ' a block number. Example with FixedRows = 1: row 4 gives (4 - 1)
                                ' / 3 = 1, so the values go to rows 4, 5 and 6.
                                colschaetzung = .FindRow("EP_KUERZEL_" & KKennung)
                                If colschaetzung > 0 Then
                                    colschaetzung = (colschaetzung - .FixedRows) / 3
                                End If

                                ' Example: a total estimate of 500,000 and a quantity of 250 give
                                ' a per-unit value of 2,000.00.
                                Dim BerechnetenwertBez As Decimal = WertGPSchaetz / KuunBezMenge
                                .TextMatrix(oderKunikenngroessefaktor_EPpEHkunde + 3 * colschaetzung, colAktuelleSchaetzung) = BerechnetenwertBez.ToString("#,###,###,##0.00")
                                .TextMatrix(oderKunikenngroessefaktor + 3 * colschaetzung, colAktuelleSchaetzung) = WertGPSchaetz.ToString("#,###,###,##0.00")
                                .TextMatrix(oderKunikenngroessemenge + 3 * colschaetzung, colAktuelleSchaetzung) = KuunBezMenge.ToString("#,###,###,##0.000")
                            Next
                        End If
                    End With
                End If
            End If
            ' Column widths are adjusted whenever comparison projects are shown, even if nothing
            ' was written above.
            FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicVglProINFO, 0, 0)
        End If
    End Sub


    ''' <summary>
    ''' Resets the buffer grid to a single fixed header row with two columns keyed FIXEDCOL and
    ''' WERT. refresh_FlexBudgetPuffer finds its cells through these keys.
    ''' </summary>
    Private Sub init_FlexBudgetPuffer()
        With C1FlexBudgetPuffer
            .Rows = 1
            .FixedRows = 1
            .Cols = 1
            .FixedCols = 1
            .ColKey(0) = "FIXEDCOL"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "WERT"
            .TextMatrix(0, .Cols - 1) = Trt("Wert")
        End With
    End Sub

    ''' <summary>
    ''' Setting Rows to 1 first discards old rows. Three data rows are then added, and the control
    ''' height is sized for four rows plus a 5-pixel margin.
    ''' </summary>
    Private Sub fill_FlexBudgetPuffer()
        With C1FlexBudgetPuffer
            .Rows = 1
            .Rows = .Rows + 1
            .Rows = .Rows + 1
            .Rows = .Rows + 1
            .Height = 4 * .RowHeight(1) + 5
        End With
    End Sub

    ''' <summary>
    ''' Shows one of three states for the active detail: nothing selected, the project level
    ''' (Kennung "PRONR") with its total budget, or a normal line. For a normal line it shows the
    ''' parent's budget, the budget sum of the parent's direct children and the difference between
    ''' them.
    ''' </summary>
    Private Sub refresh_FlexBudgetPuffer()
        Dim rowGesamtbudget As Integer = 1
        Dim rowSummeUntergeordneter As Integer = 2
        Dim rowVerbleibenderPuffer As Integer = 3

        If Not KoProjektAktuell Is Nothing Then
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                Dim myDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                With C1FlexBudgetPuffer
                    ' With no active detail, all three labels are set but only the first row stays
                    ' visible.
                    If myDetail Is Nothing Then
                        .TextMatrix(rowGesamtbudget, .ColIndex("FIXEDCOL")) = Trt("Keine Zeile aktiv")
                        .TextMatrix(rowGesamtbudget, .ColIndex("WERT")) = ""
                        .TextMatrix(rowSummeUntergeordneter, .ColIndex("FIXEDCOL")) = Trt("Keine Zeile aktiv")
                        .TextMatrix(rowSummeUntergeordneter, .ColIndex("WERT")) = ""
                        .TextMatrix(rowVerbleibenderPuffer, .ColIndex("FIXEDCOL")) = Trt("Keine Zeile aktiv")
                        .TextMatrix(rowVerbleibenderPuffer, .ColIndex("WERT")) = ""

                        .RowHidden(rowSummeUntergeordneter) = True
                        .RowHidden(rowVerbleibenderPuffer) = True
                        .AutoSizeCols()
                        ' The control is sized to fit both auto-sized columns plus 25 pixels; each
                        ' of the three branches repeats this.
                        .Width = .ColWidth(.ColIndex("FIXEDCOL")) + .ColWidth(.ColIndex("WERT")) + 25
                        Exit Sub
                    End If

                    ' At project level there is no parent to compare with, so only the total
                    ' budget is shown.
                    If myDetail.Kennung = "PRONR" Then
                        .TextMatrix(rowGesamtbudget, .ColIndex("FIXEDCOL")) = Trt("Gesamtbudget")
                        .TextMatrix(rowGesamtbudget, .ColIndex("WERT")) = myDetail.GPBudget.ToString("#,###,###,##0.00")
                        .RowHidden(rowSummeUntergeordneter) = True
                        .RowHidden(rowVerbleibenderPuffer) = True
                        .AutoSizeCols()
                        .Width = .ColWidth(.ColIndex("FIXEDCOL")) + .ColWidth(.ColIndex("WERT")) + 25
                        Exit Sub
                    End If

                    ' es ist eine Zeile

                    Dim parentDetail As cKoBKBNetDetail = myDetail.KoBKBNetParent.GetParent(myDetail)
                    .TextMatrix(rowGesamtbudget, .ColIndex("FIXEDCOL")) = parentDetail.Nr & " " & parentDetail.Bezeichnung
                    .TextMatrix(rowGesamtbudget, .ColIndex("WERT")) = parentDetail.GPBudget.ToString("#,###,###,##0.00")
                    Dim summeUntergeordnete As Decimal = 0
                    For Each MyKind As cKoBKBNetDetail In parentDetail.KoBKBNetParent.getAllDirectChildsBKBNetDetail(parentDetail)
                        summeUntergeordnete += MyKind.GPBudget
                    Next
                    .TextMatrix(rowSummeUntergeordneter, .ColIndex("FIXEDCOL")) = Trt("Summe untergeordneter Zeilen")
                    .TextMatrix(rowSummeUntergeordneter, .ColIndex("WERT")) = summeUntergeordnete.ToString("#,###,###,##0.00")
                    .TextMatrix(rowVerbleibenderPuffer, .ColIndex("FIXEDCOL")) = Trt("Verbleibender Puffer")
                    ' The remaining buffer is the parent budget minus the children's sum. Example:
                    ' 100,000 minus (30,000 + 50,000) gives 20,000.00, and over-allocation shows a
                    ' negative value.
                    .TextMatrix(rowVerbleibenderPuffer, .ColIndex("WERT")) = (parentDetail.GPBudget - summeUntergeordnete).ToString("#,###,###,##0.00")
                    .RowHidden(rowSummeUntergeordneter) = False
                    .RowHidden(rowVerbleibenderPuffer) = False
                    .AutoSizeCols()
                    .Width = .ColWidth(.ColIndex("FIXEDCOL")) + .ColWidth(.ColIndex("WERT")) + 25

                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the per-DIN budget and estimate sums for a project, lot or building part into the DIN
    ''' summary grid.
    ''' </summary>
    Private Sub refreshFlexNachDINNR(ByVal parKoBKBNetDetailAktuell As cKoBKBNetDetail)
        ' Any exception ends the update with a message, so earlier cells may already hold new
        ' sums.
        Try
            With Me.C1FlexGridClassicNachDINNR
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    Dim myKoBKBNetDetail As cKoBKBNetDetail = parKoBKBNetDetailAktuell
                    ' Any detail that is not a project, lot or building part, and Nothing, is
                    ' replaced by the root element of the detail tree.
                    If myKoBKBNetDetail Is Nothing OrElse (myKoBKBNetDetail.Kennung <> "PRONR" And myKoBKBNetDetail.Kennung <> "LOSNR" And myKoBKBNetDetail.Kennung <> "BAUNR") Then
                        myKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag
                    End If
                    'Wenn die Nr angezeigt wird, ist das das Projekt, da wird sonst Blödsinn angezeigt

                    Dim TreeNachDIN As TreeView = KoProjektAktuell.KoBKBNetAktuell.Aktualisiere_SummenNachDIN(myKoBKBNetDetail)
                    'natürlich soll immer alles aktualisert werden, daher auch außen aufrufen!
                    If TreeNachDIN.Nodes.Count > 0 Then
                        Dim LosNode, BauTeilNode As TreeNode
                        Dim Losdata As cKoKostenGrpDetail
                        ' The summary tree is walked downwards. If the first child is named "LOS",
                        ' its sums are written and the walk moves into it. The same then happens
                        ' for a first child named "BAUTEIL". The children of the node reached last
                        ' are the cost groups.
                        LosNode = TreeNachDIN.Nodes(0)
                        Dim miOErowNummber As Integer
                        If LosNode.Nodes.Count > 0 Then
                            BauTeilNode = LosNode.Nodes(0)
                            If BauTeilNode.Name = "LOS" Then
                                Losdata = BauTeilNode.Tag
                                ' FindRow with the node name locates the grid row, and a result
                                ' below 1 means the node has no row and is skipped.
                                miOErowNummber = Me.C1FlexGridClassicNachDINNR.FindRow(BauTeilNode.Name)
                                If miOErowNummber >= 1 Then
                                    .TextMatrix(miOErowNummber, .ColIndex("GPBUDGETSUM")) = Losdata.GPBudgetSum.ToString("#,###,###,##0.00")
                                    .TextMatrix(miOErowNummber, .ColIndex("GPSCHAETZSUM")) = Losdata.GPSchaetzSum.ToString("#,###,###,##0.00")
                                End If
                                LosNode = BauTeilNode
                            End If
                        End If

                        If LosNode.Nodes.Count > 0 Then
                            BauTeilNode = LosNode.Nodes(0)
                            If BauTeilNode.Name = "BAUTEIL" Then
                                Losdata = BauTeilNode.Tag
                                miOErowNummber = Me.C1FlexGridClassicNachDINNR.FindRow(BauTeilNode.Name)
                                If miOErowNummber >= 1 Then
                                    .TextMatrix(miOErowNummber, .ColIndex("GPBUDGETSUM")) = Losdata.GPBudgetSum.ToString("#,###,###,##0.00")
                                    .TextMatrix(miOErowNummber, .ColIndex("GPSCHAETZSUM")) = Losdata.GPSchaetzSum.ToString("#,###,###,##0.00")
                                End If
                                LosNode = BauTeilNode
                            End If
                        End If

                        Dim bauGruppenNode As TreeNode
                        ' Each cost-group node's Name is looked up as a grid row, and its Tag
                        ' supplies the sums.
                        For Each bauGruppenNode In LosNode.Nodes
                            Dim MyKoKostenGrpDetail As cKoKostenGrpDetail = bauGruppenNode.Tag
                            miOErowNummber = Me.C1FlexGridClassicNachDINNR.FindRow(bauGruppenNode.Name)
                            If miOErowNummber >= 1 Then
                                .TextMatrix(miOErowNummber, .ColIndex("GPBUDGETSUM")) = MyKoKostenGrpDetail.GPBudgetSum.ToString("#,###,###,##0.00")
                                .TextMatrix(miOErowNummber, .ColIndex("GPSCHAETZSUM")) = MyKoKostenGrpDetail.GPSchaetzSum.ToString("#,###,###,##0.00")
                            End If
                        Next
                        ' The first data row acts as the header line: it gets the chosen detail's
                        ' number and name and the overall sums from SummenNachDIN.
                        If Me.C1FlexGridClassicNachDINNR.FixedRows < Me.C1FlexGridClassicNachDINNR.Rows Then
                            Me.C1FlexGridClassicNachDINNR.TextMatrix(Me.C1FlexGridClassicNachDINNR.FixedRows, Me.C1FlexGridClassicNachDINNR.ColIndex("DINNUMMER")) = myKoBKBNetDetail.Nr
                            Me.C1FlexGridClassicNachDINNR.TextMatrix(Me.C1FlexGridClassicNachDINNR.FixedRows, Me.C1FlexGridClassicNachDINNR.ColIndex("BEZEICHNUNG")) = myKoBKBNetDetail.Bezeichnung
                            Me.C1FlexGridClassicNachDINNR.TextMatrix(Me.C1FlexGridClassicNachDINNR.FixedRows, Me.C1FlexGridClassicNachDINNR.ColIndex("GPBUDGETSUM")) = KoProjektAktuell.KoBKBNetAktuell.SummenNachDIN.GPBudgetSum.ToString("#,###,###,##0.00")
                            Me.C1FlexGridClassicNachDINNR.TextMatrix(Me.C1FlexGridClassicNachDINNR.FixedRows, Me.C1FlexGridClassicNachDINNR.ColIndex("GPSCHAETZSUM")) = KoProjektAktuell.KoBKBNetAktuell.SummenNachDIN.GPSchaetzSum.ToString("#,###,###,##0.00")
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Formats the complete detail grid: borders, then cell colours for every data row, then the
    ''' bold marking.
    ''' </summary>
    Private Sub doFormatFlexCompleteThread() 'hierdrin sollen alle beiden Grids kompleet gemacht werden
        'Diese Funktion wird als Thread gestartet!
        _C1FlexGridClassicDetail_FullFormatted = False

        ' Remembers the row count at the start of formatting, for comparison after the grid has
        ' changed.
        _RowsOfGridAtStartThread = Me.C1FlexGridClassicDetail.Rows

        doGridBorderStyle()

        setCellColors(Me.C1FlexGridClassicDetail.FixedRows, Me.C1FlexGridClassicDetail.Rows - 1, False, True)

        ' An empty row list with True is used for the full-grid bold pass. RefreshFlex passes a
        ' row list with False instead.
        setBOLD_GPBudgetOrGPSchaetz("", True)

        ' Set only after all three formatting steps have returned; until then the flag reads
        ' False.
        _C1FlexGridClassicDetail_FullFormatted = True


    End Sub

End Class
