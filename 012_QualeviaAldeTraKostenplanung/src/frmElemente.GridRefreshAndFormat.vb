' Keeps the grid C1FlexRootElementDetail in step with the detail objects of the current estimate
' and styles its rows. refresh_flex runs on the UI thread and gathers the root element and its
' "ELENR" descendants from the detail tree. For each detail whose WertChanged flag is set, it
' rewrites that row's text cells. It then passes a row list to format_flex, which expands an empty
' list to every non-fixed row, shows a progress form for long lists and calls format_flex_row for
' each row. format_flex_row finds the detail through the row's RowData and sets icons, cell
' colours, fonts and placeholder texts from the element type, the embedding flag and the OhneGP
' setting of the position type. refresh_flex and format_flex both set mvarIsFilling while they
' work and clear it at the end.
Imports BPCoreLib
Imports Qualevia.Allgemein.BPSearchDialogNET
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Math
Imports GaebToolBoxAllgemein
Imports GaebToolBoxV330
Imports BP.BPKoGrpCrea
Imports System.Drawing

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created once and shared by every instance of the form, so format_flex_row assigns the same
    ''' Font object to each marker cell instead of creating one per cell.
    ''' </summary>
    Private Shared ReadOnly mvarWingFont As Font = New Font("WingDings", 11)

    ''' <summary>
    ''' Writes changed detail values into the grid and then reformats the rows. When
    ''' schaetzungAktuell is Nothing, only the mvarIsFilling flag is set and cleared.
    ''' </summary>
    Private Sub refresh_flex()
        '09.11.2021 Graph
        '18.11.2021
        '25.02.2022 Measure für RawData
        '13.06.2024 Timer

        If Me.InvokeRequired Then
            ' The grid may only be touched on the thread that owns the form. A call from another
            ' thread therefore re-enters this method through Invoke and waits until it has
            ' finished there.
            Me.Invoke(New refresh_flexDelegate(AddressOf refresh_flex))
        Else
            '------------------------------------------------------------------
            mvarIsFilling = True
            '------------------------------------------------------------------
            If Not schaetzungAktuell Is Nothing Then
                '------------------------------------------------------------------
                '06.12.2024
                '20.01.2021 RowData (Kennung, ID, Nr, (SchaetzID))
                '24.05.2023
                C1FlexRootElementDetail.Redraw = RedrawSettings.flexRDNone
                '--------------
                Dim curNode As TreeNode = Nothing
                Dim htDetailsRek As Hashtable
                '--------------
                Try
                    ' Find returns an empty array when no node is named "D" plus the root ID.
                    ' Indexing (0) then throws, and the Catch path takes over.
                    curNode = schaetzungAktuell.TvDetailTree.Nodes.Find("D" & mvarElementRoot.ID, True)(0)
                Catch ex As Exception
                    ' The message is shown only when bIstEntwicklungNET returns True; otherwise
                    ' the failure is silent. Redraw and mvarIsFilling are restored before Exit
                    ' Sub, so the grid does not stay without redraw and the flag does not stay
                    ' set.
                    If bIstEntwicklungNET() Then MsgBox(Trt("Detail nicht im Baum"), MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "frmElemente -> refresh_flex")
                    C1FlexRootElementDetail.Redraw = RedrawSettings.flexRDDirect
                    mvarIsFilling = False
                    Exit Sub
                End Try
                '----
                htDetailsRek = New Hashtable

                ' Fills htDetailsRek with the descendants of curNode whose Kennung is "ELENR". The
                ' root element is added afterwards under its own node name, so it is refreshed
                ' like any child.
                schaetzungAktuell.getAllChildsBKBNetDetailRekursivOfKennung("ELENR", curNode, htDetailsRek)
                '----
                htDetailsRek.Add(curNode.Name, mvarElementRoot)
                '----
                Dim parRowsSepByKomma As String
                ' "NIXDA" marks that no row has been collected yet. The first matching row
                ' replaces it with an empty string before appending.
                parRowsSepByKomma = "NIXDA"
                Dim myRowNr As Integer
                ' Hashtable enumeration order is not defined, so entries are visited in no fixed
                ' order. Each entry writes only its own row, so the grid content does not depend
                ' on that order.
                For Each item As DictionaryEntry In htDetailsRek
                    Dim curDet As cKoBKBNetDetail

                    curDet = item.Value
                    '--------------------------------------------------------

                    If curDet.WertChanged Then
                        ' The flag is cleared before the row lookup. A detail whose key is not
                        ' found in the grid therefore also loses its pending change and is not
                        ' picked up by the next refresh.
                        curDet.WertChanged = False
                        With C1FlexRootElementDetail
                            ' Only rows at index 1 or higher are written. A negative result means
                            ' the key is not in the grid, and row 0 is never treated as a data
                            ' row.
                            myRowNr = .FindRow(item.Key)
                            If myRowNr >= 1 Then
                                ' Each hit appends the row number and a comma, so rows 3 and 7
                                ' give "3,7,".
                                If parRowsSepByKomma.StartsWith("NIXDA") Then parRowsSepByKomma = ""
                                parRowsSepByKomma = parRowsSepByKomma & myRowNr & ","
                                '----
                                .TextMatrix(myRowNr, .ColIndex("NR")) = curDet.Nr
                                .TextMatrix(myRowNr, .ColIndex("BEZEICHNUNG")) = curDet.Bezeichnung
                                .TextMatrix(myRowNr, .ColIndex("DIMENSION")) = curDet.Dimension
                                .TextMatrix(myRowNr, .ColIndex("POSTYP")) = curDet.PosTyp

                                ' Three fixed decimals with digit grouping, e.g. 1234.5 becomes
                                ' "1,234.500" with en-US separators; the separator characters
                                ' follow the current culture.
                                .TextMatrix(myRowNr, .ColIndex("ELEFAKTOR")) = curDet.ELEFaktor.ToString("#,###,###,##0.000")
                                .TextMatrix(myRowNr, .ColIndex("ELEFAKTORKZ")) = curDet.ELEFaktorKZ.ToString()
                                ' ELEPREIS uses the shared format MYNumberFormatEP4Detail, while
                                ' EP below is fixed to two decimals, e.g. 12.5 shows as "12.50".
                                .TextMatrix(myRowNr, .ColIndex("ELEPREIS")) = curDet.ELEPreis.ToString(MYNumberFormatEP4Detail)
                                .TextMatrix(myRowNr, .ColIndex("EP")) = curDet.EP.ToString("#,###,###,##0.00")
                                '------------------------------------------------------------------------------------
                                .TextMatrix(myRowNr, .ColIndex("DIN06NR")) = curDet.DIN06Nr
                                .TextMatrix(myRowNr, .ColIndex("DIN18NR")) = curDet.DIN18Nr
                                .TextMatrix(myRowNr, .ColIndex("DINFREINR")) = curDet.DINFreiNr
                                .TextMatrix(myRowNr, .ColIndex("LBNR")) = curDet.LBNr
                                '---------------------------------------------
                                '10.03.2023

                                .TextMatrix(myRowNr, .ColIndex("WINGMARKER")) = ""

                                ' The marker was just cleared, so "L" appears only while the
                                ' current text sources still report an incomplete STLB-Bau
                                ' position.
                                If Not curDet.TextQuelle Is Nothing Then
                                    ' Both sides are upper-cased, so the comparison ignores case.
                                    ' Only these three source names lead to a look into the
                                    ' text-source collection.
                                    If curDet.TextQuelle.ToUpper = "DBD-KOSELE".ToUpper OrElse
                                            curDet.TextQuelle.ToUpper = "DBD-BIMELE".ToUpper OrElse
                                            curDet.TextQuelle.ToUpper = "STLB-BAU".ToUpper Then
                                        '-----------------------------------------------------------------------
                                        Dim TextQs As Collection = curDet.GetCollectionOfTextQuellen

                                        Dim TextQ As Object = Nothing
                                        Dim myTextQSTLBBau As cTextQuelleSTLBBau = Nothing

                                        For Each TextQ In TextQs
                                            ' This compares exact types, so a subclass of
                                            ' cTextQuelleSTLBBau would not match. The first match
                                            ' ends the search, and later STLB-Bau entries are
                                            ' ignored.
                                            If TextQ.GetType.Equals(GetType(cTextQuelleSTLBBau)) Then
                                                myTextQSTLBBau = TextQ
                                                Exit For
                                            End If
                                        Next

                                        If Not myTextQSTLBBau Is Nothing Then
                                            ' STLBPosIsComplete is compared as text. Only "false"
                                            ' in any casing sets the marker; any other value,
                                            ' including an empty string, leaves the cell blank.
                                            If myTextQSTLBBau.STLBPosIsComplete.ToUpper = "FALSE" Then
                                                .TextMatrix(myRowNr, .ColIndex("WINGMARKER")) = "L"
                                            End If
                                        End If
                                    End If
                                End If

                                '-------------------------------------------
                            End If

                        End With
                    End If

                Next
                '-------
                parRowsSepByKomma = ""
                ' parRowsSepByKomma was emptied just before this call. format_flex therefore
                ' expands it to every non-fixed row, and the whole grid is reformatted, not only
                ' the rows collected above.
                format_flex(parRowsSepByKomma)

                '------------------------------------------------------------------
                '06.12.2024
                C1FlexRootElementDetail.Redraw = RedrawSettings.flexRDDirect
                '------------------------------------------------------------------
            End If
            '------------------------------------------------------------------
            mvarIsFilling = False
        End If
    End Sub

    ''' <summary>
    ''' Styles one grid row from the detail it shows. parRow must be a data row whose RowData holds
    ''' a key present in schaetzungAktuell.KoBKBNetDetailCol. The marker column is styled for every
    ''' row, while type-specific styling applies only to "ELENR" details.
    ''' </summary>
    Private Sub format_flex_row(parRow As Integer)
        '09.11.2021 Graph
        '17.01.2021 RowData && addNewRowsDETAIL unterschiedlich
        '30.06.2023 BEZEICHNUNG nicht aendern möglich
        '27.02.2023 Eingebundene ELE (qxRot)
        '17.05.2023 NR bei FEINELEMENT editierbar
        '21.08.2023 OhneGP

        With C1FlexRootElementDetail
            Dim curID As String
            ' RowData carries the detail key. ToString fails when RowData is Nothing, so rows
            ' without RowData must not be passed in.
            curID = .RowData(parRow).ToString
            Dim curDet As cKoBKBNetDetail

            ' The detail is taken from the estimate's collection by that key, not from the grid
            ' text, so its current field values drive the styling.
            curDet = schaetzungAktuell.KoBKBNetDetailCol(curID)

            Dim isEleEingebunden As Boolean
            isEleEingebunden = curDet.ELEEingebunden
            '21.08.2023
            Dim rowColor As Color
            Dim sperrFarbe As Color

            ' Even rows get the alternate colour and odd rows the normal one, e.g. row 2 uses
            ' entsperrFarbeFlexAlternate and row 3 uses entsperrFarbeFlex, which gives stripes.
            ' Cells below are painted either in this row colour or in sperrFarbe.
            rowColor = IIf(parRow Mod 2 = 0, entsperrFarbeFlexAlternate, entsperrFarbeFlex)
            sperrFarbe = sperrFarbeFlex

            Dim WingMarkerIndex As Integer
            WingMarkerIndex = .ColIndex("WINGMARKER")

            ' ColIndex returns -1 for a missing column, so grids without WINGMARKER skip this
            ' block. The check also skips a marker column at index 0.
            If WingMarkerIndex > 0 Then
                .Cell(CellPropertySettings.flexcpBackColor, parRow, WingMarkerIndex) = sperrFarbeFlex
                ' The shared Wingdings font makes the marker letter written by refresh_flex draw
                ' as a symbol. Each pass of the loop assigns the same three properties to this
                ' row's marker cell, once per data row.
                Dim WingFont As Font = mvarWingFont
                For spZeile = .FixedRows To .Rows - 1
                    .Cell(CellPropertySettings.flexcpFont, parRow, WingMarkerIndex, parRow, WingMarkerIndex) = WingFont
                    .Cell(CellPropertySettings.flexcpFontBold, parRow, WingMarkerIndex, parRow, WingMarkerIndex) = True
                    Dim FarbeSTLBGelb As System.Drawing.Color = Color.FromArgb(63, 129, 89)
                    .Cell(CellPropertySettings.flexcpForeColor, parRow, WingMarkerIndex, parRow, WingMarkerIndex) = FarbeSTLBGelb
                Next
            End If


            ' Rows with any other Kennung keep their text and colours; everything below applies to
            ' ELENR details only.
            If curDet.Kennung = "ELENR" Then
                ' All twelve data columns first get the striped row colour. The type rules below
                ' then overwrite some of them with sperrFarbe.
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = rowColor

                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("POSTYP")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIMENSION")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTOR")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = rowColor

                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN06NR")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN18NR")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DINFREINR")) = rowColor
                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("LBNR")) = rowColor

                .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = rowColor

                Dim curElenrTyp As String
                Dim curPosTyp As String

                curElenrTyp = curDet.ELENRTyp.ToUpper

                ' The type is compared upper-cased, so casing in ELENRTyp does not matter. A type
                ' outside the five cases gets no icon and keeps the row colour set above.
                Select Case curElenrTyp
                    ' Headings blank number, unit, position type, factor, prices and
                    ' classification numbers, and show the heading text in bold. ELEFAKTORKZ keeps
                    ' its text.
                    Case "UEBERSCHRIFT"
                        .TextMatrix(parRow, .ColIndex("NR")) = ""
                        .TextMatrix(parRow, .ColIndex("DIMENSION")) = ""
                        .TextMatrix(parRow, .ColIndex("POSTYP")) = ""
                        .TextMatrix(parRow, .ColIndex("ELEFAKTOR")) = ""
                        .TextMatrix(parRow, .ColIndex("ELEPREIS")) = ""
                        .TextMatrix(parRow, .ColIndex("EP")) = ""
                        .TextMatrix(parRow, .ColIndex("DIN06NR")) = ""
                        .TextMatrix(parRow, .ColIndex("DIN18NR")) = ""
                        .TextMatrix(parRow, .ColIndex("DINFREINR")) = ""
                        .TextMatrix(parRow, .ColIndex("LBNR")) = ""

                        .Cell(CellPropertySettings.flexcpFontBold, parRow, .ColIndex("BEZEICHNUNG")) = True

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("POSTYP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIMENSION")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTOR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN06NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN18NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DINFREINR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("LBNR")) = sperrFarbe

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe
                        ' BEZEICHNUNG keeps the row colour when editableNrUndBezeichnung is True;
                        ' otherwise it gets sperrFarbe like the other cells.
                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                    ' Positions show the position icon in NR. Unlike the element types below,
                    ' ELEPREIS keeps the row colour here.
                    Case "POSITION"
                        Dim newBitMap As Bitmap

                        newBitMap = My.Resources.flex_elenrpos
                        ' Tag stores the resource name together with the picture placed in the
                        ' cell.
                        newBitMap.Tag = "flex_elenrpos"

                        .Cell(CellPropertySettings.flexcpPicture, parRow, .ColIndex("NR"), parRow, .ColIndex("NR")) = newBitMap
                        curPosTyp = curDet.PosTyp
                        ' An empty position type is displayed as "NNN", while curDet.PosTyp itself
                        ' is not changed. This displayed text is also what the OhneGP lookup at
                        ' the end reads.
                        If Not curPosTyp = "" Then
                            ' nix
                        Else
                            .TextMatrix(parRow, .ColIndex("POSTYP")) = "NNN"
                        End If

                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                    ' The four element types share one pattern: a red icon when ELEEingebunden is
                    ' set and a blue one otherwise, the "NNN" fallback for an empty position type,
                    ' and sperrFarbe on ELEFAKTORKZ, ELEPREIS, EP and the marker column.
                    Case "FEINELEMENT"
                        Dim newBitMap As Bitmap

                        newBitMap = Nothing

                        If isEleEingebunden Then
                            newBitMap = My.Resources.flex_elenrfein_rot
                            newBitMap.Tag = "flex_elenrfein_rot"
                        Else
                            newBitMap = My.Resources.flex_elenrfein_blau
                            newBitMap.Tag = "flex_elenrfein_blau"
                        End If

                        .Cell(CellPropertySettings.flexcpPicture, parRow, .ColIndex("NR"), parRow, .ColIndex("NR")) = newBitMap
                        curPosTyp = curDet.PosTyp
                        If Not curPosTyp = "" Then
                            ' nix
                        Else
                            .TextMatrix(parRow, .ColIndex("POSTYP")) = "NNN"
                        End If

                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                    ' Same pattern as FEINELEMENT, with the GROBELEMENT icons.
                    Case "GROBELEMENT"
                        Dim newBitMap As Bitmap
                        newBitMap = Nothing

                        If isEleEingebunden Then
                            newBitMap = My.Resources.flex_elenrgrob_rot
                            newBitMap.Tag = "flex_elenrgrob_rot"
                        Else
                            newBitMap = My.Resources.flex_elenrgrob_blau
                            newBitMap.Tag = "flex_elenrgrob_blau"
                        End If

                        .Cell(CellPropertySettings.flexcpPicture, parRow, .ColIndex("NR"), parRow, .ColIndex("NR")) = newBitMap
                        curPosTyp = curDet.PosTyp
                        If Not curPosTyp = "" Then
                            ' nix
                        Else
                            .TextMatrix(parRow, .ColIndex("POSTYP")) = "NNN"
                        End If

                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                    ' Same pattern as FEINELEMENT, with the MAKROELEMENT icons.
                    Case "MAKROELEMENT"
                        Dim newBitMap As Bitmap
                        newBitMap = Nothing

                        If isEleEingebunden Then
                            newBitMap = My.Resources.flex_elenrmak_rot
                            newBitMap.Tag = "flex_elenrmak_rot"
                        Else
                            newBitMap = My.Resources.flex_elenrmak_blau
                            newBitMap.Tag = "flex_elenrmak_blau"
                        End If

                        .Cell(CellPropertySettings.flexcpPicture, parRow, .ColIndex("NR"), parRow, .ColIndex("NR")) = newBitMap
                        curPosTyp = curDet.PosTyp
                        If Not curPosTyp = "" Then
                            ' nix
                        Else
                            .TextMatrix(parRow, .ColIndex("POSTYP")) = "NNN"
                        End If

                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                    ' Same pattern as FEINELEMENT, with the GEBAEUDEELEMENT icons.
                    Case "GEBAEUDEELEMENT"
                        Dim newBitMap As Bitmap
                        newBitMap = Nothing

                        If isEleEingebunden Then
                            newBitMap = My.Resources.flex_elenrgeb_rot
                            newBitMap.Tag = "flex_elenrgeb_rot"
                        Else
                            newBitMap = My.Resources.flex_elenrgeb_blau
                            newBitMap.Tag = "flex_elenrgeb_blau"
                        End If

                        .Cell(CellPropertySettings.flexcpPicture, parRow, .ColIndex("NR"), parRow, .ColIndex("NR")) = newBitMap
                        curPosTyp = curDet.PosTyp
                        If Not curPosTyp = "" Then
                            'nix
                        Else
                            .TextMatrix(parRow, .ColIndex("POSTYP")) = "NNN"
                        End If


                        If editableNrUndBezeichnung Then
                            ' nix
                        Else
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                            .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        End If

                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                End Select

                ' For an embedded element, every column is painted in sperrFarbe whatever the
                ' type, overriding the colours set above.
                If curDet.ELEEingebunden Then

                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("POSTYP")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIMENSION")) = sperrFarbe

                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTOR")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEFAKTORKZ")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("ELEPREIS")) = sperrFarbe

                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN06NR")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN18NR")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DINFREINR")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("LBNR")) = sperrFarbe

                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("EP")) = sperrFarbe
                    .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("WINGMARKER")) = sperrFarbe

                    ' The editable flag then decides NR, BEZEICHNUNG and the four
                    ' classification-number columns again. They stay in sperrFarbe when it is
                    ' False and go back to the row colour when it is True. The writes in the False
                    ' branch repeat the colour already set.
                    If Not editableNrUndBezeichnung Then
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN06NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN18NR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DINFREINR")) = sperrFarbe
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("LBNR")) = sperrFarbe
                    Else
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("NR")) = rowColor
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("BEZEICHNUNG")) = rowColor
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN06NR")) = rowColor
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DIN18NR")) = rowColor
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("DINFREINR")) = rowColor
                        .Cell(CellPropertySettings.flexcpBackColor, parRow, .ColIndex("LBNR")) = rowColor
                    End If

                End If
                '------------------------------------------------------------------
                '21.08.2023 Teil3 OhneGP
                Dim isOhneGP As Boolean = False
                Dim curCF As String

                ' The position type is read back from the grid text, so the "NNN" fallback, or the
                ' empty text of a heading, is what gets looked up. A key missing from
                ' clsKoPosTypen.Liste leaves isOhneGP False.
                curCF = .TextMatrix(parRow, .ColIndex("POSTYP"))
                If clsKoPosTypen.Liste.ContainsKey(curCF) Then isOhneGP = clsKoPosTypen.Liste.Item(curCF).OhneGP

                ' With OhneGP, NR, BEZEICHNUNG and EP turn italic and every non-fixed column is
                ' drawn gray. The Else branch resets both, so a row that is reformatted after
                ' losing OhneGP drops the earlier styling.
                If isOhneGP Then
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("NR")) = True
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("BEZEICHNUNG")) = True
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("EP")) = True


                    For spSpalte = .FixedCols To .Cols - 1
                        .Cell(CellPropertySettings.flexcpForeColor, parRow, spSpalte) = System.Drawing.Color.Gray
                    Next
                Else
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("NR")) = False
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("BEZEICHNUNG")) = False
                    .Cell(CellPropertySettings.flexcpFontItalic, parRow, .ColIndex("EP")) = False

                    For spSpalte = .FixedCols To .Cols - 1
                        .Cell(CellPropertySettings.flexcpForeColor, parRow, spSpalte) = System.Drawing.Color.Black
                    Next
                End If
                '------------------------------------------------------------------

            End If
        End With
    End Sub

    ''' <summary>
    ''' Formats the rows named in a comma-separated list of row numbers, or all data rows when the
    ''' list is empty or "NIXDA". Entries that are not integers are skipped.
    ''' </summary>
    Private Sub format_flex(parRowsSepByKomma As String)

        '09.11.2021 Graph
        '10.12.2021 von BK2

        mvarIsFilling = True

        ' Matches the marker that refresh_flex uses for an empty list. Only the exact string
        ' "NIXDA" is recognised here.
        If parRowsSepByKomma = "NIXDA" Then
            parRowsSepByKomma = ""
        End If
        '------------------------------------------------------------------
        '25.02.2022 RawData
        If parRowsSepByKomma.Trim = "" Then
            ' Builds the list of every row from FixedRows to Rows - 1. For example, FixedRows 1
            ' and Rows 4 give "1,2,3" once the trailing comma is cut off.
            For zeile = C1FlexRootElementDetail.FixedRows To C1FlexRootElementDetail.Rows - 1
                parRowsSepByKomma = parRowsSepByKomma & zeile & ","
            Next
            If parRowsSepByKomma.EndsWith(",") Then
                parRowsSepByKomma = parRowsSepByKomma.Substring(0, parRowsSepByKomma.Length - 1)
            End If
        End If
        '------------------------------------------------------------------

        '23.11.2021 Fortschritt bei mehr als 100 Zeilen
        '13.06.2024 Timer
        Dim strarRows() = parRowsSepByKomma.Split(",")

        Dim MaxValue As Integer
        ' This counts entries, not valid rows. An empty list still splits into one empty entry, so
        ' MaxValue is 1 and no row is formatted.
        MaxValue = strarRows.Length

        ' Above 100 entries a top-most progress form is shown, reusing locFrmProgress if one
        ' already exists. Its bar runs from 0 to the entry count.
        If MaxValue > 100 Then
            If locFrmProgress Is Nothing Then locFrmProgress = New frmProgress
            locFrmProgress.TopMost = True
            locFrmProgress.PB1.Maximum = MaxValue
            locFrmProgress.PB1.Value = 0
            If Not locFrmProgress.Visible Then
                locFrmProgress.Show()
            End If
        End If
        '------------------------------------
        Dim myRow As Integer = 0
        For Each strRow In strarRows
            ' TryParse skips empty or non-numeric entries, such as the empty piece after a
            ' trailing comma.
            If Integer.TryParse(strRow, myRow) Then
                format_flex_row(myRow)
                ' The bar advances whenever locFrmProgress exists. DoEvents lets the form repaint
                ' during the loop, and it also lets other queued UI events run while mvarIsFilling
                ' is True.
                If Not locFrmProgress Is Nothing Then
                    locFrmProgress.PB1.Value += 1
                    Application.DoEvents()
                End If
            End If
        Next
        ' The bar is filled to its maximum before the form closes. The field is then set to
        ' Nothing, so the next long list creates a fresh form.
        If Not locFrmProgress Is Nothing Then
            locFrmProgress.PB1.Value = locFrmProgress.PB1.Maximum
            Application.DoEvents()
            locFrmProgress.Close()
            locFrmProgress = Nothing
        End If

        ' This clears the flag even when refresh_flex is the caller; refresh_flex clears it again
        ' after restoring redraw.
        mvarIsFilling = False
    End Sub

    '**************************************************************************
    '06.12.2024
    '----
End Class
