' Builds a comparison grid that gives each shown cost estimate of each compared project one budget
' column and one estimate column, and fills a hierarchy tree view from the current estimate's
' detail tree. The grid is filled in three passes. The first adds the column pairs and their
' headers; the rows come from the DIN sums tree of the first shown estimate. The second fills each
' row by splitting each column key back into project and estimate IDs. The third colours the
' column pairs and drops all-zero rows and hidden budget columns. The tree routine recurses over
' detail nodes and uses the source node's Name as the key of each node it adds.
Option Explicit On
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Imports BPCoreNET
Imports BPCoreNET.Modul_AllgFunk

Imports BPKoGrpCreaNET.modCrea
Imports BPSearchDialogNETNet
Imports GaebToolBoxNet
Imports BPLvPosNET
Imports BPSchnellDruckWrapper

Imports BPSAPImportNET

Imports BPSchnellDruckWrapper.ModCrystal

Imports BPDBOberflaecheNET

Imports BPExcelNET.ModTable

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Fills parFlex with the comparison of parKoBKBVgl; parOhneNullZeilen removes data rows whose
    ''' values are all zero. If no estimate columns or no data rows remain, the grid is emptied and
    ''' a message label is placed over it.
    ''' </summary>
    Private Sub fillFlexVgl(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parKoBKBVgl As cKoBKBVgl, parOhneNullZeilen As Boolean)

        Dim bIsFirstVergleich As Boolean
        ' Stays True until the first shown estimate has been handled, so the row structure and the
        ' budget-column setting are loaded only once.
        bIsFirstVergleich = True

        lblVglSchaetzungMessage.Visible = False

        'Reset Flax
        init_FlexVgl(parFlex)

        ' Drawing stays off until all columns, values and colours are set, and is turned back on
        ' near the end.
        parFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone


        If Not parKoBKBVgl Is Nothing Then


            If Not parKoBKBVgl.KoProjektVglCol Is Nothing Then

                'Spaltenaufbau
                'KoProjektCol

                'KoBKBNetCol
                For Each cProject As cKoProjekt In parKoBKBVgl.KoProjektVglCol
                    ' Walks the 1-based collection from its last element down to the first, so
                    ' within a project the estimates appear in reverse collection order.
                    For Index_iKoBKBNetCol As Integer = cProject.KoBKBNetCol.Count To 1 Step -1
                        Dim cKoBKB As cKoBKBNet = cProject.KoBKBNetCol(Index_iKoBKBNetCol)

                        System.Windows.Forms.Application.DoEvents()

                        ' A project with only one estimate always shows it, whatever its
                        ' ShowInUebersicht flag was.
                        If cProject.KoBKBNetCol.Count = 1 Then
                            cKoBKB.ShowInUebersicht = True
                        End If

                        If cKoBKB.ShowInUebersicht Then

                            ' Recomputes the DIN sums from the root detail of the estimate tree,
                            ' before its sums tree is used for rows or values.
                            cKoBKB.Aktualisiere_SummenNachDIN(cKoBKB.TvDetailTree.Nodes(0).Tag)

                            'Header einmalig fuellen

                            If bIsFirstVergleich Then
                                ' Reads the setting with default 0. Because this runs only for the
                                ' first shown estimate, the form-level flag keeps its earlier
                                ' value when no estimate is shown.
                                bShowBudgetSpalteForAllSchaetzungenInVglView = Calletra_Eintrag(GlobalAppName, "BudgetSpalteFuerAlleSchaetzungen", 0)

                                ' The rows and leading columns come only from the first shown
                                ' estimate's sums tree, and the value pass later starts at column
                                ' 3.
                                fillFlexByTreeAllgemein(parFlex, cKoBKB.SummenNachDIN.TvDetailTree, 100)

                            End If

                            With parFlex 'C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
                                .Cols = .Cols + 1
                                ' The key links the column to its project and estimate, for
                                ' example "GPBudget_12_7" for project 12 and estimate 7. The value
                                ' pass splits it on "_" to find both again.
                                .set_ColKey(.Cols - 1, "GPBudget_" & cProject.ID & "_" & cKoBKB.ID)


                                .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                                .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"

                                ' When the setting is off, only the first estimate's budget column
                                ' stays visible; the others are hidden here and removed near the
                                ' end.
                                If Not bIsFirstVergleich And Not bShowBudgetSpalteForAllSchaetzungenInVglView Then
                                    'neuen chose_GPSchaetzX
                                    .set_ColHidden(.Cols - 1, True)
                                End If


                                ' The estimate column always directly follows its budget column,
                                ' which the value pass relies on when it writes Index_iCol + 1.
                                .Cols = .Cols + 1
                                .set_ColKey(.Cols - 1, "GPSchaetz_" & cProject.ID & "_" & cKoBKB.ID)


                                .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                                .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"

                                ' Header row 0 holds the project number and row 1 the estimate
                                ' name, both over the pair of columns.
                                .set_TextMatrix(0, .Cols - 1, cProject.ProNr)
                                .set_TextMatrix(0, .Cols - 2, cProject.ProNr)

                                .set_TextMatrix(1, .Cols - 1, cKoBKB.Bezeichnung)
                                .set_TextMatrix(1, .Cols - 2, cKoBKB.Bezeichnung)

                                'Kostenermittlung phasenuebergreifend
                                .set_TextMatrix(2, .Cols - 1, Trt("Schätzwert"))

                                ' Phase 0 keeps the plain "Schätzwert" label; any other phase
                                ' replaces it with a phase label.
                                If cKoBKB.Phase <> 0 Then

                                    'Phasenname (mit Kunden-Phasen evtl)

                                    Dim sPhaseName As String
                                    Dim sPhaseNr As String


                                    sPhaseName = ""
                                    sPhaseNr = Trt("Phase") & " " & cKoBKB.Phase

                                    For Each cKPLPhase As cBaseKPLPhase In cProject.CollOfKPLPhasen

                                        ' The first project phase with the same number wins. If
                                        ' none matches, the label stays "Phase <n>".
                                        If cKPLPhase.Phase = cKoBKB.Phase Then
                                            sPhaseName = cKPLPhase.PhasenameKunde

                                            sPhaseNr = sPhaseName

                                            ' Only a customer name that equals the standard name
                                            ' is translated; a real customer name is shown as
                                            ' entered.
                                            If cKPLPhase.PhasenameStandard = sPhaseName Then
                                                sPhaseNr = Trt(sPhaseName)
                                            End If

                                            ' The label is then passed through SetLPH2KPLPhasenBez
                                            ' together with the phase number.
                                            sPhaseNr = SetLPH2KPLPhasenBez(sPhaseNr, cKPLPhase.Phase)
                                            Exit For
                                        End If

                                    Next
                                    .set_TextMatrix(2, .Cols - 1, sPhaseNr)
                                End If



                                .set_TextMatrix(2, .Cols - 2, Trt("Budget"))

                                'Summe drueber eintragen
                                .set_TextMatrix(.FixedRows, .Cols - 1, CDec(DirectCast(cKoBKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz).ToString("#,###,###,##0.00"))

                                ' Row FixedRows is a total row that shows the root detail's sums
                                ' and the project number and description, so the value pass below
                                ' starts one row lower.
                                .set_TextMatrix(.FixedRows, .Cols - 2, CDec(DirectCast(cKoBKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudget).ToString("#,###,###,##0.00"))


                                .set_TextMatrix(.FixedRows, .get_ColIndex("DINNummer"), cProject.ProNr)
                                .set_TextMatrix(.FixedRows, .get_ColIndex("Bezeichnung"), cProject.ProBez)


                            End With

                            bIsFirstVergleich = False
                        End If
                    Next

                    ' Runs after each project, so the header alignment covers all columns added so
                    ' far. Row 2 is right-aligned from column 3 on.
                    parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 0, 1, 0, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
                    parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 1, 1, 1, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter)
                    parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 2, 3, 2, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter)

                Next


                'Zahlen eintragen
                With parFlex
                    ' Each data row's RowData is the key into each estimate's
                    ' KoKostenGrpDetailCol.
                    For Index_iRow As Integer = .FixedRows + 1 To .Rows - 1

                        'nur leere haben
                        Dim bNurAlleNull As Boolean
                        bNurAlleNull = True
                        ' Steps by 2 from column 3, so each step lands on a budget column and
                        ' fills its estimate column as well. This relies on the columns before 3
                        ' coming from the row setup and on each pair staying adjacent.
                        For Index_iCol As Integer = 3 To .Cols - 1 Step 2
                            System.Windows.Forms.Application.DoEvents()

                            If .get_ColKey(Index_iCol).StartsWith("GP") Then

                                Dim iProjektID As String
                                Dim iBKBNetIDAsString As String

                                ' The split key yields project ID at index 1 and estimate ID at
                                ' index 2.
                                iProjektID = .get_ColKey(Index_iCol).Split("_")(1)
                                iBKBNetIDAsString = .get_ColKey(Index_iCol).Split("_")(2)

                                Dim cProjekt As cKoProjekt
                                cProjekt = Nothing

                                For Each cProjekt In parKoBKBVgl.KoProjektVglCol
                                    If cProjekt.ID = CLng(iProjektID) Then
                                        Exit For
                                    End If
                                Next


                                Dim cBKBNet As cKoBKBNet
                                ' The estimate collection is keyed by "K" followed by the estimate
                                ' ID.
                                cBKBNet = cProjekt.KoBKBNetCol("K" & iBKBNetIDAsString)

                                Dim dGPBudget As Decimal
                                Dim dGPSchaetz As Decimal


                                ' If the row's cost group has no entry in this estimate's sums,
                                ' the lookup fails and both values count as zero.
                                Try
                                    dGPBudget = DirectCast(cBKBNet.SummenNachDIN.KoKostenGrpDetailCol(.get_RowData(Index_iRow)), cKoKostenGrpDetail).GPBudgetSum
                                    dGPSchaetz = DirectCast(cBKBNet.SummenNachDIN.KoKostenGrpDetailCol(.get_RowData(Index_iRow)), cKoKostenGrpDetail).GPSchaetzSum
                                Catch
                                    dGPBudget = 0.0
                                    dGPSchaetz = 0.0
                                End Try

                                ' One non-zero budget or estimate in any column is enough to keep
                                ' the row.
                                If dGPBudget <> 0.0 Or dGPSchaetz <> 0.0 Then
                                    bNurAlleNull = False
                                End If

                                .set_TextMatrix(Index_iRow, Index_iCol, dGPBudget.ToString("#,###,###,##0.00"))
                                .set_TextMatrix(Index_iRow, Index_iCol + 1, dGPSchaetz.ToString("#,###,###,##0.00"))

                            End If

                        Next

                        ' Marks the row instead of removing it, because removing rows now would
                        ' shift the indexes of this loop.
                        If bNurAlleNull And parOhneNullZeilen Then
                            .set_TextMatrix(Index_iRow, .get_ColIndex("Bezeichnung"), "ROWTODELETE")
                        End If


                    Next

                    If parOhneNullZeilen Then
                        ' Deletes from the bottom up, so removing a row does not move the rows
                        ' still to be checked.
                        For Index_iRow As Integer = parFlex.Rows - 1 To parFlex.FixedRows + 1 Step -1
                            If parFlex.get_TextMatrix(Index_iRow, .get_ColIndex("Bezeichnung")) = "ROWTODELETE" Then
                                parFlex.RemoveItem(Index_iRow)
                            End If

                        Next

                    End If

                    'Farben
                    Dim backgroundColorTree As System.Drawing.Color
                    ' Column pairs alternate between two background colours, beginning with this
                    ' one for the first budget column.
                    backgroundColorTree = entsperrFarbeFlexAlternate


                    For index_iCol As Integer = 0 To .Cols - 1
                        If .get_ColKey(index_iCol).Contains("GPBudget") Then


                            ' Colours the budget column and the estimate column beside it from the
                            ' total row down to the last row.
                            .set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, _
                                       .FixedRows, _
                                       index_iCol, _
                                       .Rows - 1, _
                                       index_iCol + 1, _
                                       backgroundColorTree)
                            ' Toggles between sperrFarbeFlex and entsperrFarbeFlexAlternate after
                            ' each pair.
                            If backgroundColorTree.Equals(sperrFarbeFlex) Then
                                backgroundColorTree = entsperrFarbeFlexAlternate
                            Else
                                backgroundColorTree = sperrFarbeFlex
                            End If
                        End If
                    Next
                End With
                End If
            End If


        'Spalten ggf unsichtbar machen
        If Not bShowBudgetSpalteForAllSchaetzungenInVglView Then
            ' Runs whether or not a comparison was passed, using the flag's current value.
            With parFlex
                ' Goes from right to left: moving a column to the end shifts only columns already
                ' checked, so none are skipped.
                For i As Integer = .Cols - 1 To 1 Step -1

                    If .get_ColKey(i).Contains("GPBudget") Then
                        If .get_ColHidden(i) Then
                            ' Moves the hidden budget column to the last position so that reducing
                            ' Cols removes exactly that column.
                            .ColumnCollection(i).Move(.Cols - 1)
                            .Cols = .Cols - 1
                        End If
                    End If

                Next

            End With
        End If


        ' Column widths are adjusted only after hidden columns are gone and rows are removed.
        FlexNetSpaltenOptimierenAuchVergroessern(parFlex, 0, 0)

        parFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect

        ' Three or fewer columns means no estimate pair was added. Rows equal to FixedRows means
        ' no rows at all; the total row counts as a data row here.
        If parFlex.Cols <= 3 Or parFlex.Rows = parFlex.FixedRows Then
            parFlex.Rows = 0
            parFlex.Cols = 0

            lblVglSchaetzungMessage.Text = Trt("Keine Schätzungen zum Vergleich vorhanden")
            lblVglSchaetzungMessage.Left = parFlex.Left + 10
            lblVglSchaetzungMessage.Top = parFlex.Top + 10
            lblVglSchaetzungMessage.BackColor = parFlex.BackColorBkg
            lblVglSchaetzungMessage.ForeColor = Color.White
            lblVglSchaetzungMessage.Visible = True
        Else
            lblVglSchaetzungMessage.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds tvHierarchie only in the cost estimate view, starting from the first root node of
    ''' the current estimate's detail tree.
    ''' </summary>
    Private Sub fillTreeViewHierarchie()
        If bIsKostenschaetzungView Then


            tvHierarchie.Nodes.Clear()
            Dim cTreeview As TreeView
            ' Recursion starts with Nothing as parent, so the first nodes added go to the top
            ' level of tvHierarchie.
            cTreeview = KoProjektAktuell.KoBKBNetAktuell.TvDetailTree

            fillTreeViewHierarchieRek(cTreeview.Nodes(0), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Adds a view node for parNode under parParentTreeNodeTreeViewHierarchie and recurses into
    ''' every child. Each added node takes parNode.Name as its key, which later lets a child find
    ''' its parent's detail by name.
    ''' </summary>
    Private Sub fillTreeViewHierarchieRek(parNode As TreeNode, parParentTreeNodeTreeViewHierarchie As TreeNode)
        Dim cKoBKBNetDetail As cKoBKBNetDetail
        cKoBKBNetDetail = parNode.Tag

        Dim bIsLBbodenNode As Boolean
        bIsLBbodenNode = False
        If Not cKoBKBNetDetail.KoBKBNetParent Is Nothing Then
            ' The LB case applies when the estimate that owns this detail groups by "LB"; with no
            ' owning estimate it is treated as not LB.
            bIsLBbodenNode = cKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.StartsWith("LB")
        End If
        Dim oRoot As TreeNode
        oRoot = Nothing
        ' Details whose Kennung is neither FRENR nor DINNR get a "Nr + separator + Bezeichnung"
        ' node. Its icon keys are built from the lower-cased Kennung, for example
        ' "tree_pos_closed" for Kennung "POS".
        If cKoBKBNetDetail.Kennung <> "FRENR" And cKoBKBNetDetail.Kennung <> "DINNR" Then

            Dim sKeyIconClosed As String
            Dim sKeyIconOpen As String

            sKeyIconClosed = "tree_" & cKoBKBNetDetail.Kennung.ToLower & "_closed"
            sKeyIconOpen = "tree_" & cKoBKBNetDetail.Kennung.ToLower & "_open"

            If parParentTreeNodeTreeViewHierarchie Is Nothing Then
                ' Only this branch sets oRoot. The children of a FRENR or DINNR node are recursed
                ' with Nothing, so their ordinary nodes go to the top level.
                oRoot = tvHierarchie.Nodes.Add(parNode.Name, cKoBKBNetDetail.Nr & sTreeTrenner & cKoBKBNetDetail.Bezeichnung, sKeyIconClosed, sKeyIconOpen)
            Else
                oRoot = parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, cKoBKBNetDetail.Nr & sTreeTrenner & cKoBKBNetDetail.Bezeichnung, sKeyIconClosed, sKeyIconOpen)
            End If

        Else
            ' A FRENR or DINNR detail with no parent adds no node.
            If parParentTreeNodeTreeViewHierarchie Is Nothing Then
                'Root selbst wurzelt nicht
            Else
                If bIsLBbodenNode Then
                    'Kostengruppe
                    If parParentTreeNodeTreeViewHierarchie.Nodes.Count = 0 Then
                        ' Adds one group node only while the parent view node has no children yet,
                        ' so sibling details add it at most once.
                        Dim sKennung As String
                        Dim nodeTypText As String
                        sKennung = cKoBKBNetDetail.Kennung.ToLower
                        nodeTypText = Trt("Kostengruppen")
                        ' In LB grouping, a DINNR group is labelled "Leistungsbereiche" with "lb"
                        ' icons; otherwise the label is "Kostengruppen".
                        If bIsLBbodenNode = True AndAlso sKennung = "dinnr" Then
                            sKennung = "lb"
                            nodeTypText = Trt("Leistungsbereiche")
                        End If
                        Dim sKeyIconClosed As String
                        Dim sKeyIconOpen As String
                        sKeyIconClosed = "tree_" & sKennung & "_closed"
                        sKeyIconOpen = "tree_" & sKennung & "_open"
                        parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, nodeTypText, sKeyIconClosed, sKeyIconOpen)
                    End If
                Else


                    'Kostengruppe
                    Dim cParentDetail As cKoBKBNetDetail
                    ' Finds the parent detail by the parent view node's Name, which was set from
                    ' the source node's Name when that node was added.
                    cParentDetail = cKoBKBNetDetail.KoBKBNetParent.KoBKBNetDetailCol(parParentTreeNodeTreeViewHierarchie.Name)

                    ' A child whose parent detail is itself DINNR or FRENR gets no node of its
                    ' own.
                    If cParentDetail.Kennung <> "DINNR" And cParentDetail.Kennung <> "FRENR" Then
                        'Root selbst wurzelt nicht

                        Dim sKennung As String
                        Dim nodeTypText As String
                        sKennung = cKoBKBNetDetail.Kennung.ToLower
                        nodeTypText = cKoBKBNetDetail.Nr & sTreeTrenner & cKoBKBNetDetail.Bezeichnung

                        Dim sKeyIconClosed As String
                        Dim sKeyIconOpen As String


                        sKeyIconClosed = "tree_" & sKennung & _
                                         "_closed"

                        sKeyIconOpen = "tree_" & sKennung & _
                                        "_open"


                        parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, nodeTypText, sKeyIconClosed, sKeyIconOpen)
                    End If

                End If
            End If
        End If


        ' Recurses depth first in the source node order and passes oRoot, which is Nothing unless
        ' this call added an ordinary node.
        For Each oTreeNodeChild As TreeNode In parNode.Nodes

            fillTreeViewHierarchieRek(oTreeNodeChild, oRoot)

        Next

    End Sub


End Class
