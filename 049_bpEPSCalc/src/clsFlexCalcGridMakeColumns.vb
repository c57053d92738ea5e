' Builds the column layout of a bidder price-comparison grid (FlexCalcGrid) from the options in
' _Sender.EPSCalcParam, then adds matching empty columns to the grid's Excel workbook. A build
' first widens the grid to 255 columns and loads saved or default widths. It then lays out the
' fixed item columns 1 to 6 and walks every bidder entry, appending that bidder's block of columns
' (quantities, unit price, surcharge, total, deviations, note) at a running column cursor, and
' finally trims the grid to the columns used. Every bidder column gets formula and group
' definitions whose column references are computed from that cursor, so the per-bidder helpers
' must run in the order MakeColumnsForBiddersNonCompact calls them. The helpers share their state
' through fields rather than parameters. Widths are read from and written back to the settings
' section LV-Opts under a key taken from a layout number that the vertical, compact and Excel
' flags decide.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports bp_EPSCalc.clsFlexCalcGridHelper
Imports Qualevia.Allgemein.Base.ModAllgTranNet
''' <summary>
''' One instance serves one grid. Fields such as nFormatKZ, sHeader, cCollHeader4Zus and the cached
''' column count keep their values between calls on the same instance.
''' </summary>
Public Class clsFlexCalcGridMakeColumns
    Implements IDisposable

    ''' <summary>
    ''' Creates or configures a single grid column from a clsSetFlexColParams bundle. Every column
    ''' set up in this class goes through it.
    ''' </summary>
    Private _FlexHelper As New clsFlexCalcGridHelper
    ''' <summary>
    ''' Bidder name that the rank and header tests skip, alongside the translated mean-price and
    ''' ideal-bidder names.
    ''' </summary>
    Private _sKalkulationspreise As String
    ''' <summary>
    ''' Decimals for unit-price columns, taken from EPDigits in MakeColumns. The EP mean and
    ''' EP-including-surcharge ROUND formulas use it too.
    ''' </summary>
    Private _nEpRund As Integer

    ''' <summary>
    ''' Owner whose EPSCalcParam supplies every option and the bidder list. CleanUp sets it to
    ''' Nothing, and after that any build call fails on the null reference.
    ''' </summary>
    Private _Sender As clsEPSCalc
    ''' <summary>
    ''' Cache for GetBidderColCount. A value of -1 means it has not been computed yet.
    ''' </summary>
    Private _BidderColCount As Integer = -1

    ''' <summary>
    ''' Bidder label fragment (number, rank or position). It is computed once per bidder and then
    ''' read by every column helper for that bidder, so it must be set before those helpers run.
    ''' </summary>
    Private snI As String
    ''' <summary>
    ''' Running column cursor. Each bidder helper increments it before placing its column, and
    ''' offsets such as nAktBieterCol - 1 in the formula builders count from its value at that
    ''' moment.
    ''' </summary>
    Private nAktBieterCol As Integer = 0
    ''' <summary>
    ''' Extra width added to each GB column. It stays 0 unless star filling is on and neither EP nor
    ''' surcharge columns are produced in non-compact mode; then it is 100.
    ''' </summary>
    Private nDazu As Integer = 0
    Private nF As Integer
    ''' <summary>
    ''' Suffix of the field name of the column being built, as in "F" &amp; sF. Each helper
    ''' recomputes it.
    ''' </summary>
    Private sF As String
    ''' <summary>
    ''' Caption of the column being built, shared between helpers. A caller that does not assign it
    ''' passes on the previous caption.
    ''' </summary>
    Private sHeader As String
    ''' <summary>
    ''' Layout key from 0 to 4, derived from the vertical, percent, compact and Excel-formula flags.
    ''' It selects the default width list and the stored key EPS-Cols&lt;n&gt;.
    ''' </summary>
    Private nFormatKZ As Integer = 0
    ''' <summary>
    ''' Currency text appended to the EP and GB captions.
    ''' </summary>
    Private sWaehrung As String
    ''' <summary>
    ''' Widths as loaded from, or captured for saving to, the settings store, from index 1 upwards.
    ''' Index 0 is not used.
    ''' </summary>
    Private sgWidthSav() As Single
    ''' <summary>
    ''' Widths used when building, by slot: 1 Nr, 2 Kurztext, 3 Typ, 4 Nachtrag, 5 Menge, 6 Dim, 7
    ''' Qty, 8 RealQty, 9 EP and compact bidder, 10 Zu, 11 EpZu, 12 GB, 13 deviation %, 14 deviation
    ''' absolute, 15 note.
    ''' </summary>
    Private sgColWidth() As Single
    ''' <summary>
    ''' Gross-price rank of the current bidder from nGetBruttoRang_InBieterRec. It is positive for a
    ''' ranked bidder, 0 for rows that are not ranked and -1 for an incomplete bid.
    ''' </summary>
    Private nRang As Integer
    ''' <summary>
    ''' Full two-line GB caption, kept even when the visible caption is shortened.
    ''' </summary>
    Private sHeader4Zus As String
    ''' <summary>
    ''' GB captions from sHeader4Zus, keyed by the GB column's field name. It is never cleared, so
    ''' keys pile up over the instance's life, and Collection.Add rejects a key that is already
    ''' present.
    ''' </summary>
    Private cCollHeader4Zus As New Collection

#Region "IDisposable"
    ''' <summary>
    ''' Becomes True on the first Dispose, so CleanUp runs at most once.
    ''' </summary>
    Protected disposed As Boolean = False

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not disposed Then
            ' If disposing equals true, dispose of all managed
            ' and unmanaged resources.
            If disposing Then
                ' Releases only the helper and owner references. The grid passed to Execute is not
                ' owned here and is left as it is.
                CleanUp()
            End If
        End If
        disposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Columns per bidder, used for field numbering and width capture. It is computed once and then
    ''' cached, so changing the note flags afterwards does not change it.
    ''' </summary>
    Private ReadOnly Property BidderColCount As Integer
        Get
            BidderColCount = GetBidderColCount()
        End Get
    End Property

    ''' <summary>
    ''' ASender must not be Nothing, because every build method reads its EPSCalcParam.
    ''' </summary>
    Public Sub New(ByVal ASender As clsEPSCalc)

        MyBase.New()

        _Sender = ASender
    End Sub

    ''' <summary>
    ''' Builds the grid columns, then adds one empty workbook column per grid column and one row.
    ''' MakeExcelColumns relies on the final Cols.Count, so the two calls must stay in this order.
    ''' The function always returns True.
    ''' </summary>
    Public Function Execute(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, Optional ByVal ADefault As Boolean = False) As Boolean

        Call MakeColumns(AFlexCalcGrid, ADefault)
        Call MakeExcelColumns(AFlexCalcGrid)

        Execute = True
    End Function

    ''' <summary>
    ''' Stores the current on-screen widths under the layout key. The flags are tested in rising
    ''' priority: Excel-with-formula (4) beats compact (2), which beats vertical (1, or 3 with
    ''' percent in DM). If none is set, nFormatKZ keeps whatever an earlier call left, starting from
    ''' 0.
    ''' </summary>
    Public Sub SaveColumnWith(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, Optional ByVal ADefault As Boolean = False)
        With _Sender.EPSCalcParam
            If .bVertikal Then

                nFormatKZ = 1

                If .bMitProzInDM Then

                    nFormatKZ = 3
                End If
            End If

            If .bKompakt Then

                nFormatKZ = 2
            End If

            If .bExcelWithFormula Then

                nFormatKZ = 4
            End If
        End With

        ' Captures the widths of columns 1 to 6 + BidderColCount in twips and re-dimensions
        ' sgWidthSav to that size.
        Call GetColumnsWidth(AFlexCalcGrid, sgWidthSav)
        ' A true bwrite argument selects the save path. With ADefault True, the default list for
        ' the layout is written instead of the captured widths.
        Call MakeINI_EPSCols(sgWidthSav, nFormatKZ, True, ADefault)
    End Sub

    ''' <summary>
    ''' Loads the stored or default widths for nFormatKZ into sgWidthSav and copies them into
    ''' sgColWidth. Both arrays must already hold at least slots 0 to 15, as MakeColumns ensures
    ''' beforehand.
    ''' </summary>
    Private Sub DefineColumnsWidths(ByVal ADefault As Boolean)
        Call MakeINI_EPSCols(sgWidthSav, nFormatKZ, False, ADefault)

        sgColWidth(1) = sgWidthSav(1)
        sgColWidth(2) = sgWidthSav(2)
        sgColWidth(3) = sgWidthSav(3)
        ' In surcharge mode slot 5 stays at 0 from the ReDim; MakeColumnsForBeforeBidder hides
        ' that column in this mode.
        If Not _Sender.EPSCalcParam.bZus Then
            ' A narrow quantity column is widened: any width below the pixel value of 700 twips is
            ' replaced by the pixel value of 1200 twips.
            If sgWidthSav(5) < C1.C1Excel.C1XLBook.TwipsToPixels(700) Then sgWidthSav(5) = C1.C1Excel.C1XLBook.TwipsToPixels(1200) ' 20.09.18 (für Fidic GB wegen hoher GdbZu)
            sgColWidth(5) = sgWidthSav(5)
        End If
        sgColWidth(6) = sgWidthSav(6)
        sgColWidth(4) = sgWidthSav(4)
        sgColWidth(7) = sgWidthSav(7)
        sgColWidth(8) = sgWidthSav(8)
        sgColWidth(9) = sgWidthSav(9)
        sgColWidth(10) = sgWidthSav(10)
        sgColWidth(11) = sgWidthSav(11)
        sgColWidth(12) = sgWidthSav(12)
        sgColWidth(13) = sgWidthSav(13)
        sgColWidth(14) = sgWidthSav(14)    'ab 4.012.0022
        sgColWidth(15) = sgWidthSav(15)

    End Sub

    ''' <summary>
    ''' Runs one layout pass: widths, fixed columns, bidder columns, the optional hidden long-text
    ''' link column and the header-row style.
    ''' </summary>
    Private Sub MakeColumns(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, ByVal ADefault As Boolean)

        ' Slots 0 to 15. LoadColumnWith writes slots 1 to 15, so both arrays need this size before
        ' DefineColumnsWidths runs.
        ReDim sgWidthSav(15)
        ReDim sgColWidth(15)

        With _Sender.EPSCalcParam

            sWaehrung = .sDruWaehrung
            With AFlexCalcGrid
                ' The grid is made oversized first so the bidder helpers can address any column by
                ' the cursor before the final count is known. It is trimmed after the bidder loop.
                .Cols.Count = 255
                ' Header row height is fixed because most captions built below contain a line
                ' feed.
                .Rows(0).Height = C1.C1Excel.C1XLBook.TwipsToPixels(480)
            End With

            ' Same priority rules as in SaveColumnWith, so loading and saving use the same
            ' settings key.
            If .bVertikal Then

                nFormatKZ = 1

                If .bMitProzInDM Then

                    nFormatKZ = 3
                End If
            End If

            If .bKompakt Then

                nFormatKZ = 2
            End If

            If .bExcelWithFormula Then

                nFormatKZ = 4
            End If

            _nEpRund = .EPDigits
            ' Relies on nFormatKZ having been set just above.
            DefineColumnsWidths(ADefault)
            Call MakeColumnsForBeforeBidder(AFlexCalcGrid)

            ' Columns 1 to 6 are the fixed item columns. Because every helper increments the
            ' cursor before using it, the first bidder column becomes 7.
            nAktBieterCol = 6

            nF = 0
            Call MakeColumnsForBidders(AFlexCalcGrid)

            ' Drops the unused columns of the 255. For example, two bidders with five columns each
            ' leave the cursor at 16, so 17 columns (0 to 16) remain.
            AFlexCalcGrid.Cols.Count = nAktBieterCol + 1

            ' Printing with long text appends one hidden integer column bound to ZLKENN after all
            ' bidder columns.
            If .nLvDruck > 0 Then
                'For Druck with Langtext
                AFlexCalcGrid.Cols.Count += 1
                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(AFlexCalcGrid.Cols.Count - 1, 300, 300, String.Format("ID_{0}", Trt("Langtextverweis")), "ZLKENN", GetType(Integer), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))
                AFlexCalcGrid.Cols(AFlexCalcGrid.Cols.Count - 1).Visible = False
            End If

            ' The FixedRow style is created only on the first build and reused afterwards. It
            ' starts from Normal, copies the border of the Fixed style when that exists, and takes
            ' the displayed background of cell (0,0).
            Dim cMyCellStyle As C1.Win.C1FlexGrid.CellStyle = AFlexCalcGrid.Styles("FixedRow")
            If IsNothing(cMyCellStyle) Then
                cMyCellStyle = AFlexCalcGrid.Styles.Add("FixedRow", AFlexCalcGrid.Styles("Normal"))
                With cMyCellStyle
                    Dim oStyle = AFlexCalcGrid.Styles("Fixed")
                    If Not IsNothing(oStyle) Then
                        .Border.Color = oStyle.Border.Color
                        .Border.Direction = oStyle.Border.Direction
                        .Border.Style = oStyle.Border.Style
                        .Border.Width = oStyle.Border.Width
                    End If
                    .BackColor = AFlexCalcGrid.GetCellStyleDisplay(0, 0).BackColor
                End With
            End If

            ' Applies the style to the whole header row except column 0.
            Dim rng = AFlexCalcGrid.GetCellRange(0, 1, 0, AFlexCalcGrid.Cols.Count - 1)
            rng.Style = cMyCellStyle

        End With
    End Sub

    ''' <summary>
    ''' Sets visibility and properties of the fixed columns. Columns 1 and 3 to 6 are only
    ''' configured in non-compact mode, while the short-text column 2 is always configured.
    ''' </summary>
    Private Sub MakeColumnsForBeforeBidder(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid)
        With _Sender.EPSCalcParam
            ' Surcharge mode hides the quantity column (5) and the type column (3).
            If Not .bZus Then
                AFlexCalcGrid.Cols(5).Visible = True
            Else
                AFlexCalcGrid.Cols(5).Visible = False
                AFlexCalcGrid.Cols(3).Visible = False
            End If

            If .bKompakt = 0 Then
                ' The vertical layout with percent in DM also hides the number and type columns.
                If .bVertikal AndAlso .bMitProzInDM Then
                    AFlexCalcGrid.Cols(1).Visible = False
                    AFlexCalcGrid.Cols(3).Visible = False
                End If

                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(1, sgColWidth(1), 18, Trt("Nr."), "PosNrForm", GetType(String), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))
                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(3, sgColWidth(3), 3, Trt("Typ"), "GaebPosKZ", GetType(String), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))
                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(4, sgColWidth(4), 1, Trt("nicht gen. Nachtrag"), "NachtragKz", GetType(String), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))

                ' Only the caption depends on the quantity field in use. Both branches bind column
                ' 5 to Menge and allow editing only when SetLocked permits.
                If .sMengenFeld = "AuftragsMenge" Or .sMengenFeld = "LVMenge" Then
                    Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(5, sgColWidth(5), 0, Trt("Menge"), "Menge", GetType(Double), True, SetLocked(False), 3, "", TColumnKind.ColumnMenge, TBidderKind.None, Nothing))
                Else
                    Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(5, sgColWidth(5), 0, Trt("M. verbaut"), "Menge", GetType(Double), True, SetLocked(False), 3, "", TColumnKind.ColumnMenge, TBidderKind.None, Nothing))
                End If

                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(6, sgColWidth(6), 6, Trt("Dim"), "Dimension", GetType(String), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))
            End If

            ' In compact mode sHeader is not set here, so column 2 gets the caption the field last
            ' held.
            If .bKompakt = 0 Then sHeader = Trt("Kurztext")
            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(2, sgColWidth(2), 80, sHeader, "Kurztext", GetType(String), False, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))


            ' Horizontal non-compact layouts tag column 6 with the same |E marker that
            ' MakeColumnsForBiddersNonCompact puts on the last column of each bidder block.
            If Not .bVertikal And Not .bKompakt Then AFlexCalcGrid.Cols(IIf(True, 6, 5)).UserData = "0|E"
            ' When star filling is on but neither EP nor surcharge columns are produced, every GB
            ' column gets 100 extra width through nDazu.
            If .bFuelleStern And .bFuelleFeld1 = 0 And .bFuelleFeld2 = 0 AndAlso Not .bKompakt Then
                nDazu = 100
            End If
        End With
    End Sub

    ''' <summary>
    ''' In compact mode each bidder gets a single string column named "F" plus (cursor - 5). The
    ''' first bidder lands at column 7 and is named F2.
    ''' </summary>
    Private Sub MakeColumnsForBiddersCompact(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, ByVal nI As Integer)
        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(nAktBieterCol - 5))

            ' Makes the header row current before the caption is built.
            AFlexCalcGrid.Row = 0
            nRang = 0

            ' The bidder number is shown only when names are shown too. It becomes " (" plus the
            ' translated Nr. plus the number plus ")", or nothing when the number is blank.
            If .bBieterNrInHeader And Not .bOhneBieterNam Then

                snI = Trim(_Sender.EPSCalcParam.Bidders(nI).sBieterNr)
                If snI <> "" Then snI = " (" & Trt("Nr.") & snI & ")"
            Else
                snI = ""
            End If

            ' With net sort mode 2, the rank goes on a second caption line. A rank of -1 marks a
            ' named, real, incomplete bid as unvollständig, while rows with rank 0 (mean, ideal or
            ' no id) get no second line.
            If _Sender.EPSCalcParam.nNettoSort = 2 Then
                ' Rang aufnehmen
                ' 15.02.2021: wegen Problem bei der Rangvergabe ohne GdB-Angaben
                nRang = nGetBruttoRang_InBieterRec(nI)
                sHeader = _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname & snI
                If nRang > 0 Then
                    sHeader = sHeader & vbLf & Trt("Rang: ") & nRang
                Else
                    If _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname <> Trt("Mittelpreis") And _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname <> _sKalkulationspreise And _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname <> Trt("Idealbieter") And _Sender.EPSCalcParam.Bidders(nI).lBieterId > 0 And InStr(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, Trt("Ideal") & "/") = 0 Then
                        If nRang = -1 Then sHeader = String.Format("{0}{1}unvollständig", sHeader, vbLf)
                    End If
                End If
            Else
                ' sAdr_Ort eintragen
                sHeader = (_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname & snI) + IIf(_Sender.EPSCalcParam.Bidders(nI).sAdr_Ort = "", "", vbLf & Qualevia.Allgemein.Base.ModBpIniNET.Left(_Sender.EPSCalcParam.Bidders(nI).sAdr_Ort, 20))
            End If
            ' Width comes from slot 9, which the EP columns of the non-compact layout also use.
            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(9), 30, sHeader, "F" + sF, GetType(String), True, True, 0, "", TColumnKind.None, TBidderKind.None, Nothing))
            ' Only bidders with a positive id that are not the mean-price or ideal row get the
            ' B|<id> tag.
            If _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname <> Trt("Mittelpreis") And _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname <> Trt("Idealbieter") And _Sender.EPSCalcParam.Bidders(nI).lBieterId > 0 Then
                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds the unit-price column for one bidder and attaches formulas by bidder kind. The caption
    ''' depends on landscape mode, long-text printing and name length.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactEP(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            ' Example: with five columns per bidder, bidder 2 gets field number 1 + 2 * 5 = 11, so
            ' the field is F11.
            sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnEP, nI)))

            Dim nBidderKind As TBidderKind = CheckBidder(nI)

            If Not .bVertikal Then
                AFlexCalcGrid.Row = 0
                ' Landscape mode puts name, label and currency into one caption; only real bidders
                ' show the label in parentheses.
                If LandScape() Then
                    If nBidderKind = TBidderKind.RealBidder Then
                        sHeader = String.Format("{0} ({1}){2}{3} {4}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, snI, vbLf, Trt("EP in"), sWaehrung)
                    Else
                        sHeader = String.Format("{0} {1}{2} {3}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, vbLf, Trt("EP in"), sWaehrung)
                    End If
                Else

                    If .nLvDruck > 0 Then
                        sHeader = String.Format("{0}{1}    ", Trt("Einheitspreis"), vbLf)
                    Else
                        ' Names longer than 14 characters with a space at or after position 9 are
                        ' split at that space. "Mustermann Bau GmbH" gives "Mustermann " on the
                        ' first line and "Bau GmbH (label) " on the second. The IIf suffix is
                        ' empty in this branch because the length test already holds.
                        If Len(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname) > 14 And InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") > 0 Then
                            sHeader = String.Format("{0}{1}{2} ({3}) {4}", Qualevia.Allgemein.Base.ModBpIniNET.Left(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") + 8), vbLf,
                                                     Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") + 9), snI, IIf(Len(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname) > 14, "", Trt("EP")))
                        Else
                            sHeader = String.Format("{0} ({1}){2}{3}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, snI, vbLf, Trt("EP"))
                        End If
                    End If
                End If

                ' Horizontal EP columns are tagged "<label>|A|". In landscape mode, B|<id> is
                ' appended further down.
                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|A|", snI)
            Else
                ' The vertical layout handles only the first bidder, so the caption is just EP and
                ' the currency.
                sHeader = String.Format("{0} {1}", Trt("EP in"), sWaehrung)
            End If

            ' The definitions attached to this column resolve their offsets from nAktBieterCol as
            ' it stands now, after the increment.
            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)

            Select Case nBidderKind
            Case TBidderKind.RealBidder
                FillFormulaItemsForEPColumn(cCellCalcDefs)
                FillGroupItemsForEPColumn(cCellCalcDefs)
            Case TBidderKind.MeanBidder
                FillFormulaItemsForMeanBidderEPColumn(cCellCalcDefs)
            Case TBidderKind.IdealBidder
                FillFormulaItemsForIdealBidderEPColumn(cCellCalcDefs)
            ' The two further ideal rows get no EP formulas.
            Case TBidderKind.IdealBidder1
            Case TBidderKind.IdealBidder2
            End Select

            ' Landscape mode and long-text printing bind the column as Double, otherwise as
            ' String. It is editable only when SetLocked allows.
            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(9),
                        30, sHeader, "F" + sF, IIf(LandScape() Or .nLvDruck > 0, GetType(Double), GetType(String)), True, SetLocked(False), _nEpRund, "",
                        TColumnKind.ColumnEP, nBidderKind, cCellCalcDefs))

            ' Surcharge mode keeps the EP column but hides it.
            If .bZus Then
                AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
            End If

            ' Appends to the tag set above. In the vertical layout no tag was set before.
            If LandScape() And .nLvDruck = 0 Then
                AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the surcharge-percent column (4 decimals) for one bidder. Only real bidders get the
    ''' group definition.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactZu(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            ' Example: bidder 0 with five columns per bidder gets field number 2, so the field is
            ' F2.
            sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnZu, nI)))
            sHeader = ""

            If Not .bVertikal Then
                Dim nHeaderBidderKind As TBidderKind = CheckBidder(nI)
                If nHeaderBidderKind = TBidderKind.RealBidder Then
                    ' Real bidders start the caption with their label; other rows get only the
                    ' line break.
                    sHeader = String.Format(" ({0}){1}", snI, vbLf)
                Else
                    sHeader = String.Format("{0}", vbLf)
                End If
                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)
            Dim nBidderKind As TBidderKind = CheckBidder(nI)
            If nBidderKind = TBidderKind.RealBidder Then
                FillGroupItemsForZuColumn(cCellCalcDefs)
            End If

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(10),
                        10, sHeader & Trt("Zu.%"), "F" & sF, GetType(Double), True, SetLocked(False), 4, "", TColumnKind.ColumnZu, nBidderKind, cCellCalcDefs))

            If .bZuProzAusblenden Then
                AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
            End If

            If LandScape() And .nLvDruck = 0 Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the offered-quantity column. Its field is named Qty_&lt;bidder index&gt;, for example
    ''' Qty_0 for the first bidder.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactQty(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(nAktBieterCol - 6))

            sHeader = ""
            If Not .bVertikal Then
                sHeader = String.Format(" ({0}){1}", snI, vbLf)

                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)

            Dim nBidderKind As TBidderKind = CheckBidder(nI)
            ' Only mean and ideal rows get formulas, an average or a minimum over the bidders'
            ' quantity values. Real bidders get none.
            Select Case nBidderKind
            Case TBidderKind.RealBidder
            Case TBidderKind.MeanBidder
                FillFormulaItemsForQtyColumnOfMeanBidder(cCellCalcDefs)
            Case TBidderKind.IdealBidder, TBidderKind.IdealBidder1, TBidderKind.IdealBidder2
                FillFormulaItemsForQtyColumnOfIdealBidder(cCellCalcDefs)
            End Select

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(7),
                        10, sHeader & Trt("Menge"), String.Format("Qty_{0}", nI), GetType(Double), True, SetLocked(False), 3, "", TColumnKind.ColumnQty, nBidderKind, cCellCalcDefs))

            If Not .bShowQty Then
                AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
            End If

            If LandScape() And .nLvDruck = 0 Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the actual-quantity column. It is always locked, and its formula falls back to the item
    ''' quantity.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactRealQty(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            ' The field suffix is the cursor minus 6. For example, at column 8 the field is
            ' RealQty2.
            sF = Trim(Str(nAktBieterCol - 6))

            sHeader = ""
            If Not .bVertikal Then
                sHeader = String.Format(" ({0}){1}", snI, vbLf)

                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)
            FillGroupItemsForRealQtyColumn(cCellCalcDefs)

            ' The formula takes the column just left of this one, which is the Qty column when
            ' bMakeQty is on. When that cell is empty, it uses column 5.
            FillFormulaItemsForRealQtyColumnofRealBidder(cCellCalcDefs)

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(8),
                        10, sHeader & "Akt. Menge", "RealQty" + sF, GetType(Double), True, True, 3, "", TColumnKind.None, CheckBidder(nI), cCellCalcDefs))

            If Not .bShowRealQty Then
                AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
            End If

            If LandScape() And .nLvDruck = 0 Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the locked column for the unit price including surcharge of a real bidder.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactEpZu(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(nAktBieterCol - 6))

            sHeader = ""
            If Not .bVertikal Then
                sHeader = String.Format(" ({0}){1}", snI, vbLf)

                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)

            ' Reads the EP column at c-2 and the surcharge column at c-1. For example, EP 50 with
            ' 10 % gives ROUND(50 * 110/100) = 55, rounded to _nEpRund decimals.
            FillFormulaItemsForEpZuColumnOfRealBidder(cCellCalcDefs)
            FillGroupItemsForEPZuColumn(cCellCalcDefs)

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(11),
                        10, sHeader & "EP inkl. Zu", "EpZu" + sF, GetType(Double), True, True, _nEpRund, "", TColumnKind.None, CheckBidder(nI), cCellCalcDefs))

            If Not .bShowEpInklZu Then
                AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
            End If

            If LandScape() And .nLvDruck = 0 Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Builds the GB caption. In portrait mode without long-text printing, it also records the full
    ''' caption in cCollHeader4Zus. In every case it resets the column's UserData to
    ''' "&lt;label&gt;|".
    ''' </summary>
    Private Function MakeHeaderCaptionForGB(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, ByVal nI As Integer) As String

        Dim sRet As String = String.Empty

        With _Sender.EPSCalcParam
            If LandScape() Then
                Dim nBidderKind As TBidderKind = CheckBidder(nI)
                If nBidderKind = TBidderKind.RealBidder Then
                    sRet = String.Format("{0} ({1}){2}{3} {4}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, snI, vbLf, Trt("GB in"), sWaehrung)
                Else
                    sRet = String.Format("{0} {1}{2} {3}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, vbLf, Trt("GB in"), sWaehrung)
                End If

            Else
                If .nLvDruck > 0 Then
                    sRet = String.Format("{0}{1}    ", Trt("Gesamtbetrag"), vbLf)
                Else
                    ' Same split rule as the EP caption. The parenthesised label is left out when
                    ' it is blank after trimming.
                    If Len(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname) > 14 And InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") > 0 Then
                        Dim s As String = Qualevia.Allgemein.Base.ModBpIniNET.Left(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") + 8) & vbLf & Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, InStr(Mid(_Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, 9), " ") + 9) & IIf(Trim(snI) = "", " ", String.Format(" ({0}) ", snI))

                        ' When surcharge percent is hidden, only the translated GB text stays in
                        ' the visible caption; the full text still goes to sHeader4Zus.
                        If .bZuProzAusblenden Then
                            sRet = vbLf & Trt("GB")
                        Else
                            sRet = IIf(.bZuProzAusblenden, "", s) + Trt("GB")
                        End If

                        sHeader4Zus = s & Trt("GB")
                    Else
                        ' For short names, the name-and-label part is dropped only when surcharge
                        ' percent is hidden and surcharge mode is off.
                        sRet = String.Format("{0}{1} {2}", IIf(.bZuProzAusblenden And Not .bZus, "", String.Format("{0} ({1})", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, snI)) + vbLf, Trt("GB in"), sWaehrung)

                        sHeader4Zus = String.Format("{0}{1}{2} {3}", _Sender.EPSCalcParam.Bidders(nI).sAdr_Suchname, IIf(snI = "", "", String.Format(" ({0})", snI)) + vbLf, Trt("GB in"), sWaehrung)
                    End If

                    ' The key is "F" & sF, so the caller must set sF to this GB column's field
                    ' before calling.
                    cCollHeader4Zus.Add(sHeader4Zus, "F" & sF)
                End If
            End If

            AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
        End With

        Return sRet
    End Function

    ''' <summary>
    ''' Adds the total (GB) column for one bidder and attaches formula and group definitions by
    ''' bidder kind.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactGB(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnGB, nI)))
            If Not .bVertikal Then
                sHeader = MakeHeaderCaptionForGB(AFlexCalcGrid, nI)
            Else
                sHeader = String.Format("{0} {1}", Trt("GB in"), sWaehrung)
            End If
            ' A GB column is never narrower than the EP width.
            If sgColWidth(12) < sgColWidth(9) Then sgColWidth(12) = sgColWidth(9)

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)

            Select Case CheckBidder(nI)
                Case TBidderKind.RealBidder
                    FillFormulaItemsForGBColumn(cCellCalcDefs)
                    FillGroupItemsForGBColumn(cCellCalcDefs)
                Case TBidderKind.MeanBidder
                    FillFormulaItemsForMeanBidderGBColumn(cCellCalcDefs)
                    FillGroupItemsForMeanBidderGBColumn(cCellCalcDefs)
                Case TBidderKind.IdealBidder
                    FillFormulaItemsForIdealBidderGBColumn(cCellCalcDefs)
                    FillGroupItemsForIdealBidderGBColumn(cCellCalcDefs)
                Case TBidderKind.IdealBidder1
                Case TBidderKind.IdealBidder2
            End Select

            ' Width is slot 12 plus nDazu plus 500 when bZus is a ±1 flag, because Math.Abs turns
            ' True into 1. For example, 1300 + 0 + 500 = 1800. The column shows two decimals and
            ' is locked.
            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(12) + nDazu + Math.Abs(.bZus) * 500, 20, sHeader, "F" & sF, IIf(LandScape(), GetType(Double), GetType(String)), True, True, 2, "", TColumnKind.ColumnGB, CheckBidder(nI), cCellCalcDefs))

            ' In horizontal surcharge mode, the cursor is taken from the grid's current column,
            ' and the tags below go to that column.
            If Not .bVertikal And .bZus Then
                AFlexCalcGrid.Row = 0
                nAktBieterCol = AFlexCalcGrid.Col
            End If

            ' Appends Bidder=<id> to the tag that MakeHeaderCaptionForGB set in horizontal
            ' layouts.
            AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("Bidder={0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
            If LandScape() And .nLvDruck = 0 Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the GB deviation-percent column. Its formulas read the GB column on its left (c-1) and
    ''' the absolute-deviation column on its right (c+1), which the caller creates next.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactAbwGBProz(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnGBAbwProz, nI)))
            sHeader = ""

            Dim nBidderKind As TBidderKind = CheckBidder(nI)

            If Not .bVertikal Then
                If nBidderKind = TBidderKind.RealBidder Then
                    sHeader = String.Format(" ({0}){1}", snI, vbLf)
                Else
                    sHeader = String.Format("{0}", vbLf)
                End If

                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)
            ' Example for a P row: GB 110 with absolute deviation 10 gives
            ' ROUND(110*100/(110-10),2) = 110. A blank or zero deviation gives 100.
            FillFormulaItemsForDeltaProz(cCellCalcDefs)

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(13), 10, sHeader & "%", "F" & sF, IIf(LandScape(), GetType(Double), GetType(String)), True, True, 1, "", TColumnKind.None, nBidderKind, cCellCalcDefs))

            ' Here the B|<id> tag depends only on landscape mode, not on long-text printing.
            If LandScape Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the absolute GB deviation column. It is created for real and mean rows whether or not
    ''' bFuelleFeld4 is set, and it is visible only when bMitProzInDM is set.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactAbwGBAbs(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            nAktBieterCol = nAktBieterCol + 1
            sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnGBAbwAbs, nI)))
            sHeader = ""
            Dim nBidderKind As TBidderKind = CheckBidder(nI)
            If Not .bVertikal Then
                If nBidderKind = TBidderKind.RealBidder Then
                    sHeader = String.Format(" ({0}){1}", snI, vbLf)
                Else
                    sHeader = String.Format("{0}", vbLf)
                End If
                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
            End If

            ' A zero width in slot 14 falls back to the EP width.
            If sgColWidth(14) = 0 Then sgColWidth(14) = sgColWidth(9)

            Dim cCellCalcDefs = New List(Of clsCellCalcDefItem)
            FillFormulaItemsForDeltaAbs(cCellCalcDefs)

            AFlexCalcGrid.Cols(nAktBieterCol).Visible = _Sender.EPSCalcParam.bMitProzInDM

            Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(14),
                                        20, String.Format("{0}{1} {2}", sHeader, Trt("Abw.GB"), sWaehrung), "F" & sF, IIf(LandScape(), GetType(Double), GetType(String)), True, True, 2, "", TColumnKind.None, nBidderKind, cCellCalcDefs))

            If LandScape() Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Adds the note column only when note numbers or note hints are enabled.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompactNotiz(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            If (.bNotizNr Or .bNotizhinweis) Then
                nAktBieterCol = nAktBieterCol + 1
                sF = Trim(Str(BidderColFieldIndex(TColumnKind.ColumnNotiz, nI)))
                ' For the mean bidder (nI = nMittelBieter - 1) the note column gets no header
                ' and, in the horizontal layout, is hidden.
                If nI <> _Sender.EPSCalcParam.nMittelBieter - 1 Then
                    sHeader = "Notiz "
                    If Not .bVertikal Then
                        sHeader = String.Format(" ({0}){1}Notiz", snI, vbLf)
                    End If
                Else
                    sHeader = ""
                End If
                ' Widths below 600 are replaced by 1300.
                If sgColWidth(15) < 600 Then sgColWidth(15) = 1300

                ' Notes are locked plain-string columns with no bidder kind and no formulas.
                Call _FlexHelper.SetFlexCol(AFlexCalcGrid, New clsFlexCalcGridHelper.clsSetFlexColParams(nAktBieterCol, sgColWidth(15), 40, sHeader, "F" & sF, GetType(String), False, True, 1, "", TColumnKind.None, TBidderKind.None, Nothing))

                If nI = _Sender.EPSCalcParam.nMittelBieter - 1 And Not .bVertikal Then
                    AFlexCalcGrid.Cols(nAktBieterCol).Visible = False
                End If

                If Not .bVertikal Then
                    AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|", snI)
                End If

                If LandScape() Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Builds all columns of one bidder in a fixed order: Qty, RealQty, EP, Zu, EpZu, GB, deviation
    ''' %, deviation absolute, note. The order matters because formula offsets such as c-1 or c+1
    ''' assume those neighbours. It returns False in the vertical layout.
    ''' </summary>
    Private Function MakeColumnsForBiddersNonCompact(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, nI As Integer) As Boolean

        With _Sender.EPSCalcParam
            ' Named real entries get "Nr.<number>" when numbers are shown. In sort mode 2 they get
            ' the gross rank, such as "2." (or three blanks if unranked). Otherwise they get the
            ' 1-based position, for example "1." for index 0. Mean, ideal and unnamed entries get
            ' three blanks.
            If .Bidders(nI).sAdr_Suchname <> Trt("Mittelpreis") And .Bidders(nI).sAdr_Suchname <> Trt("Idealbieter") And .Bidders(nI).sAdr_Suchname <> "" Then
                If .bBieterNrInHeader And Not .bOhneBieterNam Then
                    snI = Trt("Nr.") & Trim(_Sender.EPSCalcParam.Bidders(nI).sBieterNr)
                Else
                    If .nNettoSort = 2 Then
                        ' Rang vor Namen und bei allen aufnehmen
                        nRang = nGetBruttoRang_InBieterRec(nI)
                        If nRang > 0 Then
                            snI = Trim(nRang) & "."
                        Else
                            snI = "   "
                        End If

                    Else
                        snI = Trim(nI + 1) & "."
                    End If
                End If
            Else
                snI = "   "
            End If

            ' Quantity columns exist only for real bidders.
            Dim nQtyBidderKind As TBidderKind = CheckBidder(nI)
            If nQtyBidderKind = TBidderKind.RealBidder Then
                If .bMakeQty Then MakeColumnsForBiddersNonCompactQty(AFlexCalcGrid, nI)

                If .bMakeRealQty Then MakeColumnsForBiddersNonCompactRealQty(AFlexCalcGrid, nI)

            End If

            If .bFuelleFeld1 Then
                MakeColumnsForBiddersNonCompactEP(AFlexCalcGrid, nI)
            End If

            If .bFuelleFeld2 Then
                MakeColumnsForBiddersNonCompactZu(AFlexCalcGrid, nI)
            End If

            Dim nBidderKind As TBidderKind = CheckBidder(nI)
            If nBidderKind = TBidderKind.RealBidder AndAlso .bMakeEpInklZu Then
                MakeColumnsForBiddersNonCompactEpZu(AFlexCalcGrid, nI)
            End If

            If .bFuelleFeld3 Then
                MakeColumnsForBiddersNonCompactGB(AFlexCalcGrid, nI)
            End If

            Dim bidderKind As TBidderKind = CheckBidder(nI)
            ' Mean rows also get the deviation and note columns; ideal rows stop after GB.
            Select Case bidderKind
                Case TBidderKind.RealBidder, TBidderKind.MeanBidder
                    If .bFuelleFeld4 Then
                        MakeColumnsForBiddersNonCompactAbwGBProz(AFlexCalcGrid, nI)
                    End If

                    MakeColumnsForBiddersNonCompactAbwGBAbs(AFlexCalcGrid, nI)

                    If (.bNotizNr Or .bNotizhinweis) Then
                        MakeColumnsForBiddersNonCompactNotiz(AFlexCalcGrid, nI)
                    End If
            End Select

            ' The last column created for the bidder gets "<label>|E|", which replaces its earlier
            ' tag instead of appending to it. Landscape mode then re-adds B|<id>.
            If Not .bVertikal And Not .bKompakt Then
                AFlexCalcGrid.Cols(nAktBieterCol).UserData = String.Format("{0}|E|", snI)

                If LandScape() Then AFlexCalcGrid.Cols(nAktBieterCol).UserData += String.Format("B|{0}", _Sender.EPSCalcParam.Bidders(nI).lBieterId)
            End If

            ' False in the vertical layout ends the loop in MakeColumnsForBidders after the first
            ' entry.
            Return Not .bVertikal
        End With
    End Function

    ''' <summary>
    ''' Visits entries in index order from 0 to nAnzBieterPlus - 1. CheckBidder decides per index
    ''' whether an entry is a real, mean or ideal row.
    ''' </summary>
    Private Sub MakeColumnsForBidders(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid)

        With _Sender.EPSCalcParam
            For nI As Integer = 0 To _Sender.EPSCalcParam.nAnzBieterPlus - 1
                If .bKompakt Then
                    Call MakeColumnsForBiddersCompact(AFlexCalcGrid, nI)
                Else
                    If Not MakeColumnsForBiddersNonCompact(AFlexCalcGrid, nI) Then Exit For
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Gross rank counts the complete entries that are neither mean-price nor ideal (and whose name
    ''' differs from _sKalkulationspreise) with a gross price at or below this bidder's, itself
    ''' included. Complete bids of 90, 100 and 120 get ranks 1, 2 and 3, and two bids both at 100
    ''' both get rank 2. It returns -1 for an incomplete bid and 0 for mean, ideal or id-less rows.
    ''' </summary>
    Private Function nGetBruttoRang_InBieterRec(ByVal nIWanted As Integer) As Integer
        ' Liefert bei EpKomplett für den angegebenen Bieter nI den Restbruttorang der Nachfolger
        Dim j As Integer
        Dim nNachVorR As Integer = 0
        Dim nRet As Integer

        With _Sender.EPSCalcParam
            If .Bidders(nIWanted).nKomplett = 0 Then
                nRet = -1
            ElseIf .Bidders(nIWanted).sAdr_Suchname = Trt("Mittelpreis") Or .Bidders(nIWanted).sAdr_Suchname = _sKalkulationspreise Or .Bidders(nIWanted).sAdr_Suchname = Trt("Idealbieter") Or .Bidders(nIWanted).lBieterId <= 0 Then
                nRet = 0
            Else
                ' noch nicht so häufig benötigt, dass Vorrätekalkulation lohnte
                For j = 0 To _Sender.EPSCalcParam.nAnzBieterPlus - 1
                    If .Bidders(j).sAdr_Suchname <> Trt("Mittelpreis") And .Bidders(j).sAdr_Suchname <> _sKalkulationspreise And .Bidders(j).sAdr_Suchname <> Trt("Idealbieter") Then
                        ' nachher unbedingt noch berücksichtigen, dass Brutto gleich ist
                        If .Bidders(j).cBrutto <= .Bidders(nIWanted).cBrutto And .Bidders(j).nKomplett <> 0 Then
                            nNachVorR = nNachVorR + 1
                        End If
                    End If
                Next
                nRet = nNachVorR
            End If
        End With

        nGetBruttoRang_InBieterRec = nRet
    End Function

    ''' <summary>
    ''' Writes a width list to key EPS-Cols&lt;n&gt; of section LV-Opts. Captured widths are written
    ''' only when AOrig is False and the short-text slot exceeds 2000; otherwise the given default
    ''' list is written.
    ''' </summary>
    Private Sub SaveColumnWith(ByVal ACols() As Single, ByVal AWhich As Integer, ByVal AOrig As Integer, ByVal AReihe As String)

        Dim i As Integer

        If Not AOrig And ACols(2) > 2000 Then
            AReihe = ""
            For i = 1 To ACols.Length - 1
                ' Builds "w1|w2|...|" with a trailing pipe. Each entry keeps the leading space
                ' from Str, which Val ignores when reading back.
                AReihe = String.Format("{0}{1}|", AReihe, Str(ACols(i)))
            Next
        End If

        ' Str puts a leading space before a positive number and Trim removes it, so the key reads
        ' EPS-Cols2, not EPS-Cols 2.
        If Qualevia.Allgemein.Base.ModBpIniNET.Bechwin_Schreiben("LV-Opts", "EPS-Cols" & Trim(Str(AWhich)), AReihe) Then
        End If
    End Sub

    ''' <summary>
    ''' Fills slots 1 to 15 from a pipe list: the stored entry (with the default list passed along)
    ''' unless bOrig is set, in which case the default list itself. Arrays are reference types, so
    ''' the writes reach the caller's array even though it is passed ByVal.
    ''' </summary>
    Private Shared Sub LoadColumnWith(ByVal sgCols() As Single, ByVal nWhich As Integer, ByVal bOrig As Integer, ByVal sReihe As String)

        Dim i As Integer
        Dim nIPos As Long

        If Not bOrig Then
            sReihe = Qualevia.Allgemein.Base.ModBpIniNET.Bechwin_Eintrag("LV-Opts", "EPS-Cols" & Trim(Str(nWhich)), sReihe)
        End If

        For i = 1 To 15
            sgCols(i) = Val(Qualevia.Allgemein.Base.FunktionenNET.UParseString(nIPos, sReihe, "|"))
            ' After the last entry UParseString would start again at the front of the list.
            If nIPos = 0 Then sReihe = ""
            ' Slots 7 to 15 that parse as 0 become 1300, while slots 1 to 6 keep 0; layout 3, for
            ' example, leaves the number column at 0. The default lists for layouts 0 to 3 have 11
            ' entries, so their slots 12 to 15 end up at 1300.
            If i > 6 And sgCols(i) = 0 Then
                sgCols(i) = 1300
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the default width list for layout key nWhich, then saves when bwrite is set and loads
    ''' otherwise. A key outside 0 to 4 leaves the default list empty.
    ''' </summary>
    Private Sub MakeINI_EPSCols(ByRef sgCols() As Single, ByVal nWhich As Integer, ByVal bwrite As Integer, ByVal bOrig As Integer)

        Dim s0 As String = String.Empty

        Select Case nWhich
            Case 0
                s0 = "1000|3000|400|900|800|1300|700|1300|900|1300|1300|"
            Case 1
                s0 = "900|3000|400|900|600|1200|700|1200|800|1300|1300|"
            Case 2
                ' Kompakt
                s0 = "800|3000|400|900|800|1500|500|1200|500|1300|1300|"
            Case 3
                s0 = "0|3000|400|900|800|1300|600|1300|900|1000|1300|"
            Case 4
                ' Auswerten nach Positionen als xls-Datei
                ' ab 4.012.0022
                s0 = "1000|3000|400|400|900|800|1300|1300|1300|600|1300|1300|1300|1300|1300|"
        End Select

        If bwrite Then
            Call SaveColumnWith(sgCols, nWhich, bOrig, s0)
        Else
            LoadColumnWith(sgCols, nWhich, bOrig, s0)
        End If
    End Sub

#Region "Calculation Formula Contribution"

#Region "GB"

    ''' <summary>
    ''' Formulas for a real bidder's GB column: P rows, H rows (ST: and ZU:) and E rows (NETTO to
    ''' BRUTTOINKLSKONTO). The H rows are repeated with Param MitNotAb. Each pipe-separated
    ''' TemplateParams entry fills the placeholder with the same number.
    ''' </summary>
    Private Sub FillFormulaItemsForGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        ' Offsets count back from the GB column c. When RealQty, EP, Zu and EpZu precede it, c-4
        ' is RealQty and c-1 is EpZu, so the P row gives ROUND(RealQty * EpZu, 2) unless the tests
        ' on columns 3 and 4 blank it.
        Dim oFormulaTemplateItem As New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF({0}="""","""",IF(AND({1}<>""X"",OR({2}="""",AND(LEFT({3},1)<>""U"",LEFT({4},1)<>""A"",MID({5},2,1)<>""E""))),IF(OR({6}="""",{7}=""""),"""",ROUND({8} * {9}, 2)),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$C{5}|$C{6}|$C{7}|$C{8}|$C{9}", {nAktBieterCol - 1, 4, 3, 3, 3, 3, nAktBieterCol - 4, nAktBieterCol - 1, nAktBieterCol - 4, nAktBieterCol - 1})
        }

        oFormulaCalcDef = oFormulaTemplateItem

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Under that same layout, ZU position rows give c-3 (EP) as a percentage of |c-2| (Zu).
        ' For example, 200 and 5 give 10.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "ROUND({0} / 100 * ABS({1}),2)",
            .TemplateParams = String.Format("$C{0}|$C{1}", nAktBieterCol - 3, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Subtotal rows sum the group named from $NH_ and this column's number.
        ' FillGroupItemsForGBColumn registers the same name.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Param = "MitNotAb",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Takes the row above times (100 + c-2)/100. For example, 1000 with 5 gives 1050.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Param = "MitNotAb",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Example: a row above of 1000 and a c-2 value of 19 give 190. A blank c-2 cell gives a
        ' blank result.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "ZU",
            .Template = "IF({0}="""","""",ROUND({1} / 100 * {2},2))",
            .TemplateParams = String.Format("$C{0}|$R{1}|$C{2}", nAktBieterCol - 2, -1, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Sums the two rows above.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Template = "SUM({0},{1})",
            .TemplateParams = String.Format("$R{0}|$R{1}", -2, -1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "MWST",
            .Template = "ROUND({0} / 100 * ABS({1}),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTO",
            .Template = "SUM({0},{1})",
            .TemplateParams = String.Format("$R{0}|$R{1}", -2, -1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' Scales the row above by (100 + c-2)/100, as in the H ZU rows.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTOINKLSKONTO",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Mean-row GB: the sum of $EGB_ divided by the value of the $F expression, shown only when
    ''' that value is positive. The H ZU rows take the percentage from c-1. Mean rows get no EpZu
    ''' column, so c-1 is the Zu column when one is created.
    ''' </summary>
    Private Sub FillFormulaItemsForMeanBidderGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF(({0})>0, ROUND(SUM({1})/({2}),{3}), """")",
            .TemplateParams = String.Format("$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|$EGB_|$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|{0}", 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Param = "MitNotAb",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Param = "MitNotAb",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)


        ' ZU position rows use the same rounded average as plain position rows.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "IF(({0})>0, ROUND(SUM({1})/({2}),{3}), """")",
            .TemplateParams = String.Format("$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|$EGB_|$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|{0}", 2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' The closing E rows average the same way but without ROUND.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Template = "IF(({0})>0, SUM({1})/({2}), """")",
            .TemplateParams = "$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|$EGB_|$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+"""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTO",
            .Template = "IF(({0})>0, SUM({1})/({2}), """")",
            .TemplateParams = "$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|$EGB_|$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+"""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTOINKLSKONTO",
            .Template = "IF(({0})>0, SUM({1})/({2}), """")",
            .TemplateParams = "$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+""|$EGB_|$FCheckValuesOfRange;GB_;AND(%0<>"""",%0<>0);""+"""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Group registrations for a real bidder's GB column. Each row type joins the group named from
    ''' $NH_ and this column's number. The $EGB_ entries tie the column to the name that the mean
    ''' formula's SUM also uses.
    ''' </summary>
    Private Sub FillGroupItemsForGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "E",
            .LineTypeEx = "BRUTTO",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "E",
            .LineTypeEx = "BRUTTOINKLSKONTO",
            .Template = "{0}",
            .TemplateParams = "$EGB_"
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

    ''' <summary>
    ''' Mean rows register only the $NH_ groups and no $EGB_ entry.
    ''' </summary>
    Private Sub FillGroupItemsForMeanBidderGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

    ''' <summary>
    ''' Ideal rows register the same three $NH_ groups as mean rows and no $EGB_ entry.
    ''' </summary>
    Private Sub FillGroupItemsForIdealBidderGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)

        oStCalcDef = New clsGroupDefinitionItem With {
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "{0}_{1}",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

#End Region

#Region "EP"

    ''' <summary>
    ''' The mean row's EP formula for P rows sums $EEP_, which is the name registered here by the
    ''' EpZu columns.
    ''' </summary>
    Private Sub FillGroupItemsForEPZuColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .Column = 5,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}",
            .TemplateParams = "$EEP_"
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

    ''' <summary>
    ''' The EP columns of real bidders register under $EEE_, which the mean row's EP formula sums
    ''' for ZU rows.
    ''' </summary>
    Private Sub FillGroupItemsForEPColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .Column = 5,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}",
            .TemplateParams = "$EEE_"
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

    ''' <summary>
    ''' Surcharge columns of real bidders register under $EZU_ for ZU position rows.
    ''' </summary>
    Private Sub FillGroupItemsForZuColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .Column = 4,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "{0}",
            .TemplateParams = "$EZU_"
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

#End Region

#Region "Qty/RealQty"

    ''' <summary>
    ''' RealQty columns register under $EQTY_, which the mean-row quantity formula sums.
    ''' </summary>
    Private Sub FillGroupItemsForRealQtyColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oStCalcDef As clsGroupDefinitionItem

        oStCalcDef = New clsGroupDefinitionItem With {
            .Column = 2,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "{0}",
            .TemplateParams = "$EQTY_"
        }

        ACellCalcDefs.Add(oStCalcDef)
    End Sub

#End Region

#Region "EP"

    ''' <summary>
    ''' ZU rows of a real EP column sum column c+3. That is the GB column when the Zu and EpZu
    ''' columns follow EP.
    ''' </summary>
    Private Sub FillFormulaItemsForEPColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 3,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "SUM({0})",
            .TemplateParams = String.Format("$S{0}", nAktBieterCol + 3)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Ideal EP takes the minimum over the EP_ values for P rows and over the EE_ values for ZU
    ''' rows. Blank or zero entries are replaced by a reference to A1 before MIN.
    ''' </summary>
    Private Sub FillFormulaItemsForIdealBidderEPColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 3,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "MIN({0})",
            .TemplateParams = "$FCheckValuesOfRange;EP_;IF(AND(%0<>"""",%0<>0),%0,A1);"","""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        '******************************************************************
        'neu ab 1200 - bis 1200 nur EP-Min bzw. EpZu-Min
        '******************************************************************

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 3,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "MIN({0})",
            .TemplateParams = "$FCheckValuesOfRange;EE_;IF(AND(%0<>"""",%0<>0),%0,A1);"","""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Mean EP follows the same averaging pattern as the mean GB column, rounded to _nEpRund
    ''' decimals. P rows sum $EEP_ and ZU rows sum $EEE_.
    ''' </summary>
    Private Sub FillFormulaItemsForMeanBidderEPColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
        .Column = 3,
        .LineType = "P",
        .LineTypeEx = "",
        .Template = "IF(({0})>0, ROUND(SUM({1})/({2}),{3}), """")",
        .TemplateParams = String.Format("$FCheckValuesOfRange;EP_;AND(%0<>"""",%0<>0);""+""|$EEP_|$FCheckValuesOfRange;EP_;AND(%0<>"""",%0<>0);""+""|{0}", _nEpRund)
    }

        ACellCalcDefs.Add(oFormulaCalcDef)

        '******************************************************************
        'neu ab 1200 - bis 1200 nur EP-Min bzw. EpZu-Min
        '******************************************************************

        oFormulaCalcDef = New clsFormulaTemplateItem With {
      .Column = 3,
      .LineType = "P",
      .LineTypeEx = "ZU:",
      .Template = "IF(({0})>0, ROUND(SUM({1})/({2}),{3}), """")",
      .TemplateParams = String.Format("$FCheckValuesOfRange;EE_;AND(%0<>"""",%0<>0);""+""|$EEE_|$FCheckValuesOfRange;EE_;AND(%0<>"""",%0<>0);""+""|{0}", _nEpRund)
  }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#Region "GB"

    ''' <summary>
    ''' Ideal GB takes MIN over the GB_ values, with the same exclusion tests on columns 3 and 4 as
    ''' the real GB formula. Subtotals and H ZU rows work as for the mean row, taking the percent
    ''' from c-1.
    ''' </summary>
    Private Sub FillFormulaItemsForIdealBidderGBColumn(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF(AND({0}<>""X"",OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"",MID({4},2,1)<>""E""))),MIN({5}),"""")",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {4, 3, 3, 3, 3})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "IF(AND({0}<>""X"",OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"",MID({4},2,1)<>""E""))),MIN({5}),"""")",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {4, 3, 3, 3, 3})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Param = "MitNotAb",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Param = "MitNotAb",
            .Template = "ROUND({0} * ((100 + {1})/100),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Template = "ROUND(SUM({0}_{1}),2)",
            .TemplateParams = String.Format("$NH_|{0}", nAktBieterCol)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' NETTOINKLSZU repeats the value two rows above, and BRUTTOINKLSKONTO further down repeats
        ' the row above.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Template = "{0}",
            .TemplateParams = String.Format("$R{0}", -2)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "MWST",
            .Template = "ROUND({0} / 100 * ABS({1}),2)",
            .TemplateParams = String.Format("$R{0}|$C{1}", -1, nAktBieterCol - 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTO",
            .Template = "SUM({0},{1})",
            .TemplateParams = String.Format("$R{0}|$R{1}", -2, -1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 6,
            .LineType = "E",
            .LineTypeEx = "BRUTTOINKLSKONTO",
            .Template = "{0}",
            .TemplateParams = String.Format("$R{0}", -1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#Region "Delta%"

    ''' <summary>
    ''' Percent-deviation formulas for column c. The GB column sits at c-1 and the
    ''' absolute-deviation column at c+1.
    ''' </summary>
    Private Sub FillFormulaItemsForDeltaProz(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "P",
            .Template = "IF(OR({0}="""",{1}=0), """", IF(OR({2}="""",{3}=0),100,IF(({4} - {5})>0,ROUND(({6} *100) / ({7} - {8}),2), """")))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$C{5}|$C{6}|$C{7}|$C{8}", nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol + 1, nAktBieterCol + 1, nAktBieterCol - 1, nAktBieterCol + 1, nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol + 1)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' With Param MitNotAb, the P row gives the negative of the deviation as a percentage of
        ' GB. For example, GB 110 with deviation 10 gives -9.09.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "P",
            .Param = "MitNotAb",
            .Template = "IF(OR({0}="""",{1}=0), """", IF(OR({2}="""",{3}=0), 0, ROUND(({4} / ({5} / 100)) * -1, 2)))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$C{5}", {nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol + 1, nAktBieterCol + 1, nAktBieterCol + 1, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' The H subtotal row compares GB (c-1) with the minimum over GB_. For example, 1050
        ' against a minimum of 1000 gives 105. It is blank when the first referenced cell reads
        ' inkl..
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Template = "IF({0}<>""inkl."", IF(OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"")),IF(MIN({4})>0,ROUND(({5} / MIN({6})) * 100,2),""""),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{5}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {6, 1, 3, 3, 3, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' The MitNotAb variant gives -ROUND((GB - min) * 100 / GB, 2). For example, 1050 against
        ' 1000 gives -4.76.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Param = "MitNotAb",
            .Template = "IF(AND({0}<>""inkl."",{1}<>"""",{2}<>0,{3}<>"""",{4}<>0), IF(OR({5}="""",AND(LEFT({6},1)<>""U"",LEFT({7},1)<>""A"")),-ROUND((({8} - Min({9})) * 100) / {10},2),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$C{5}|$C{6}|$C{7}|$C{8}|$C{9}|$BCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{10}", {6, 1, 12, 12, nAktBieterCol - 1, nAktBieterCol - 1, 3, 3, 3, nAktBieterCol - 1, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Template = "IF({0}<>0 , IF(OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"")),ROUND(({4} / MIN({5})) * 100,2),""""),"""")",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {12, 3, 3, 3, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Param = "MitNotAb",
            .Template = "IF(AND({0}<>"""",{1}<>0,{2}<>"""",{3}<>0), IF(OR({4}="""",AND(LEFT({5},1)<>""U"",LEFT({6},1)<>""A"")),-ROUND((({7} - Min({8})) * 100) / {9},2),""""),"""")",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$C{3}|$C{4}|$C{5}|$C{6}|$C{7}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{8}", {12, 12, nAktBieterCol - 1, nAktBieterCol - 1, 3, 3, 3, nAktBieterCol - 1, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' E rows use the same ratio to the minimum as H rows, but only when the first referenced
        ' cell is empty.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Template = "IF({0}="""", IF(OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"")),ROUND(({4} / MIN({5})) * 100,2),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$C{5}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {6, 1, 3, 3, 3, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", IF(AND({1}<>"""",{2}<>0),-ROUND((({3} - Min({4})) * 100) / {5},2),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{5}", {6, 1, nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Template = "IF({0}="""", IF(OR({1}="""",AND(LEFT({2},1)<>""U"",LEFT({3},1)<>""A"")),ROUND(({4} / MIN({5})) * 100,2),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$C{5}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {6, 1, 3, 3, 3, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 7,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", IF(AND({1}<>"""",{2}<>0),-ROUND((({3} - Min({4})) * 100) / {5},2),""""),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{5}", {6, 1, nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol - 1, nAktBieterCol - 1})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#Region "Delta Absolut"

    ''' <summary>
    ''' Absolute deviation. nColA is the GB column: two to the left when the percent column sits
    ''' between them, otherwise one.
    ''' </summary>
    Private Sub FillFormulaItemsForDeltaAbs(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim nColA As Integer = nAktBieterCol - 2
        If _Sender.EPSCalcParam.bFuelleFeld4 = 0 Then
            nColA = nAktBieterCol - 1
        End If

        Dim oFormulaCalcDef As clsFormulaTemplateItem

        ' Gives GB minus the minimum over GB_. For example, 1050 against 1000 gives 50. A zero
        ' difference or an empty or zero GB gives a blank.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Template = "IF(OR({0}="""",{1}=0), """", IF({2} - MIN({3}) <> 0,{4} - MIN({5}),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{3}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {nColA, nColA, nColA, nColA})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' With Param Bieter100Proz, the reference is $B instead of the minimum.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "P",
            .LineTypeEx = "ZU:",
            .Param = "Bieter100Proz",
            .Template = "IF(OR({0}="""",{1}=0), """", IF({2} - {3} <> 0,{4} - {5},""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|$B|$C{3}|$B", nColA, nColA, nColA, nColA)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        ' H rows give a blank when the first referenced cell reads inkl. or the GB cell is empty.
        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "H",
            .LineTypeEx = "ST:",
            .Param = "MitNotAb",
            .Template = "IF({0}<>""inkl."",IF({1}="""", """", IF({2} - MIN({3}) <> 0,{4} - MIN({5}),"""")),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {6, 1, nColA, nColA, nColA})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "H",
            .LineTypeEx = "ZU:",
            .Param = "MitNotAb",
            .Template = "IF({0}<>""inkl."",IF({1}="""", """", IF({2} - MIN({3}) <> 0,{4} - MIN({5}),"""")),"""")",
            .TemplateParams = String.Format("$C{0}:$R{1}|$C{2}|$C{3}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{4}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", {6, 1, nColA, nColA, nColA})
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "E",
            .LineTypeEx = "NETTO",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", """", IF({1} - MIN({2}) <> 0,{3} - MIN({4}),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{2}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", nColA, nColA, nColA)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "E",
            .LineTypeEx = "NETTOINKLSZU",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", """", IF({1} - MIN({2}) <> 0,{3} - MIN({4}),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{2}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", nColA, nColA, nColA)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "E",
            .LineTypeEx = "BRUTTO",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", """", IF({1} - MIN({2}) <> 0,{3} - MIN({4}),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{2}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", nColA, nColA, nColA)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 8,
            .LineType = "E",
            .LineTypeEx = "BRUTTOINKLSKONTO",
            .Param = "MitNotAb",
            .Template = "IF({0}="""", """", IF({1} - MIN({2}) <> 0,{3} - MIN({4}),""""))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""|$C{2}|$FCheckValuesOfRange;GB_;IF(AND(%0<>"""",%0<>0),%0,A1);"",""", nColA, nColA, nColA)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#Region "Qty and RealQty"

    ''' <summary>
    ''' Mean quantity: the sum of $EQTY_ divided by the $F result when that is positive, else blank.
    ''' It is not rounded.
    ''' </summary>
    Private Sub FillFormulaItemsForQtyColumnOfMeanBidder(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 1,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF(({0})>0, SUM({1})/({2}), """")",
            .TemplateParams = "$FCheckValuesOfRange;QTY_;AND(%0<>"""",%0<>0);""+""|$EQTY_|$FCheckValuesOfRange;QTY_;AND(%0<>"""",%0<>0);""+"""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Ideal quantity: the minimum of the QTY_ values, with blanks and zeros replaced by a
    ''' reference to A1.
    ''' </summary>
    Private Sub FillFormulaItemsForQtyColumnOfIdealBidder(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 1,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "MIN({0})",
            .TemplateParams = "$FCheckValuesOfRange;QTY_;IF(AND(%0<>"""",%0<>0),%0,A1);"","""
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

    ''' <summary>
    ''' Column 5 is the item quantity column, used when the cell at c-1 is empty.
    ''' </summary>
    Private Sub FillFormulaItemsForRealQtyColumnofRealBidder(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 2,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF({0}<>"""", {1}, {2})",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}", nAktBieterCol - 1, nAktBieterCol - 1, 5)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#Region "EpZu"

    ''' <summary>
    ''' Definition used by MakeColumnsForBiddersNonCompactEpZu; it rounds to _nEpRund decimals.
    ''' </summary>
    Private Sub FillFormulaItemsForEpZuColumnOfRealBidder(ByVal ACellCalcDefs As List(Of clsCellCalcDefItem))
        Dim oFormulaCalcDef As clsFormulaTemplateItem

        oFormulaCalcDef = New clsFormulaTemplateItem With {
            .Column = 5,
            .LineType = "P",
            .LineTypeEx = "",
            .Template = "IF({0}="""","""",ROUND({1} * ((100 + {2})/100),{3}))",
            .TemplateParams = String.Format("$C{0}|$C{1}|$C{2}|{3}", nAktBieterCol - 2, nAktBieterCol - 2, nAktBieterCol - 1, _nEpRund)
        }

        ACellCalcDefs.Add(oFormulaCalcDef)
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Adds as many sheet-0 columns as the grid now has, plus one row. Execute calls it after
    ''' MakeColumns, so the count is final.
    ''' </summary>
    Private Sub MakeExcelColumns(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid)

        Dim i As Integer

        For i = 0 To AFlexCalcGrid.Cols.Count - 1
            AFlexCalcGrid.XLBook.Sheets(0).Columns.Add()
        Next
        AFlexCalcGrid.XLBook.Sheets(0).Rows.Add()

    End Sub

    ''' <summary>
    ''' Captures display widths of columns 1 to 6 + BidderColCount, converted from pixels to twips,
    ''' into a freshly sized array. With five columns per bidder, that covers the fixed columns and
    ''' the first bidder's block (1 to 11).
    ''' </summary>
    Private Sub GetColumnsWidth(ByVal AFlexCalcGrid As bp_FlexCalcGrid.FlexCalcGrid, ByRef AColWidth() As Single)
        Dim iMaxColumn As Integer
        Dim iCol As Integer

        iMaxColumn = 6 + BidderColCount

        ReDim AColWidth(iMaxColumn)

        For iCol = 1 To iMaxColumn
            AColWidth(iCol) = C1.C1Excel.C1XLBook.PixelsToTwips(AFlexCalcGrid.Cols(iCol).WidthDisplay)
        Next
    End Sub

    ''' <summary>
    ''' Landscape means wide print, wide Excel or Excel with formulas. It controls Double binding,
    ''' the combined captions and the B|&lt;id&gt; tags.
    ''' </summary>
    Private Function LandScape() As Boolean
        LandScape = _Sender.EPSCalcParam.bBreit Or _Sender.EPSCalcParam.bBreit4Excel Or _Sender.EPSCalcParam.bExcelWithFormula
    End Function

    ''' <summary>
    ''' Indices below nAnzBieter are real bidders. Other indices are checked against the 1-based
    ''' positions nMittelBieter, nIdealBieter, nIdealBieter1 and nIdealBieter2, in that order. For
    ''' example, with 3 real bidders and nMittelBieter = 4, index 3 is the mean row.
    ''' </summary>
    Private Function CheckBidder(ByVal nI As Integer) As TBidderKind

        If nI <= _Sender.EPSCalcParam.nAnzBieter - 1 Then
            CheckBidder = TBidderKind.RealBidder
        ElseIf nI = _Sender.EPSCalcParam.nMittelBieter - 1 Then
            CheckBidder = TBidderKind.MeanBidder
        ElseIf nI = _Sender.EPSCalcParam.nIdealBieter - 1 Then
            CheckBidder = TBidderKind.IdealBidder
        ElseIf nI = _Sender.EPSCalcParam.nIdealBieter1 - 1 Then
            CheckBidder = TBidderKind.IdealBidder1
        ElseIf nI = _Sender.EPSCalcParam.nIdealBieter2 - 1 Then
            CheckBidder = TBidderKind.IdealBidder2
        Else
            CheckBidder = TBidderKind.None
        End If
    End Function

    ''' <summary>
    ''' Drops the references to the helper and the owner; the grid is not touched.
    ''' </summary>
    Private Sub CleanUp()
        _FlexHelper = Nothing
        _Sender = Nothing
    End Sub

    ''' <summary>
    ''' Returns the requested lock state only when editing is allowed. Otherwise every column that
    ''' asks for False is locked anyway.
    ''' </summary>
    Private Function SetLocked(ByVal AValue As Boolean) As Boolean
        If _Sender.EPSCalcParam.bAllowEditing Then
            SetLocked = AValue
        Else
            SetLocked = True
        End If
    End Function


    ''' <summary>
    ''' Returns the 1-based field number of a bidder column: slot 1 EP, 2 Zu, 3 GB, 4 deviation %, 5
    ''' deviation absolute, 6 note, plus nI times the columns per bidder. The numbers are fixed per
    ''' slot whether or not the column exists. Other kinds return 0.
    ''' </summary>
    Private Function BidderColFieldIndex(ByVal AColumnKind As TColumnKind, ByVal nI As Integer) As Integer

        Select Case AColumnKind
            Case TColumnKind.ColumnEP
                BidderColFieldIndex = 1 + nI * BidderColCount
            Case TColumnKind.ColumnZu
                BidderColFieldIndex = 2 + nI * BidderColCount
            Case TColumnKind.ColumnGB
                BidderColFieldIndex = 3 + nI * BidderColCount
            Case TColumnKind.ColumnGBAbwAbs
                BidderColFieldIndex = 5 + nI * BidderColCount
            Case TColumnKind.ColumnGBAbwProz
                BidderColFieldIndex = 4 + nI * BidderColCount
            Case TColumnKind.ColumnNotiz
                BidderColFieldIndex = 6 + nI * BidderColCount
            Case Else
                BidderColFieldIndex = 0
        End Select
    End Function

    ''' <summary>
    ''' Five value slots per bidder plus the note flag value: bNotizNr, replaced by bNotizhinweis
    ''' when that is positive. For example, 0 and 1 give 6. The result is computed once and cached.
    ''' </summary>
    Private Function GetBidderColCount() As Integer
        Dim nNotiz As Integer
        If _BidderColCount = -1 Then
            nNotiz = _Sender.EPSCalcParam.bNotizNr
            If _Sender.EPSCalcParam.bNotizhinweis > 0 Then nNotiz = _Sender.EPSCalcParam.bNotizhinweis
            _BidderColCount = 5 + nNotiz
        End If
        Return _BidderColCount
    End Function

End Class
