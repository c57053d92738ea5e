' Fills the form's detail grid from a TreeView of cost detail objects, and builds a temporary grid
' for a quick print of cost totals. fillFlexNeu runs on the UI thread, detaches the grid's event
' handlers, hides the Vergleichsprojekte columns and remembers which rows are expanded. It then
' calls fillFlexNeuRek, which rebuilds the rows below one tree node's grid row and recurses into
' the children. Afterwards it restores colors, outline state, handlers, the selected row and the
' Vergleichsprojekte columns. doSchnelldruckInvestitionsgenehmigung fills a throwaway grid from
' the sum tree of Aktualisiere_SummenNachDIN, prunes and formats it, assembles header text and
' hands everything to C1FlexSchnelldruck.
Imports BPNetKPL.IO
Imports bpDBDElemente
Imports bpEleKatBase

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Member"

#End Region
#Region "Dokument-Aktivitäten"

    ''' <summary>
    ''' Rebuilds the grid rows below the row of parTreeNodeParent and restores the view.
    ''' parPositionKoBKBNetDetail picks the row selected at the end. When
    ''' parDoNotMerkAufgeklappteRows is True, the expanded rows are not remembered, so the rebuilt
    ''' outline only shows level 1.
    ''' </summary>
    Private Sub fillFlexNeu(ByVal parTreeNodeParent As TreeNode, ByVal parPositionKoBKBNetDetail As cKoBKBNetDetail, ByVal parDoNotMerkAufgeklappteRows As Boolean)

        ' The flag is set before the thread check, so on the BeginInvoke path it stays True until
        ' the queued call reaches its end and clears it.
        Me.bDoNootTrigger_C1FlexGridClassicDetail_SelChange = True

        ' SelChange stays detached until the very end, so the removing, adding and selecting of
        ' rows below never reaches C1FlexGridClassicDetail_SelChange.
        RemoveHandler Me.C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange

        If Me.InvokeRequired Then
            ' Off the UI thread, the same call with the same arguments is queued on the form's
            ' thread and this call returns at once; all grid work happens in the Else branch.
            Me.BeginInvoke(New DelegatefillFlexNeu(AddressOf fillFlexNeu), parTreeNodeParent, parPositionKoBKBNetDetail, parDoNotMerkAufgeklappteRows)
        Else


            ' These handlers are reattached before the selected row is set below, so only that
            ' final Row assignment raises them, not the row inserts and deletes.
            RemoveHandler Me.C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange
            RemoveHandler Me.C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange

            Dim VGLSChaetzSpalten As String = ""
            ' The re-show at the end reads its column list from KoBKBNetAktuell.VGLSchaetzSpalten,
            ' not from this local string.
            vergleichsProjekteAusblenden(VGLSChaetzSpalten)

            Dim myColRowAufgeklappt As New Collection
            If Not parDoNotMerkAufgeklappteRows Then
                ' Expanded rows are recorded by RowData, which fillFlexNeuRek sets to the tree
                ' node name, so they can be found again after the rows are recreated at new
                ' indices. With parDoNotMerkAufgeklappteRows True, the empty collection is
                ' restored instead.
                myColRowAufgeklappt = getAufgeklappteZeilenRowData(Me.C1FlexGridClassicDetail)
            End If

            ' Painting stays off during the bulk row changes and is switched back on in the flat
            ' case below or just before the selection is set.
            Me.C1FlexGridClassicDetail.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
            Me.fillFlexNeuRek(parTreeNodeParent)
            Me.setFlexSperrFarbe()
            ' Colors rows 1 to the last row, so the fixed header row 0 is left out.
            Me.setCellColors(1, Me.C1FlexGridClassicDetail.Rows - 1, False, False)

            'Dann die Outline-Ausmachen
            RemoveHandler Me.C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse

            ' A maximum outline level of 0 or less means the grid has no nested levels; painting
            ' is switched on early and DoEvents processes pending messages.
            If Me.C1FlexGridClassicDetail.Tree.MaximumLevel <= 0 Then
                'Es sind nur die ersten Ebene (z.B. die Positionen) vorhanden.
                Me.C1FlexGridClassicDetail.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
                System.Windows.Forms.Application.DoEvents()
            End If


            ' With nested levels, everything is collapsed, level 1 is opened, and then the rows
            ' remembered before the rebuild are expanded again.
            If Me.C1FlexGridClassicDetail.Tree.MaximumLevel > 0 Then
                collapseAll()

                Me.C1FlexGridClassicDetail.Tree.Show(1)
                setAufgeklappteZeilenRowData(myColRowAufgeklappt, Me.C1FlexGridClassicDetail)
            End If
            AddHandler Me.C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse


            Me.setBOLD_GPBudgetOrGPSchaetz("", False)

            AddHandler Me.C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange
            AddHandler Me.C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange

            Me.C1FlexGridClassicDetail.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect

            ' Rows > 1 means there is at least one data row besides the fixed header row 0.
            If Me.C1FlexGridClassicDetail.Rows > 1 Then

                ' Clearing the current row first means the following assignment always moves from
                ' no row to the target row.
                Me.C1FlexGridClassicDetail.Row = -1

                If Not parPositionKoBKBNetDetail Is Nothing Then
                    ' Rows are located by the same key lookup that fillFlexNeuRek uses with node
                    ' names; here the key is "D" followed by the detail ID.
                    Dim myPositionsRow As Integer = Me.C1FlexGridClassicDetail.FindRow("D" & parPositionKoBKBNetDetail.ID)
                    ' FindRow gives a negative value when nothing matches, and row 0 is the
                    ' header, so only rows 1 to Rows - 1 are accepted; otherwise the first data
                    ' row is selected.
                    If myPositionsRow > 0 And myPositionsRow < Me.C1FlexGridClassicDetail.Rows Then
                        Flex_MakeRowVisible(Me.C1FlexGridClassicDetail, myPositionsRow)

                        Me.C1FlexGridClassicDetail.Row = myPositionsRow
                    Else
                        Me.C1FlexGridClassicDetail.Row = 1
                    End If

                Else
                    Me.C1FlexGridClassicDetail.Row = 1
                End If

            End If

            'Zum Schluss die Vergleichsprojekte einblenden

            Dim VGLSchaetzSpaltenNeu As String = KoProjektAktuell.KoBKBNetAktuell.VGLSchaetzSpalten
            Dim vVergleichsProjekteNachDinOderLB As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            Dim vVergleichsProjekteUseBruttoflag As Boolean = KoProjektAktuell.KoBKBNetAktuell.BruttoFlag

            ' The Vergleichsprojekte columns are shown again only when the stored column list is
            ' not blank after trimming.
            If VGLSchaetzSpaltenNeu.Trim <> "" Then
                vergleichsProjekteEinblenden(VGLSchaetzSpaltenNeu, vVergleichsProjekteNachDinOderLB, vVergleichsProjekteUseBruttoflag)
            End If

            ' SelChange is reattached and the flag is cleared only after the selection and columns
            ' are final, so those last changes stay silent too.
            AddHandler Me.C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange

            Me.bDoNootTrigger_C1FlexGridClassicDetail_SelChange = False

        End If

    End Sub
    ''' <summary>
    ''' Replaces the rows below the grid row of ParTreeNodeParent with fresh rows for its direct
    ''' children, then recurses into each child. Every node's Tag must hold a cKoBKBNetDetail.
    ''' </summary>
    Private Sub fillFlexNeuRek(ParTreeNodeParent As TreeNode)

        If ParTreeNodeParent Is Nothing Then Exit Sub

        Dim myKoBKBNetDetail As cKoBKBNetDetail = ParTreeNodeParent.Tag

        If myKoBKBNetDetail Is Nothing Then Exit Sub
        ' ELENR nodes are not descended into. Their own row is still written by the parent's loop,
        ' which sets their icon further down.
        If myKoBKBNetDetail.Kennung = "ELENR" Then Exit Sub

        With Me.C1FlexGridClassicDetail

            Dim parNewFlexRow As Integer = .FindRow(ParTreeNodeParent.Name)

            ' The row is looked up by node name; without a match, or when only the header matches,
            ' a message is shown and nothing below this node is rebuilt.
            If parNewFlexRow <= 0 Then
                MsgBox("fillFlexNeuRek: Korrespondierende Zeile zur TreeNode nicht gefunden.", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
                Exit Sub
            End If

            ' i stays fixed because RemoveItem moves the following rows up. Example: parent at row
            ' 5 with level 1, rows 6 to 8 with levels 2, 3 and 2, and row 9 with level 1. Rows 6,
            ' 7 and 8 are deleted, and the loop stops when row 6 holds the former row 9.
            Dim i As Integer = parNewFlexRow + 1

            Do
                If i > .Rows - 1 OrElse .RowOutlineLevel(i) <= .RowOutlineLevel(parNewFlexRow) Then
                    Exit Do
                End If
                .RemoveItem(i)
            Loop

            ' Only direct children are inserted here, one below the other. Example: children A and
            ' B land in rows 6 and 7. The recursive call for A finds row 6 and inserts A's
            ' children from row 7 on, which pushes B down.
            Dim myInsertionRow As Integer = parNewFlexRow

            Dim tn As TreeNode

            Dim myKoBKBNetDestCollectionDetail As cKoBKBNetDetail = Nothing
            For Each tn In ParTreeNodeParent.Nodes

                myKoBKBNetDestCollectionDetail = tn.Tag

                ' A position or root element with LfdNr 0 and a parent gets its parent renumbered
                ' by NeuLfdNrDurchzaehlen before its values are copied into the row.
                If myKoBKBNetDestCollectionDetail.LfdNr = 0 Then
                    If myKoBKBNetDestCollectionDetail.DetailIsPOSITION OrElse myKoBKBNetDestCollectionDetail.DetailIsROOTELEMENT Then
                        If Not myKoBKBNetDestCollectionDetail.KoBKBNetParent Is Nothing Then
                            Dim myNextPosition As cKoBKBNetDetail = myKoBKBNetDestCollectionDetail.KoBKBNetParent.GetParent(myKoBKBNetDestCollectionDetail)
                            myKoBKBNetDestCollectionDetail.KoBKBNetParent.NeuLfdNrDurchzaehlen(myNextPosition, True)
                        End If
                    End If
                End If

                myInsertionRow += 1

                .AddItem("", myInsertionRow)

                ' Marking the row as subtotal and giving it the node level makes it an outline
                ' node. Storing the node name as RowData lets FindRow and the expanded-row
                ' bookkeeping find it again.
                .IsSubtotal(myInsertionRow) = True
                .RowOutlineLevel(myInsertionRow) = CShort(tn.Level)
                .RowData(myInsertionRow) = tn.Name

                .TextMatrix(myInsertionRow, .ColIndex("NR")) = myKoBKBNetDestCollectionDetail.Nr
                .TextMatrix(myInsertionRow, .ColIndex("BEZEICHNUNG")) = myKoBKBNetDestCollectionDetail.Bezeichnung

                .TextMatrix(myInsertionRow, .ColIndex("DIMENSION")) = myKoBKBNetDestCollectionDetail.Dimension
                ' For result 0 or 2, the dimension is shown as it is and KENNWERTONLY stays empty.
                ' For 1, DIMENSIONONLY gets the result of GetDimOfBauParameter and the raw
                ' dimension goes to KENNWERTONLY. For 3 and any other value, both columns stay
                ' empty in the new row.
                Select Case myKoBKBNetDestCollectionDetail.KoBKBNetParent.WhatIsDimension(myKoBKBNetDestCollectionDetail.Dimension)
                    Case 0, 2
                        .TextMatrix(myInsertionRow, .ColIndex("DIMENSIONONLY")) = myKoBKBNetDestCollectionDetail.Dimension
                        .TextMatrix(myInsertionRow, .ColIndex("KENNWERTONLY")) = ""
                    Case 1
                        Dim myparsedDimension As String = myKoBKBNetDestCollectionDetail.KoBKBNetParent.GetDimOfBauParameter(myKoBKBNetDestCollectionDetail.Dimension)
                        .TextMatrix(myInsertionRow, .ColIndex("DIMENSIONONLY")) = myparsedDimension
                        .TextMatrix(myInsertionRow, .ColIndex("KENNWERTONLY")) = myKoBKBNetDestCollectionDetail.Dimension
                    Case 3
                        'Zurückgestellt
                End Select

                ' Quantities show three decimals and amounts two; unit prices use
                ' MYNumberFormatEP.
                .TextMatrix(myInsertionRow, .ColIndex("MENGE")) = myKoBKBNetDestCollectionDetail.Menge.ToString("#,###,###,##0.000")
                .TextMatrix(myInsertionRow, .ColIndex("MENGEKZ")) = myKoBKBNetDestCollectionDetail.MengeKZ.ToString

                .TextMatrix(myInsertionRow, .ColIndex("EP")) = myKoBKBNetDestCollectionDetail.EP.ToString(MYNumberFormatEP)
                .TextMatrix(myInsertionRow, .ColIndex("GPBUDGET")) = myKoBKBNetDestCollectionDetail.GPBudget.ToString("#,###,###,##0.00")
                .TextMatrix(myInsertionRow, .ColIndex("GPSCHAETZ")) = myKoBKBNetDestCollectionDetail.GPSchaetz.ToString("#,###,###,##0.00")
                ' The sign is inverted for display: a DiffBudgetSchaetz of 250 appears as -250.00.
                .TextMatrix(myInsertionRow, .ColIndex("DIFFBUDGETSCHAETZ")) = (-myKoBKBNetDestCollectionDetail.DiffBudgetSchaetz).ToString("#,###,###,##0.00")
                .TextMatrix(myInsertionRow, .ColIndex("PRZVONGP")) = myKoBKBNetDestCollectionDetail.PrzVonGP.ToString("#,###,###,##0.00")

                ' bShowPRZVONGPSCHAETZByRoot decides whether PRZVONGPSCHAETZ shows
                ' PrzVonGPSchaetzRoot or PrzVonGPSchaetz.
                If Me.bShowPRZVONGPSCHAETZByRoot Then
                    .TextMatrix(myInsertionRow, .ColIndex("PRZVONGPSCHAETZ")) = myKoBKBNetDestCollectionDetail.PrzVonGPSchaetzRoot.ToString("#,###,###,##0.00")
                Else
                    .TextMatrix(myInsertionRow, .ColIndex("PRZVONGPSCHAETZ")) = myKoBKBNetDestCollectionDetail.PrzVonGPSchaetz.ToString("#,###,###,##0.00")
                End If

                'Mwst. gebucht gibt es nicht mehr
                .TextMatrix(myInsertionRow, .ColIndex("MWSTTATSAECHLICH")) = myKoBKBNetDestCollectionDetail.MWStTatsaechlichNeu("GPSchaetz").ToString("#,###,###,##0.00")

                .TextMatrix(myInsertionRow, .ColIndex("MWSTBETRAGNEU")) = myKoBKBNetDestCollectionDetail("GPSchaetz").ToString("#,###,###,##0.00")
                .TextMatrix(myInsertionRow, .ColIndex("MWST")) = myKoBKBNetDestCollectionDetail.MWSt.ToString("#,###,###,##0.00")
                .TextMatrix(myInsertionRow, .ColIndex("EPPROBRI")) = myKoBKBNetDestCollectionDetail.EPproBRI.ToString(MYNumberFormatEP)
                .TextMatrix(myInsertionRow, .ColIndex("EPPROBGF")) = myKoBKBNetDestCollectionDetail.EPproBGF.ToString(MYNumberFormatEP)
                .TextMatrix(myInsertionRow, .ColIndex("EPPROWF")) = myKoBKBNetDestCollectionDetail.EPproWF.ToString(MYNumberFormatEP)
                .TextMatrix(myInsertionRow, .ColIndex("EPPROHNF")) = myKoBKBNetDestCollectionDetail.EPproHNF.ToString(MYNumberFormatEP)

                .TextMatrix(myInsertionRow, .ColIndex("BEMERKUNG")) = myKoBKBNetDestCollectionDetail.Bemerkung

                .TextMatrix(myInsertionRow, .ColIndex("DIN06NR")) = myKoBKBNetDestCollectionDetail.DIN06Nr
                .TextMatrix(myInsertionRow, .ColIndex("DIN18NR")) = myKoBKBNetDestCollectionDetail.DIN18Nr
                .TextMatrix(myInsertionRow, .ColIndex("DINFREINR")) = myKoBKBNetDestCollectionDetail.DINFreiNr
                .TextMatrix(myInsertionRow, .ColIndex("LBNR")) = myKoBKBNetDestCollectionDetail.LBNr
                .TextMatrix(myInsertionRow, .ColIndex("POSTYP")) = myKoBKBNetDestCollectionDetail.PosTyp

                ' The icon key is built from the lowercased Kennung, e.g. DINNR gives
                ' "flex_dinnr". The blocks below can overwrite this picture for DINNR with LB, and
                ' for FRENR and ELENR rows.
                If myKoBKBNetDestCollectionDetail.Kennung <> "FRENR" Then
                    Dim myIconKey As String = "flex_" & myKoBKBNetDestCollectionDetail.Kennung.ToLower
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                         myInsertionRow, .ColIndex("NR"),
                         myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images(myIconKey)
                End If

                ' This test needs NachLBoderDIN to equal "LB" exactly, while the FRENR branch
                ' below accepts any value starting with "LB".
                If myKoBKBNetDestCollectionDetail.Kennung = "DINNR" And myKoBKBNetDestCollectionDetail.KoBKBNetParent.NachLBoderDIN = "LB" Then
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                         myInsertionRow, .ColIndex("NR"),
                         myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_lb")
                End If

                ' FRENR rows of type POSITION get their own icon and "NNN" as POSTYP when empty.
                ' Other FRENR rows are told apart first by GPSchaetzErrechnet, then by the LB
                ' prefix.
                If myKoBKBNetDestCollectionDetail.Kennung = "FRENR" Then
                    If myKoBKBNetDestCollectionDetail.FRENRTyp = "POSITION" Then
                        .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                              myInsertionRow, .ColIndex("NR"),
                              myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_frenrpos")
                        If myKoBKBNetDestCollectionDetail.PosTyp = "" Then
                            .TextMatrix(myInsertionRow, .ColIndex("POSTYP")) = "NNN"
                        End If
                    Else
                        If myKoBKBNetDestCollectionDetail.GPSchaetzErrechnet Then
                            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                 myInsertionRow, .ColIndex("NR"),
                                 myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_kgsumfre")
                        Else
                            If myKoBKBNetDestCollectionDetail.KoBKBNetParent.NachLBoderDIN.StartsWith("LB") Then
                                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                     myInsertionRow, .ColIndex("NR"),
                                     myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_lbfre")
                            Else
                                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                     myInsertionRow, .ColIndex("NR"),
                                     myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_dinnrfre")
                            End If
                        End If
                    End If
                End If

                ' Only positions and root elements fill the EP factor and surcharge columns and
                ' check the text source.
                If myKoBKBNetDestCollectionDetail.DetailIsPOSITION OrElse myKoBKBNetDestCollectionDetail.DetailIsROOTELEMENT Then
                    Dim myEPFAKTOR_Index As Integer = .ColIndex("EPFAKTOR")
                    Dim myEPFAKTORKZ_Index As Integer = .ColIndex("EPFAKTORKZ")
                    Dim myEPZUSCHLAG_Index As Integer = .ColIndex("EPZUSCHLAG")

                    .TextMatrix(myInsertionRow, myEPFAKTOR_Index) =
                    myKoBKBNetDestCollectionDetail.EPFaktor.ToString("#,###,###,##0.000")
                    .TextMatrix(myInsertionRow, myEPFAKTORKZ_Index) = myKoBKBNetDestCollectionDetail.EPFaktorKZ.ToString
                    .TextMatrix(myInsertionRow, myEPZUSCHLAG_Index) =
                        myKoBKBNetDestCollectionDetail.EPZuschlag.ToString(MYNumberFormatEP)

                    If Not myKoBKBNetDestCollectionDetail.TextQuelle Is Nothing Then
                        ' Each side is uppercased, so the three text sources match regardless of
                        ' case.
                        If myKoBKBNetDestCollectionDetail.TextQuelle.ToUpper = "DBD-KOSELE".ToUpper _
                            OrElse myKoBKBNetDestCollectionDetail.TextQuelle.ToUpper = "DBD-BIMELE".ToUpper _
                            OrElse myKoBKBNetDestCollectionDetail.TextQuelle.ToUpper = "STLB-BAU".ToUpper Then
                            Dim myColQuellen As Collection = myKoBKBNetDestCollectionDetail.GetCollectionOfTextQuellen

                            Dim myTextQuelleSTLBBau As cTextQuelleSTLBBau = Nothing
                            Dim myObj As Object
                            For Each myObj In myColQuellen
                                ' The exact type comparison skips objects of classes derived from
                                ' cTextQuelleSTLBBau; the first exact match is used.
                                If myObj.GetType.Equals(GetType(cTextQuelleSTLBBau)) Then
                                    myTextQuelleSTLBBau = myObj
                                    Exit For
                                End If
                            Next
                            If Not myTextQuelleSTLBBau Is Nothing Then
                                ' The "L" marker is set only when STLBPosIsComplete reads "FALSE"
                                ' in any case; any other text leaves WINGMARKER empty.
                                If myTextQuelleSTLBBau.STLBPosIsComplete.ToUpper = "FALSE" Then

                                    .TextMatrix(myInsertionRow, .ColIndex("WINGMARKER")) = "L"

                                End If
                            End If
                        End If
                    End If
                End If

                If myKoBKBNetDestCollectionDetail.Kennung = "ELENR" Then

                    ' Element types not listed here keep the icon built from the Kennung above.
                    Select Case myKoBKBNetDestCollectionDetail.ELENRTyp.ToUpper

                        Case "FEINELEMENT"
                            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                 myInsertionRow, .ColIndex("NR"),
                                 myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_elenrfein_blau")
                        Case "GROBELEMENT"
                            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                myInsertionRow, .ColIndex("NR"),
                                myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_elenrgrob_blau")
                        Case "MAKROELEMENT"
                            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                myInsertionRow, .ColIndex("NR"),
                                myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_elenrmak_blau")
                        Case "GEBAEUDEELEMENT"
                            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture,
                                myInsertionRow, .ColIndex("NR"),
                                myInsertionRow, .ColIndex("NR")) = Me.imlFlex.Images("flex_elenrgeb_blau")
                    End Select
                    If myKoBKBNetDestCollectionDetail.PosTyp = "" Then
                        .TextMatrix(myInsertionRow, .ColIndex("POSTYP")) = "NNN"
                    End If
                End If

                ' For heading rows, every non-fixed column except BEZEICHNUNG is cleared after
                ' filling; hierarchy rows below also keep GPSCHAETZ.
                If myKoBKBNetDestCollectionDetail.DetailIsUEBERSCHRIFT Then
                    Dim myCol As Integer
                    For myCol = .FixedCols To .Cols - 1
                        If .ColKey(myCol) <> "BEZEICHNUNG" Then
                            .TextMatrix(myInsertionRow, myCol) = Nothing
                        End If
                    Next
                End If


                If myKoBKBNetDestCollectionDetail.DetailIsHIERARCHIE Then
                    Dim myCol As Integer
                    For myCol = .FixedCols To .Cols - 1
                        If .ColKey(myCol) <> "BEZEICHNUNG" AndAlso .ColKey(myCol) <> "GPSCHAETZ" Then
                            .TextMatrix(myInsertionRow, myCol) = Nothing
                        End If
                    Next
                End If

            Next


            ' Recursion runs only after all direct children exist, so each child's FindRow finds
            ' the row inserted in the loop above.
            For Each tn In ParTreeNodeParent.Nodes

                Me.fillFlexNeuRek(tn)

            Next

        End With


    End Sub
    ''' <summary>
    ''' Builds a standalone grid of cost group totals from the sum tree of parKoBKBNet, removes
    ''' leading blank or sum rows and rows with zero sum, bolds the top level, appends a total row
    ''' and prints it with a composed header and group title. When no non-zero row remains, it shows
    ''' a message and prints nothing.
    ''' </summary>
    Private Sub doSchnelldruckInvestitionsgenehmigung(ByVal parKoBKBNet As cKoBKBNet)

        ' The grid is never placed on the form; it is disposed on both the early exit and the
        ' normal end.
        Dim myC1FlexGridClassicSchnelldruck As New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        With myC1FlexGridClassicSchnelldruck
            ' One fixed header row and one narrow fixed column; the three data columns are
            ' appended after it with keys and translated captions.
            .Rows = 1
            .FixedRows = 1
            .Cols = 1
            .FixedCols = 1

            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            Dim myZeile As Integer

            myZeile = 0

            .Cols += 1
            .ColKey(.Cols - 1) = "DINNummer"
            .TextMatrix(myZeile, .Cols - 1) = Trt("KGR")

            .Cols += 1
            .ColKey(.Cols - 1) = "Bezeichnung"
            .TextMatrix(myZeile, .Cols - 1) = Trt("Bezeichnung")
            .ColumnCollection("Bezeichnung").Width = 400

            .Cols += 1
            .ColKey(.Cols - 1) = "GPSchaetzSum"
            .TextMatrix(myZeile, .Cols - 1) = Trt("Kosten in €")
            .ColumnCollection(.Cols - 1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            ' The Decimal type lets ValueMatrix read the sums numerically for the zero check
            ' below.
            .ColumnCollection("GPSchaetzSum").DataType = GetType(System.Decimal)
            .ColumnCollection("GPSchaetzSum").Format = "#,###,###,##0.00"
            .ColAlignment(.ColIndex("DINNummer")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter
        End With

        'Daten zuweisen

        Dim myKoBKBNetDetail As cKoBKBNetDetail = DirectCast(parKoBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        'Daten neu ermitteln
        Dim myTreeView As System.Windows.Forms.TreeView = parKoBKBNet.Aktualisiere_SummenNachDIN(myKoBKBNetDetail)

        ' This value is handed to fillFlexByTreeAllgemein as the expand level for the tree fill.
        Dim myExpandILevel_DIN As Integer = 999

        fillFlexByTreeAllgemein(myC1FlexGridClassicSchnelldruck,
                                myTreeView, myExpandILevel_DIN)
        Dim myFlexGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = myC1FlexGridClassicSchnelldruck
        Dim myDINNummer As String
        With myFlexGrid
            ' Only leading rows are removed while their DINNummer is empty or equals the
            ' translated "SUMME"; the first other row ends the loop.
            While .Rows > 1
                myDINNummer = .TextMatrix(1, .ColIndex("DINNUMMER"))
                If myDINNummer = "" Or myDINNummer = Trt("SUMME") Then
                    .RemoveItem(1)
                Else
                    Exit While
                End If
            End While
            Dim myZeile As Integer
            ' Going backwards keeps the indices of rows not yet checked valid when a row is
            ' removed. Zero rows are dropped at any level.
            For myZeile = .Rows - 1 To 1 Step -1
                If .ValueMatrix(myZeile, .ColIndex("GPSchaetzSum")) = 0 Then
                    .RemoveItem(myZeile)
                End If
            Next

            ' Only the header row is left, so there is nothing to print.
            If .Rows <= 1 Then
                MsgBox(Trt("Keine Werte ungleich Null vorhanden"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Investitionsgenehmigungsliste"))
                myC1FlexGridClassicSchnelldruck.Dispose()
                Exit Sub
            End If
            ' The level of the first remaining row counts as the top level. Example: if row 1 has
            ' level 1, every level-1 row is bold and deeper rows stay normal.
            Dim myOutlineLevel As Integer = .RowOutlineLevel(1)
            Dim myRow As Integer
            For myRow = 1 To .Rows - 1
                If .RowOutlineLevel(myRow) = myOutlineLevel Then
                    'bold
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpFontBold, myRow, 0, myRow, .Cols - 1) = True
                End If
            Next
            ' The total comes from the root detail's GPSchaetz, not from adding up the grid rows.
            .Rows += 1
            .TextMatrix(.Rows - 1, .ColIndex("DINNummer")) = "Gesamtkosten in €"
            .TextMatrix(.Rows - 1, .ColIndex("Bezeichnung")) = "Gesamtkosten in €"
            .TextMatrix(.Rows - 1, .ColIndex("GPSchaetzSum")) = myKoBKBNetDetail.GPSchaetz.ToString
            ' Both caption cells hold the same text, so merging the last row joins them into one
            ' cell.
            .MergeCells = C1.Win.C1FlexGrid.Classic.MergeSettings.flexMergeRestrictRows
            .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpFontBold, .Rows - 1, 0, .Rows - 1, .Cols - 1) = True
            .MergeRow(.Rows - 1) = True
        End With


        ' The cost group name is appended only when Laden finds a record, indicated by ID > 0;
        ' otherwise the title ends after "nach ".
        Dim myGrouptitel As String = "KGR = Kostengruppen nach "

        Dim myKostenGrp As New cBaseKostenGrpHead
        myKostenGrp.Name = parKoBKBNet.NachLBoderDIN
        myKostenGrp.Laden()
        If myKostenGrp.ID > 0 Then
            myGrouptitel &= myKostenGrp.Bezeichnung
        End If

        Dim myHeader As String = "Version: " & vbCrLf & vbCrLf
        myHeader &= "Projekt-Nr.: " & parKoBKBNet.KoProjektParent.ProNr & vbCrLf
        ' The location line appears when any of postal code, town or street is set; otherwise only
        ' a blank line follows the project number.
        If parKoBKBNet.KoProjektParent.ProPlz <> "" Or parKoBKBNet.KoProjektParent.ProOrt <> "" Or parKoBKBNet.KoProjektParent.ProStrasse <> "" Then
            myHeader &= "Standort: " & parKoBKBNet.KoProjektParent.ProPlz & " " & parKoBKBNet.KoProjektParent.ProOrt _
                            & "; " & parKoBKBNet.KoProjektParent.ProStrasse & vbCrLf & vbCrLf
        Else
            myHeader &= vbCrLf
        End If

        Dim myKenngroessen As cKoBKBNetKenngroessen
        For Each myKenngroessen In parKoBKBNet.KoBKBNetKenngroessenCol
            ' Only key figures with a quantity above zero get a header line.
            If myKenngroessen.Menge > 0 Then
                myHeader &= myKenngroessen.KoKenngroessenKuerzel & " " & myKenngroessen.Bezeichnung & ": " _
                        & myKenngroessen.Menge.ToString & " " & myKenngroessen.Dimension & vbCrLf
            End If
        Next

        Dim myExcelFileFullName As String = ""
        Dim myProjektDir As String = getProjektDirOfKoProjektAktuell()
        ' Without a project directory, an empty file name is passed on. Otherwise the name is
        ' built from the directory and the number of KoProjektAktuell.
        If myProjektDir <> "" Then
            myExcelFileFullName = myProjektDir & "\" & KoProjektAktuell.ProNr _
                & "_KPL-Investitionsgenehmigung"
        End If

        C1FlexSchnelldruck(Me, myC1FlexGridClassicSchnelldruck,
                        "Kostenschätzung zur Investitionsgenehmigung",
                        "",
                        myExcelFileFullName,
                        myHeader,
                        myGrouptitel)

        ' The temporary grid is released once the print call returns.
        myC1FlexGridClassicSchnelldruck.Dispose()
        myC1FlexGridClassicSchnelldruck = Nothing

    End Sub


#End Region
#Region "WindowsFormsGenerierterCode(_Designer)"

#End Region

End Class
