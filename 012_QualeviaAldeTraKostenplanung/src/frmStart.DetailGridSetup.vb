' Builds the column layouts of two classic FlexGrid controls on the start form: the detail grid of
' positions and a grid of sums per top-level DIN cost group. init_Flex first detaches the
' selection and row-change handlers and raises a suppress flag. It then rebuilds every column
' under a string key and applies the saved column settings. Outside the development environment it
' also regroups the DIN and dimension columns. Finally it sets the frozen columns and reattaches
' the handlers. Elsewhere columns are addressed through ColIndex by key, because their positions
' can shift after saved settings and the moves here.
Imports BpLvPosCls
Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports service = BauPreisService
Imports bpEleKatBase
Imports System.Threading.Thread
Imports C1.Win.C1Ribbon
Imports BauPreisService


Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


    Private Sub init_Flex()

        ' Raising this flag and removing the SelChange handler keep selection changes caused by
        ' the rebuild from being handled as user actions; the flag is cleared only at the very
        ' end, after all handlers are back.
        bDoNootTrigger_C1FlexGridClassicDetail_SelChange = True
        RemoveHandler C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange
        With C1FlexGridClassicDetail
            ' Row/column change handlers are detached too, since shrinking Rows and Cols below
            ' moves the cursor and would otherwise fire them against a half-built grid.
            RemoveHandler C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange
            RemoveHandler C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange

            ' Dropping to one row and one column discards all data rows and previous columns, so
            ' every call rebuilds the layout from scratch instead of appending to an old one.
            .Rows = 1
            .FixedRows = 1 'Spaltenkopf
            .Cols = 1 'Spalten
            .FixedCols = 1 'Überschriftsspalte

            '' impl: FixedCol breite anpassen erst mal kein 0
            .ColKey(0) = "FIXEDCOL"
            ' Column 0 is the fixed row-header column; it gets a key so its width can be set by
            ' key like every other column.
            .ColWidth(.ColIndex("FIXEDCOL")) = 25


            ' Each block follows one pattern: grow Cols by one, key the new last column, and put
            ' its translated title in header row 0. The order of the blocks is the default
            ' left-to-right order before saved settings are applied.
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "NR"
            .TextMatrix(0, .Cols - 1) = Trt("Nummer")


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "BEZEICHNUNG"
            .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung")


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIMENSION"
            .TextMatrix(0, .Cols - 1) = Trt("Dim./KW")
            ' TextAlign governs the data cells and TextAlignFixed the header cell, so numeric
            ' columns align both to the right to keep title and figures in line.
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIMENSIONONLY"
            .TextMatrix(0, .Cols - 1) = Trt("Dim.")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "KENNWERTONLY"
            .TextMatrix(0, .Cols - 1) = Trt("Kennwert")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MENGE"
            .TextMatrix(0, .Cols - 1) = Trt("Menge")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            ' Quantities are doubles shown with three decimals; 1234.5 appears as 1,234.500, with
            ' group and decimal separators taken from the current culture.
            .ColumnCollection("MENGE").DataType = GetType(System.Double)
            .ColumnCollection("MENGE").Format = "#,###,###,##0.000"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MENGEKZ"
            .TextMatrix(0, .Cols - 1) = Trt("Menge berechnet")
            ' A Boolean data type makes the grid draw and edit this column as a check box rather
            ' than as text.
            .ColDataType(.Cols - 1) = GetType(System.Boolean)
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EP"
            .TextMatrix(0, .Cols - 1) = Trt("EP")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            ' Unit prices are decimals and share the format from modKoFunc.MYNumberFormatEP with
            ' the EPZUSCHLAG column, so both show the same number of decimals.
            .ColumnCollection("EP").DataType = GetType(System.Decimal)
            .ColumnCollection("EP").Format = modKoFunc.MYNumberFormatEP

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPFAKTOR"
            .TextMatrix(0, .Cols - 1) = Trt("EP-Faktor")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            ' The factor is a double with three decimals, like the quantity; its Boolean companion
            ' column EPFAKTORKZ follows.
            .ColumnCollection("EPFAKTOR").DataType = GetType(System.Double)
            .ColumnCollection("EPFAKTOR").Format = "#,###,###,##0.000"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPFAKTORKZ"
            .TextMatrix(0, .Cols - 1) = Trt("Faktor berechnet")
            .ColDataType(.Cols - 1) = GetType(System.Boolean)
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPZUSCHLAG"
            .TextMatrix(0, .Cols - 1) = Trt("EPxFaktor")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("EPZUSCHLAG").DataType = GetType(System.Decimal)
            .ColumnCollection("EPZUSCHLAG").Format = modKoFunc.MYNumberFormatEP


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "GPBUDGET"
            .TextMatrix(0, .Cols - 1) = Trt("Budget")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("GPBUDGET").DataType = GetType(System.Decimal)
            ' Budget amounts use decimals with two places, the same format as the estimate and the
            ' difference column below.
            .ColumnCollection("GPBUDGET").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "GPSCHAETZ"
            .TextMatrix(0, .Cols - 1) = Trt("Schätzwert")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("GPSCHAETZ").DataType = GetType(System.Decimal)
            .ColumnCollection("GPSCHAETZ").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIFFBUDGETSCHAETZ"
            .TextMatrix(0, .Cols - 1) = Trt("Differenz (Schätzwert - Budget)")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            ' Unlike most numeric columns, this header and the two percentage headers are
            ' left-aligned, while their values stay right-aligned.
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection("DIFFBUDGETSCHAETZ").DataType = GetType(System.Decimal)
            .ColumnCollection("DIFFBUDGETSCHAETZ").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "PRZVONGP"
            .TextMatrix(0, .Cols - 1) = Trt("% von Budget")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            ' Percentages are doubles formatted without a percent sign; the header text carries
            ' the "%", so 12.5 appears as 12.50.
            .ColumnCollection("PRZVONGP").DataType = GetType(System.Double)
            .ColumnCollection("PRZVONGP").Format = "#,###,###,##0.00"


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "PRZVONGPSCHAETZ"
            .TextMatrix(0, .Cols - 1) = Trt("% Schätzwertaufteilung")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection("PRZVONGPSCHAETZ").DataType = GetType(System.Double)
            .ColumnCollection("PRZVONGPSCHAETZ").Format = "#,###,###,##0.00"

            ' Here .Cols - 1 still refers to the PRZVONGPSCHAETZ column just added, so this
            ' picture setup must stay right after that column is appended; the range covers only
            ' its header cell.
            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPictureAlignment, 0, .Cols - 1, 0, .Cols - 1) = C1.Win.C1FlexGrid.Classic.PictureAlignmentSettings.flexPicAlignLeftCenter
            ' The header icon shows which of two modes bShowPRZVONGPSCHAETZByRoot selects, root or
            ' parent; the grid must be rebuilt for a change of the flag to appear.
            If bShowPRZVONGPSCHAETZByRoot Then
                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture, 0, .Cols - 1, 0, .Cols - 1) = My.Resources.Resources.flex_przroot
            Else
                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture, 0, .Cols - 1, 0, .Cols - 1) = My.Resources.Resources.flex_przparent
            End If

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MWSTBETRAGNEU"
            .TextMatrix(0, .Cols - 1) = Trt("MWSt Betrag")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection("MWSTBETRAGNEU").DataType = GetType(System.Decimal)
            .ColumnCollection("MWSTBETRAGNEU").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MWST"
            .TextMatrix(0, .Cols - 1) = Trt("MWSt %")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection("MWST").DataType = GetType(System.Double)
            .ColumnCollection("MWST").Format = "#,###,###,##0.00"


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPPROBRI"
            ' The four EP / area columns share one layout: decimal values, right-aligned, two
            ' decimals.
            .TextMatrix(0, .Cols - 1) = Trt("EP / BRI")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("EPPROBRI").DataType = GetType(System.Decimal)
            .ColumnCollection("EPPROBRI").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPPROBGF"
            .TextMatrix(0, .Cols - 1) = Trt("EP / BGF")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("EPPROBGF").DataType = GetType(System.Decimal)
            .ColumnCollection("EPPROBGF").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPPROWF"
            .TextMatrix(0, .Cols - 1) = Trt("EP / WF")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("EPPROWF").DataType = GetType(System.Decimal)
            .ColumnCollection("EPPROWF").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EPPROHNF"
            .TextMatrix(0, .Cols - 1) = Trt("EP / HNF")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .ColumnCollection("EPPROHNF").DataType = GetType(System.Decimal)
            .ColumnCollection("EPPROHNF").Format = "#,###,###,##0.00"


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIN06NR"
            ' The two DIN 276 number columns are text, left-aligned; the block further down keeps
            ' them side by side when the older edition is visible.
            .TextMatrix(0, .Cols - 1) = Trt("DIN 276-2008")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIN18NR"
            .TextMatrix(0, .Cols - 1) = Trt("DIN 276-2018")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DINFREINR"
            .TextMatrix(0, .Cols - 1) = Trt("Freie KG")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "LBNR"
            .TextMatrix(0, .Cols - 1) = Trt("LBNr.")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "BEMERKUNG"
            .TextMatrix(0, .Cols - 1) = Trt("Bemerkung")

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "POSTYP"
            .TextMatrix(0, .Cols - 1) = Trt("Typ")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            ' A ComboList turns the cell editor into a drop-down whose entries come from
            ' modKoFunc.getPosTypComboStr.
            .ColumnCollection(.Cols - 1).ComboList = modKoFunc.getPosTypComboStr()

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MWSTTATSAECHLICH"
            .TextMatrix(0, .Cols - 1) = Trt("MWSt berechnet %")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .ColumnCollection("MWSTTATSAECHLICH").DataType = GetType(System.Double)
            .ColumnCollection("MWSTTATSAECHLICH").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            ' The check column is centered in header and cells; its contents are set elsewhere.
            .ColKey(.Cols - 1) = "WINGMARKER"
            .TextMatrix(0, .Cols - 1) = Trt("Check")
            .ColumnCollection(.Cols - 1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter


            ' A simple outline bar with leaf markers is drawn in column 1, which at this point is
            ' the NR column, so the position tree shows next to the numbers.
            .OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarSimpleLeaf

            .OutlineCol = 1

            .ColAlignment(.ColIndex("NR")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter 'wg. jep10 rechtsbündig

            ' Saved column settings are applied before the checks below, so those checks read
            ' hidden states and indices from the user's layout, not from the default order.
            LoadSetting_C1FlexGridClassicDetailSpalten()

            ' The regrouping below runs only when bIstEntwicklungNET reports false.
            If Not bIstEntwicklungNET() Then
                Dim iDin18, iDin06 As Integer
                iDin06 = .ColumnCollection("DIN06NR").Index
                iDin18 = .ColumnCollection("DIN18NR").Index
                If Not .ColHidden(iDin06) Then
                    ' When DIN 2008 is visible and the two DIN columns are not next to each other,
                    ' DIN 2018 is moved to the DIN 2008 slot so the pair ends up adjacent. With
                    ' indices 20 and 25 the distance 5 triggers the move; with 20 and 21 the
                    ' distance 1 leaves them alone.
                    If Math.Abs(iDin06 - iDin18) > 1 Then
                        If iDin06 <= (.Cols - 1) Then
                            Dim colDin18 As C1.Win.C1FlexGrid.Column = .ColumnCollection.Item("DIN18NR")
                            .ColumnCollection.Move(colDin18.Index, iDin06)
                        End If
                    End If
                End If

                ' Runs only when the combined dimension/characteristic column and both single
                ' columns are all visible; the combined column is then hidden and the two single
                ' columns take over its place.
                If Not .ColHidden(.ColIndex("DIMENSION")) And Not .ColHidden(.ColIndex("DIMENSIONONLY")) And Not .ColHidden(.ColIndex("KENNWERTONLY")) Then
                    .ColHidden(.ColIndex("DIMENSION")) = True
                    Dim iDim As Integer = .ColumnCollection.Item("DIMENSION").Index
                    If iDim <= .Cols - 1 Then
                        Dim colMove As C1.Win.C1FlexGrid.Column
                        colMove = .ColumnCollection.Item("KENNWERTONLY")
                        ' Each Move inserts at iDim and pushes the column there one to the right.
                        ' With the default indices 3, 4 and 5, the first move gives KENNWERTONLY,
                        ' DIMENSION, DIMENSIONONLY, and the second gives DIMENSIONONLY,
                        ' KENNWERTONLY, then the hidden DIMENSION.
                        .ColumnCollection.Move(colMove.Index, iDim)
                        colMove = .ColumnCollection.Item("DIMENSIONONLY")
                        .ColumnCollection.Move(colMove.Index, iDim)
                    End If
                End If
            End If

            Dim iFrozenCols As Integer = 0

            ' The frozen column count is read from the stored setting with a default of "1". A
            ' value that is not an integer falls back to 1, so the first scrollable column stays
            ' pinned.
            If Not Integer.TryParse(Calletra_Eintrag(GlobalAppName, "C1FlexGridClassicDetailFrozenCols", "1"), iFrozenCols) Then
                iFrozenCols = 1
            End If
            ' A count above the current number of columns is ignored, leaving FrozenCols at
            ' whatever value it had before.
            If iFrozenCols <= C1FlexGridClassicDetail.Cols Then C1FlexGridClassicDetail.FrozenCols = iFrozenCols

        End With

        ' Handlers are reattached only after all columns, settings and moves are in place, so
        ' their first call sees the final layout.
        AddHandler C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange
        AddHandler C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange

        AddHandler C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange

        bDoNootTrigger_C1FlexGridClassicDetail_SelChange = False

    End Sub
    Private Sub setWingDingsFontAndForeColorForColCheck(parVonRow As Integer, parBisRow As Integer, Optional parJustVisibleRows As Boolean = False, Optional parInThread As Boolean = False)
    End Sub


    Private Sub setFlexSperrFarbe()
        With C1FlexGridClassicDetail
            Dim iNr, iBez, iMengeKZ, iMenge, iEP, iEPFaktor, iEPFaktorKz, iEPZuschlag, iEinheit, iBudget, iSchaetz, iDiffBudgetSchaetz, iMwSt, iMwstBetrag As Integer
            iNr = .ColIndex("NR")
            iBez = .ColIndex("BEZEICHNUNG")
            iMengeKZ = .ColIndex("MENGEKZ")
            iMwSt = .ColIndex("MWSTTATSAECHLICH")
            iDiffBudgetSchaetz = .ColIndex("DIFFBUDGETSCHAETZ")
            iMwstBetrag = .ColIndex("MWSTBETRAGNEU")
        End With
    End Sub

    ''' <summary>
    ''' Builds the sums grid with two fixed header rows: row 1 holds the column titles and row 0 a
    ''' single merged caption across the data columns. Unlike init_Flex it detaches no handlers and
    ''' applies no saved settings.
    ''' </summary>
    Private Sub init_FlexNachDINNR()
        With C1FlexGridClassicNachDINNR
            ' Only fixed cells may merge, so neighbouring header cells with equal text in row 0
            ' join into one caption while data cells with equal values stay separate.
            .MergeCells = C1.Win.C1FlexGrid.Classic.MergeSettings.flexMergeFixedOnly
            .Rows = 2
            .FixedRows = 2 'Spaltenkopf
            .Cols = 1 'Spalten
            .FixedCols = 1 'Überschriftsspalte

            '' impl: FixedCol breite anpassen erst mal kein 0
            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            ' Titles go into row 1 because row 0 is reserved for the merged caption.
            Dim iIndexSpaltentitelBOBmodus As Integer = 1

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DINNummer"
            .TextMatrix(iIndexSpaltentitelBOBmodus, .Cols - 1) = Trt("Nummer")

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "Bezeichnung"
            .TextMatrix(iIndexSpaltentitelBOBmodus, .Cols - 1) = Trt("Bezeichnung")


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "GPBUDGETSUM"
            .TextMatrix(iIndexSpaltentitelBOBmodus, .Cols - 1) = Trt("GB Budget")
            ' Only the header alignment is set here; the two sum columns are decimals with two
            ' decimals, matching the budget columns of the detail grid.
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection("GPBUDGETSUM").DataType = GetType(System.Decimal)
            .ColumnCollection("GPBUDGETSUM").Format = "#,###,###,##0.00"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "GPSCHAETZSUM"
            .TextMatrix(iIndexSpaltentitelBOBmodus, .Cols - 1) = Trt("GB geschätzt")
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .ColumnCollection("GPSCHAETZSUM").DataType = GetType(System.Decimal)
            .ColumnCollection("GPSCHAETZSUM").Format = "#,###,###,##0.00"


            .OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarSimpleLeaf

            ' The outline tree is drawn in column 1, the DIN number column, mirroring the detail
            ' grid.
            .OutlineCol = 1


            .ColAlignment(.ColIndex("DINNummer")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter 'wg. jep10 rechtsbündig


            .MergeRow(0) = True
            ' Writing the same caption into every cell of row 0 from column 1 to the last column
            ' lets the row merge turn them into one span; the fixed column 0 is left out, so the
            ' caption starts after it.
            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpText, 0, 1, 0, .Cols - 1) = Trt("Summen über Kostengruppen 1.Hierarchie")
            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 0, 1, 0, .Cols - 1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter

        End With

    End Sub


End Class
