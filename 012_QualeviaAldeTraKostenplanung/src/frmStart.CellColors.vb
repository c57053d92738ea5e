' Colours and styles the rows of the cost-plan detail grid C1FlexGridClassicDetail from each row's
' detail record in KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol. setCellColors reads the
' project-wide settings and the grid's column indices once per call. It then walks the requested
' row range and looks up each row's record by the ID kept in RowData. Per-cell background colours
' are one of the entsperrFarbeFlex colours (held in farbwert) or sperrFarbeFlex, chosen from the
' record's Kennung, its computed flags and its dimension type. It also sets italics, grey text,
' bold text, pictures and the shading of comparison columns. In thread mode it yields to the
' message loop on each row so the cost plan can keep redrawing while the formatting runs.
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports cs = C1.Win.C1FlexGrid.Classic.CellPropertySettings

Imports Qualevia.AldeTra.BPMassen
Imports BPControlsNet
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports C1.Win.C1Ribbon

Imports Microsoft.VisualBasic
Imports C1.Win

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Farbwertung in Kostenplan"

    ''' <summary>
    ''' Processes rows parVonRow to parBisRow inclusive; rows outside FixedRows..Rows-1 are skipped,
    ''' so a range wider than the grid does no harm. With parJustVisibleRows only rows that are not
    ''' hidden and have a non-zero height are styled. With parInThread each row first checks the row
    ''' count against _RowsOfGridAtStartThread and calls DoEvents. The method returns nothing and
    ''' only changes cell properties, cell text and pictures of the grid.
    ''' </summary>
    Private Sub setCellColors(ByVal parVonRow As Integer, ByVal parBisRow As Integer, Optional ByVal parJustVisibleRows As Boolean = False, Optional ByVal parInThread As Boolean = False)
        ' The outer With is the project's active KoBKBNetAktuell; the flags below are worked out
        ' from its NachLBoderDIN once per call and are the same for every row.
        With KoProjektAktuell.KoBKBNetAktuell
            ' The trimmed KGFrei_Name1 is compared later with the trimmed NachLBoderDIN to find
            ' out whether the project uses the free classification.
            Dim aktuellesKGS18 As String = KoProjektAktuell.KGFrei_Name1.Trim
            Dim hasLB As Boolean = False
            Dim hasDIN06 As Boolean = False
            Dim hasDIN18 As Boolean = False
            Dim hasDINKGS18 As Boolean = False

            ' hasLB is true for any value that starts with "LB", for example "LB" itself or a
            ' longer LB variant. hasDIN06 and hasDIN18 need exact matches.
            If .NachLBoderDIN.StartsWith("LB") Then hasLB = True
            If .NachLBoderDIN = "DIN06" Then hasDIN06 = True
            If .NachLBoderDIN = "DIN18" Then hasDIN18 = True

            ' hasDINKGS18 can only become true when NachLBoderDIN is none of the fixed system
            ' names. For example, NachLBoderDIN "KGX " and KGFrei_Name1 " KGX" both trim to "KGX",
            ' so the flag becomes true; "LB" or "DIN93" always gives false.
            If .NachLBoderDIN = "DIN18" Or .NachLBoderDIN = "DIN06" Or .NachLBoderDIN = "DIN93" Or .NachLBoderDIN = "DIN81" Or .NachLBoderDIN = "AKS" Or .NachLBoderDIN = "LB" Then
                hasDINKGS18 = False
            Else
                If .NachLBoderDIN.Trim = aktuellesKGS18 Then
                    hasDINKGS18 = True
                Else
                    hasDINKGS18 = False
                End If
            End If

            Dim anzSysteme As Integer = 0
            If .HasLos Then anzSysteme += 1
            If .HasBauteil Then anzSysteme += 1

            ' Both arrays stay Nothing when the grid has no matching column. The colouring step
            ' near the end checks for Nothing before looping over them.
            Dim filarray() As Integer = Nothing
            Dim faarray() As Integer = Nothing

            With C1FlexGridClassicDetail
                Dim anzArray As Integer = 0
                Dim anzAarray As Integer = 0
                ' Each matching column grows its array by one with ReDim Preserve, so the indices
                ' stay in column order. For example, matches at columns 12 and 15 give filarray =
                ' {12, 15}, and the alternating shading below relies on this order.
                For i As Integer = 0 To .Cols - 1
                    Dim col As String = .ColKey(i)
                    If col.StartsWith("$GPSCHAETZVGL") Then
                        ReDim Preserve filarray(anzArray)
                        filarray(anzArray) = i
                        anzArray += 1
                    End If
                    If col.StartsWith("$EPPROKENNWERT_AKTUELLE") Then
                        ReDim Preserve faarray(anzAarray)
                        faarray(anzAarray) = i
                        anzAarray += 1
                    End If
                Next

                ' Column indices are looked up once per call instead of once per row. Only
                ' icolwingmarker is tested for presence later; the others are used directly as
                ' cell coordinates.
                Dim icol As Integer = .ColIndex("MENGEKZ")
                Dim icolmwst As Integer = .ColIndex("MWSTTATSAECHLICH")
                Dim iColdiffbudget As Integer = .ColIndex("DIFFBUDGETSCHAETZ")
                Dim iColmwstneu As Integer = .ColIndex("MWSTBETRAGNEU")
                Dim icolpostyp As Integer = .ColIndex("POSTYP")
                Dim icolep As Integer = .ColIndex("EP")
                Dim icolepfaktor As Integer = .ColIndex("EPFAKTOR")
                Dim icolepfaktorkz As Integer = .ColIndex("EPFAKTORKZ")
                Dim icolepgesamt As Integer = .ColIndex("EPZUSCHLAG")
                Dim icolwingmarker As Integer = .ColIndex("WINGMARKER")

                ' farbwert is reassigned by the Select on Kennung for every row that reaches the
                ' per-column colouring. Hierarchy and heading rows leave the loop before they use
                ' it.
                Dim farbwert As Color = entsperrFarbeFlex
                For iRow As Integer = parVonRow To parBisRow
                    ' Rows that are fixed, or that lie beyond the current row count, are ignored,
                    ' so callers may pass loose bounds.
                    If iRow >= .FixedRows And iRow <= .Rows - 1 Then
                        ' A visible-only pass skips rows that are hidden or collapsed to zero
                        ' height.
                        If parJustVisibleRows Then
                            If .RowHidden(iRow) = False AndAlso .RowHeight(iRow) <> 0 Then
                            Else
                                'Nur hier weitermachen, wenn in der Row nix versteckt ist, und die Hoehe nicht auf 0 gestellt ist 
                                Continue For
                            End If
                        End If
                        'Damit das anzeigen der Kostenplans parralel aktualisiert werden kann, in dieser Schleife eine Pause einlegen -> DoEvents
                        If parInThread Then
                            ' In thread mode a change in the grid's row count since the thread
                            ' started makes this code abort _FormatGridThread and clear the
                            ' reference; the loop itself still goes on.
                            If _RowsOfGridAtStartThread <> C1FlexGridClassicDetail.Rows Then
                                If _FormatGridThread.IsAlive Then _FormatGridThread.Abort()
                                _FormatGridThread = Nothing
                            End If
                            ' Any integer Mod 1 is 0, so DoEvents runs on every row processed in
                            ' thread mode.
                            If iRow Mod 1 = 0 Then System.Windows.Forms.Application.DoEvents()
                        End If

                        ' Any exception inside a row ends the work for that row only; the Catch is
                        ' empty and the loop moves on to the next row.
                        Try

                            ' RowData holds the key into KoBKBNetDetailCol. The record found may
                            ' be Nothing; the italic and grey styling below still runs for such
                            ' rows, but the colouring after that needs a record.
                            Dim ID As String = .RowData(iRow).ToString
                            Dim kobkbd As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(ID)
                            Dim isOhneGP As Boolean = False
                            ' A POSTYP text not present in clsKoPosTypen.Liste leaves isOhneGP
                            ' False, so such rows get the normal, non-italic black styling.
                            Dim postyp As String = .TextMatrix(iRow, icolpostyp)
                            'Bis auf die LV-Positionen die extern eingelesene LV-Positionen haben gilt: pro Position NUR gp-Budget vorhanden -> ein Icon eintragen (Eurozeichen) 
                            If clsKoPosTypen.Liste.ContainsKey(postyp) Then
                                isOhneGP = clsKoPosTypen.Liste(postyp).OhneGP
                            End If

                            ' Both branches set italics and text colour, so a row whose position
                            ' type changed since the last pass loses its previous look.
                            ' DIFFBUDGETSCHAETZ keeps its own text colour in both cases.
                            If isOhneGP Then
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("NR")) = True
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("BEZEICHNUNG")) = True
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("GPSCHAETZ")) = True
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("DIFFBUDGETSCHAETZ")) = True
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("GPBUDGET")) = True

                                For i As Integer = .FixedCols To .Cols - 1
                                    If i <> .ColIndex("DIFFBUDGETSCHAETZ") Then
                                        .Cell(cs.flexcpForeColor, iRow, i) = Color.Gray
                                    End If
                                Next
                            Else
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("NR")) = False
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("BEZEICHNUNG")) = False
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("GPSCHAETZ")) = False
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("DIFFBUDGETSCHAETZ")) = False
                                .Cell(cs.flexcpFontItalic, iRow, .ColIndex("GPBUDGET")) = False

                                For i As Integer = .FixedCols To .Cols - 1
                                    If i <> .ColIndex("DIFFBUDGETSCHAETZ") Then
                                        .Cell(cs.flexcpForeColor, iRow, i) = Color.Black
                                    End If
                                Next
                            End If

                            ' Background colours, pictures and text clearing are applied only to
                            ' rows that have a detail record.
                            If kobkbd Is Nothing = False Then
                                ' A non-empty FarbeRGB is turned into a bitmap by clsColorBitmap
                                ' and placed in column FixedCols - 1, the last fixed column. The
                                ' grid cursor is switched on at the first such row and stays on.
                                If kobkbd.FarbeRGB IsNot Nothing AndAlso kobkbd.FarbeRGB <> "" Then
                                    Dim bm As Bitmap = clsColorBitmap.GetBitmap(kobkbd.FarbeRGB, True)
                                    .SetCellImage(iRow, .FixedCols - 1, bm)
                                    If Not .ShowCursor Then .ShowCursor = True
                                End If
                                ' Hierarchy and heading rows get sperrFarbeFlex across all
                                ' non-fixed columns, a bold BEZEICHNUNG and a picture in NR. They
                                ' then leave the iteration, so none of the per-column colouring
                                ' below applies to them.
                                If kobkbd.DetailIsHIERARCHIE OrElse kobkbd.DetailIsUEBERSCHRIFT Then
                                    For i As Integer = .FixedCols To .Cols - 1
                                        .Cell(cs.flexcpBackColor, iRow, i) = sperrFarbeFlex
                                    Next
                                    ' The picture key depends on the row kind: a hierarchy row
                                    ' shows flex_hierarchie_filled when GPSchaetzErrechnet is True
                                    ' and flex_hierarchie_empty otherwise; a heading row uses the
                                    ' empty key.
                                    Dim imgkey As String = ""
                                    If kobkbd.DetailIsHIERARCHIE Then
                                        If kobkbd.GPSchaetzErrechnet = True Then
                                            imgkey = "flex_hierarchie_filled"
                                        Else
                                            imgkey = "flex_hierarchie_empty"
                                        End If
                                    Else
                                        imgkey = ""
                                    End If
                                    .Cell(cs.flexcpFontBold, iRow, .ColIndex("BEZEICHNUNG"), iRow, .ColIndex("BEZEICHNUNG")) = True
                                    .Cell(cs.flexcpPicture, iRow, .ColIndex("NR"), iRow, .ColIndex("NR")) = imlFlex.Images(imgkey)
                                    ' A heading row shows only its BEZEICHNUNG text. The other
                                    ' cells are set to Nothing in the grid on each pass.
                                    If kobkbd.DetailIsUEBERSCHRIFT Then
                                        For i As Integer = .FixedCols To .Cols - 1
                                            If .ColKey(i) <> "BEZEICHNUNG" Then .TextMatrix(iRow, i) = Nothing
                                        Next
                                    End If
                                    ' A hierarchy row keeps both BEZEICHNUNG and GPSCHAETZ, so its
                                    ' estimated total stays visible next to the name.
                                    If kobkbd.DetailIsHIERARCHIE Then
                                        For i As Integer = .FixedCols To .Cols - 1
                                            If .ColKey(i) <> "BEZEICHNUNG" AndAlso
                                                .ColKey(i) <> "GPSCHAETZ" Then .TextMatrix(iRow, i) = Nothing
                                        Next
                                    End If
                                    ' Skips the rest of the row so the cleared cells are not
                                    ' recoloured with farbwert.
                                    Continue For
                                Else
                                    ' PRONR, LOSNR and BAUNR each get their own colour, and all
                                    ' three set isLOSNR, not only LOSNR. Every other Kennung uses
                                    ' the plain entsperrFarbeFlex.
                                    Dim isLOSNR As Boolean = False
                                    Select Case kobkbd.Kennung
                                        Case "PRONR"
                                            farbwert = entsperrFarbeFlexProj
                                            isLOSNR = True
                                        Case "LOSNR"
                                            farbwert = entsperrFarbeFlexLos
                                            isLOSNR = True
                                        Case "BAUNR"
                                            farbwert = entsperrFarbeFlexBauteil
                                            isLOSNR = True
                                        Case Else
                                            farbwert = entsperrFarbeFlex
                                    End Select

                                    ' For DINNR and FRENR rows each of the four
                                    ' classification-number columns gets sperrFarbeFlex only when
                                    ' the row is DINNR and the project uses that column's system.
                                    ' Example: with NachLBoderDIN "DIN06", a DINNR row gets
                                    ' sperrFarbeFlex in DIN06NR and farbwert in DIN18NR, DINFREINR
                                    ' and LBNR; a FRENR row gets farbwert in all four.
                                    If kobkbd.Kennung = "DINNR" Or kobkbd.Kennung = "FRENR" Then
                                        If hasDIN06 And kobkbd.Kennung = "DINNR" Then
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN06NR")) = sperrFarbeFlex
                                        Else
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN06NR")) = farbwert
                                        End If
                                        If hasDIN18 And kobkbd.Kennung = "DINNR" Then
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN18NR")) = sperrFarbeFlex
                                        Else
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN18NR")) = farbwert
                                        End If
                                        If hasDINKGS18 And kobkbd.Kennung = "DINNR" Then
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DINFREINR")) = sperrFarbeFlex
                                        Else
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("DINFREINR")) = farbwert
                                        End If
                                        If hasLB And kobkbd.Kennung = "DINNR" Then
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("LBNR")) = sperrFarbeFlex
                                        Else
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("LBNR")) = farbwert
                                        End If
                                    Else
                                        ' Rows of any other Kennung get sperrFarbeFlex in all four
                                        ' classification-number columns.
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN06NR")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN18NR")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIN18NR")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DINFREINR")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("LBNR")) = sperrFarbeFlex
                                    End If

                                    ' Only project, lot and component rows (isLOSNR) show NR and
                                    ' BEZEICHNUNG in farbwert; all other rows get sperrFarbeFlex
                                    ' there.
                                    If isLOSNR Then
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("NR")) = farbwert
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("BEZEICHNUNG")) = farbwert
                                    Else
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("NR")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("BEZEICHNUNG")) = sperrFarbeFlex
                                    End If

                                    ' These four columns are sperrFarbeFlex on every record row,
                                    ' while MWST and BEMERKUNG always take the row's farbwert.
                                    .Cell(cs.flexcpBackColor, iRow, icol) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, icolmwst) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, iColdiffbudget) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, iColmwstneu) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("MWST")) = farbwert
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("BEMERKUNG")) = farbwert

                                    ' A PRONR row gets sperrFarbeFlex in POSTYP; every other
                                    ' Kennung gets farbwert there.
                                    If kobkbd.Kennung = "PRONR" Then
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("POSTYP")) = sperrFarbeFlex
                                    Else
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("POSTYP")) = farbwert
                                    End If

                                    ' GPBUDGET gets farbwert only when the project-wide
                                    ' GPBudgetGesperrt is False and the row's GPBudgetErrechnet is
                                    ' False as well; either flag gives sperrFarbeFlex.
                                    If KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt Then
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPBUDGET")) = sperrFarbeFlex
                                    Else
                                        If kobkbd.GPBudgetErrechnet Then
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPBUDGET")) = sperrFarbeFlex
                                        Else
                                            .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPBUDGET")) = farbwert
                                        End If
                                    End If
                                    ' These share and per-reference-area columns get
                                    ' sperrFarbeFlex on every record row, whatever the Kennung.
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGPSCHAETZ")) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EPPROBRI")) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EPPROBGF")) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EPPROWF")) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EPPROHNF")) = sperrFarbeFlex

                                    ' When the estimate is computed, the seven quantity and price
                                    ' columns all get sperrFarbeFlex. DINNR rows show flex_kgsum
                                    ' and FRENR rows show flex_kgsumfre unless FRENRTyp is
                                    ' "POSITION". Other Kennungs keep whatever picture NR already
                                    ' had.
                                    If kobkbd.GPSchaetzErrechnet Then
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSION")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSIONONLY")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("KENNWERTONLY")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPSCHAETZ")) = sperrFarbeFlex
                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = sperrFarbeFlex
                                        If kobkbd.Kennung = "DINNR" Then
                                            Dim imgkey As String = "flex_kgsum"
                                            .Cell(cs.flexcpPicture, iRow, .ColIndex("NR"), iRow, .ColIndex("NR")) = imlFlex.Images(imgkey)
                                        ElseIf kobkbd.Kennung = "FRENR" And (Not kobkbd.FRENRTyp = "POSITION") Then
                                            Dim imgkey As String = "flex_kgsumfre"
                                            .Cell(cs.flexcpPicture, iRow, .ColIndex("NR"), iRow, .ColIndex("NR")) = imlFlex.Images(imgkey)
                                        End If
                                    Else
                                        ' For ELENR rows without a computed estimate, colours are
                                        ' set only when TextQuelle, compared in upper case, is
                                        ' DBD-KOSELE or DBD-BIMELE. Any other or missing
                                        ' TextQuelle leaves these seven cells untouched by this
                                        ' call.
                                        If kobkbd.Kennung = "ELENR" Then
                                            If kobkbd.TextQuelle IsNot Nothing Then
                                                If kobkbd.TextQuelle.ToUpper = "DBD-KOSELE" OrElse kobkbd.TextQuelle.ToUpper = "DBD-BIMELE" Then
                                                    'hier wird die Farbe immer von Kosen Elementen übernommen
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSION")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSIONONLY")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("KENNWERTONLY")) = sperrFarbeFlex
                                                    ' The two sources differ only in MENGE: DBD-KOSELE
                                                    ' gives sperrFarbeFlex and DBD-BIMELE gives
                                                    ' farbwert.
                                                    If kobkbd.TextQuelle.ToUpper = "DBD-KOSELE" Then
                                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = sperrFarbeFlex
                                                    Else
                                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = farbwert
                                                    End If
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPSCHAETZ")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = sperrFarbeFlex
                                                End If
                                            End If
                                        Else
                                            'Dimensionen prüfen
                                            Dim [dim] As String = .TextMatrix(iRow, .ColIndex("DIMENSION"))
                                            ' WhatIsDimension turns the DIMENSION text into a type
                                            ' number. Only -1, 0, 1, 2 and 3 are handled, and any
                                            ' other result leaves these seven cells as they were.
                                            Dim dimTyp As Integer = KoProjektAktuell.KoBKBNetAktuell.WhatIsDimension([dim])
                                            Select Case dimTyp
                                                ' Types -1, 0 and 3 colour all six quantity and
                                                ' price columns with farbwert. PRZVONGP gets
                                                ' farbwert for -1 and 3 but sperrFarbeFlex for 0.
                                                Case -1, 0, 3
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSION")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSIONONLY")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("KENNWERTONLY")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPSCHAETZ")) = farbwert
                                                    If dimTyp = -1 Or dimTyp = 3 Then
                                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = farbwert
                                                    Else
                                                        .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = sperrFarbeFlex
                                                    End If
                                                ' Type 1 gives farbwert to DIMENSION, KENNWERTONLY
                                                ' and EP; DIMENSIONONLY, MENGE, GPSCHAETZ and
                                                ' PRZVONGP get sperrFarbeFlex.
                                                Case 1
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSION")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSIONONLY")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("KENNWERTONLY")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPSCHAETZ")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = sperrFarbeFlex
                                                ' Type 2 is the reverse in price terms: EP and
                                                ' GPSCHAETZ get sperrFarbeFlex, and the dimension,
                                                ' quantity and PRZVONGP columns get farbwert.
                                                Case 2
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSION")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("DIMENSIONONLY")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("KENNWERTONLY")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("MENGE")) = farbwert
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("GPSCHAETZ")) = sperrFarbeFlex
                                                    .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = farbwert
                                            End Select

                                            ' A DINNR row shows flex_dinnr, or flex_lb when the
                                            ' project's NachLBoderDIN starts with "LB".
                                            If kobkbd.Kennung = "DINNR" Then
                                                Dim imgkey As String = "flex_dinnr"
                                                If hasLB Then imgkey = "flex_lb"
                                                .Cell(cs.flexcpPicture, iRow, .ColIndex("NR"), iRow, .ColIndex("NR")) = imlFlex.Images(imgkey)
                                            End If
                                            If kobkbd.Kennung = "ELENR" Then
                                                .Cell(cs.flexcpBackColor, iRow, .ColIndex("EP")) = sperrFarbeFlex
                                                .Cell(cs.flexcpBackColor, iRow, .ColIndex("PRZVONGP")) = sperrFarbeFlex
                                            End If
                                        End If
                                    End If

                                    ' The three EP-factor columns start as sperrFarbeFlex. A
                                    ' position row then gives EPFAKTOR the colour EP received
                                    ' above, so this copy must stay after all EP colouring. A root
                                    ' element row gives EPFAKTOR farbwert instead, and if a row is
                                    ' both, this later step wins.
                                    .Cell(cs.flexcpBackColor, iRow, icolepfaktor) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, icolepfaktorkz) = sperrFarbeFlex
                                    .Cell(cs.flexcpBackColor, iRow, icolepgesamt) = sperrFarbeFlex
                                    If kobkbd.DetailIsPOSITION Then
                                        Dim col As Color = .Cell(cs.flexcpBackColor, iRow, icolep)
                                        .Cell(cs.flexcpBackColor, iRow, icolepfaktor) = col
                                    End If
                                    If kobkbd.DetailIsROOTELEMENT Then
                                        Dim col As Color = farbwert
                                        .Cell(cs.flexcpBackColor, iRow, icolepfaktor) = col
                                    End If

                                    ' A missing EP or EPZUSCHLAG text counts as "", so missing and
                                    ' empty compare equal. For example, EP "12,50" and EPZUSCHLAG
                                    ' "13,75" differ, so EPZUSCHLAG turns bold; equal texts switch
                                    ' bold off again.
                                    Dim eptext As String = .TextMatrix(iRow, icolep)
                                    If eptext Is Nothing Then eptext = ""

                                    Dim epzt As String = .TextMatrix(iRow, icolepgesamt)
                                    If epzt Is Nothing Then epzt = ""

                                    If eptext <> epzt Then
                                        .Cell(cs.flexcpFontBold, iRow, icolepgesamt) = True
                                    Else
                                        .Cell(cs.flexcpFontBold, iRow, icolepgesamt) = False
                                    End If

                                    ' bol starts True for each row, so the comparison columns
                                    ' alternate the same way in every row. For example, filarray
                                    ' {12, 15, 18} gives vglSpaltenFarbeFlex, then
                                    ' vglSpaltenFarbeFlexAlternate, then vglSpaltenFarbeFlex.
                                    Dim bol As Boolean = True
                                    If filarray IsNot Nothing Then
                                        For Each i As Integer In filarray
                                            If bol Then
                                                .Cell(cs.flexcpBackColor, iRow, i) = vglSpaltenFarbeFlex
                                            Else
                                                .Cell(cs.flexcpBackColor, iRow, i) = vglSpaltenFarbeFlexAlternate
                                            End If
                                            bol = Not bol
                                        Next
                                    End If

                                    ' Every current-value comparison column gets the one colour
                                    ' vglSpaltenFarbeFlexAKTUELLE, with no alternation.
                                    If faarray IsNot Nothing Then
                                        For Each i As Integer In faarray
                                            .Cell(cs.flexcpBackColor, iRow, i) = vglSpaltenFarbeFlexAKTUELLE
                                        Next
                                    End If

                                    ' The > 0 test skips the marker styling when ColIndex did not
                                    ' find WINGMARKER and also when it sits in column 0. Otherwise
                                    ' the cell gets sperrFarbeFlex, the bold fontWINGDINGS and
                                    ' colorUeberschriftenLabelGridsBackColor as its text colour.
                                    If icolwingmarker > 0 Then
                                        .Cell(cs.flexcpBackColor, iRow, icolwingmarker) = sperrFarbeFlex
                                        Dim ft As Font = fontWINGDINGS
                                        .Cell(cs.flexcpFont, iRow, icolwingmarker, iRow, icolwingmarker) = ft
                                        .Cell(cs.flexcpFontBold, iRow, icolwingmarker, iRow, icolwingmarker) = True
                                        .Cell(cs.flexcpForeColor, iRow, icolwingmarker, iRow, icolwingmarker) = colorUeberschriftenLabelGridsBackColor
                                    End If


                                End If
                            End If

                        Catch ex As Exception

                        End Try

                    End If
                Next iRow
            End With
        End With
    End Sub

#End Region

End Class
