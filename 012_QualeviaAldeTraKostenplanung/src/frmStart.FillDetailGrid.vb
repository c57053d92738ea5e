' Rebuilds the detail cost grid from the current project's tree and then hands complete formatting
' to a background thread. fillFlex disables the grid's selection and row/column events, stops any
' running format thread, and remembers which rows were expanded. It then refills the grid,
' collapses and re-expands it to the right outline depth, restores the remembered rows and selects
' a target row. The remaining routines support that rebuild: they save and restore expanded rows
' by their RowData key, build the dimension combo list, apply bold and colour to cost columns, and
' fill any grid from a TreeView by reflection.
Imports Qualevia.DotNetEnhancer
Imports BPCoreLib
Imports BPDatenbankLib
Imports Qualevia.AldeTra
Imports Qualevia.AldeTra.KORoutines
Imports BPLVPosDLL
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports MsgBox = BPCoreLib.Msgbox


Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Detailgrid fuellen"



    ''' <summary>
    ''' Enabled and disabled together with mnuZusfasGridEin at the end of fillFlex. Both are off
    ''' when the estimate is by elements.
    ''' </summary>
    Private WithEvents RibbonCheckBoxZusfassAnsichtFensterelemente As C1.Win.C1Ribbon.RibbonCheckBox

    ''' <summary>
    ''' parFillTreeViewHierarchie clears tvHierarchie and is passed on to the recursive fill.
    ''' parPositionKoBKBNetDetail is the detail to select afterwards. parDoNotMerkAufgeklappteRows
    ''' skips saving expanded rows, so every group stays collapsed to the default depth.
    ''' </summary>
    Private Sub fillFlex(parFillTreeViewHierarchie As Boolean, parPositionKoBKBNetDetail As cKoBKBNetDetail, parDoNotMerkAufgeklappteRows As Boolean)
        ' SelChange is suppressed for the whole rebuild. The flag and the handler are restored
        ' only at the very end of this method.
        bDoNootTrigger_C1FlexGridClassicDetail_SelChange = True
        RemoveHandler C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange
        ' Any running format thread is aborted before rows change, because that thread walks the
        ' grid rows. The reference is cleared so a new thread is created below.
        If _FormatGridThread IsNot Nothing Then
            If _FormatGridThread.IsAlive Then
                _FormatGridThread.Abort()
            End If
            _FormatGridThread = Nothing
        End If
        ' When there is no current net, nothing is filled, but the format thread is still started
        ' and SelChange is re-attached.
        If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
            Dim bldgs As Boolean = KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE
            Dim strVergleichProjUUIDToIgnore As String = ""
            vergleichsProjekteAusblenden(strVergleichProjUUIDToIgnore)
            Dim strfreiesKG As String = KoProjektAktuell.KGFrei_Name1
            ' These handlers are detached so the rebuild and the selection changes do not fire
            ' them. They are re-attached only after the tree has been collapsed and re-expanded.
            RemoveHandler C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange
            RemoveHandler C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange
            Dim tvTreeView As TreeView = KoProjektAktuell.KoBKBNetAktuell.TvDetailTree
            If parFillTreeViewHierarchie Then
                tvHierarchie.Nodes.Clear()
            End If
            ' If saving is skipped, the collection stays empty, so setAufgeklappteZeilenRowData
            ' later expands nothing.
            Dim colAufgeklappt As New Collection
            If parDoNotMerkAufgeklappteRows = False Then
                colAufgeklappt = getAufgeklappteZeilenRowData(C1FlexGridClassicDetail)
            End If
            C1FlexGridClassicDetail.Redraw = RedrawSettings.False
            ' Setting Rows to 1 keeps only the fixed header row; all data rows are rebuilt by
            ' fillFlexRekursiv.
            C1FlexGridClassicDetail.Rows = 1
            CType(C1FlexGridClassicDetail.ColumnCollection("DIMENSION"), RowCol).ComboList = getDimensionComboStr()
            PBFortschritt.Value = 0
            PBFortschritt.Visible = True
            ' The maximum is the detail count divided by 20, and CType rounds to even. For
            ' example, 250 details give 12.5, which becomes 12, while 270 details give 13.5, which
            ' becomes 14.
            PBFortschritt.Maximum = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Count / 20.0, Integer)
            RibbonPBFortschritt.Value = 0
            RibbonPBFortschritt.Visible = True
            RibbonPBFortschritt.Maximum = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Count / 20.0, Integer)
            Me.C1FlexGridClassicDetail.Redraw = RedrawSettings.False
            With Me.C1FlexGridClassicDetail
                ' The free cost group column is shown with its name in the header when one is set.
                ' Otherwise it is hidden and carries a placeholder caption.
                If strfreiesKG <> "" Then
                    .TextMatrix(.FixedCols - 1, .ColIndex("DINFREINR")) = "Freie KG (" & strfreiesKG & ")"
                    .ColHidden(.ColIndex("DINFREINR")) = False
                Else
                    .TextMatrix(.FixedCols - 1, .ColIndex("DINFREINR")) = "Freie KG (?nicht gesetzt?)"
                    .ColHidden(.ColIndex("DINFREINR")) = True
                End If
            End With
            ' Cleared so the grid counts as not fully formatted until the formatting elsewhere
            ' sets it again.
            _C1FlexGridClassicDetail_FullFormatted = False
            If tvTreeView.Nodes.Count > 0 Then
                ' The UI thread is raised to highest priority only for the recursive fill,
                ' starting at the root node, and then set back to its old priority.
                Dim aktuellerThread As System.Threading.Thread = System.Threading.Thread.CurrentThread
                Dim oldPrio As System.Threading.ThreadPriority = aktuellerThread.Priority
                aktuellerThread.Priority = System.Threading.ThreadPriority.Highest
                fillFlexRekursiv(tvTreeView.Nodes.Item(0), parFillTreeViewHierarchie, Nothing, True)
                aktuellerThread.Priority = oldPrio
            End If
            setFlexSperrFarbe()
            ' AfterCollapse is detached while collapseAll and the restore of expanded rows run, so
            ' those programmatic collapses do not trigger it.
            RemoveHandler C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse
            collapseAll()
            ' anzTru counts the grouping levels present: Los, Bauteil, cost groups and elements.
            ' Tree.Show then expands the outline to that depth. For example, a net with Los and
            ' cost groups only gives 2.
            Dim anzTru As Integer = 0
            Dim bLos As Boolean = KoProjektAktuell.KoBKBNetAktuell.HasLos
            Dim bBaut As Boolean = KoProjektAktuell.KoBKBNetAktuell.HasBauteil
            Dim bKG As Boolean = KoProjektAktuell.KoBKBNetAktuell.HasKostengruppen
            Dim bBelements As Boolean = KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE
            If bLos Then
                anzTru += 1
            End If
            If bBaut Then
                anzTru += 1
            End If
            If bKG Then
                anzTru += 1
            End If
            If bBelements Then
                anzTru += 1
            End If
            C1FlexGridClassicDetail.Tree.Show(anzTru)
            ' Runs after Tree.Show so the rows remembered before the rebuild are opened on top of
            ' the default depth.
            setAufgeklappteZeilenRowData(colAufgeklappt, C1FlexGridClassicDetail)
            AddHandler C1FlexGridClassicDetail.AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse
            ' Redraw is switched on only for formatVisibleGridRegionFlexDetail, then off again
            ' while handlers are re-attached and the row is selected.
            C1FlexGridClassicDetail.Redraw = RedrawSettings.True
            formatVisibleGridRegionFlexDetail()
            C1FlexGridClassicDetail.Redraw = RedrawSettings.False
            AddHandler C1FlexGridClassicDetail.AfterRowColChange, AddressOf C1FlexGridClassicDetail_AfterRowColChange
            AddHandler C1FlexGridClassicDetail.BeforeRowColChange, AddressOf C1FlexGridClassicDetail_BeforeRowColChange
            Application.DoEvents()
            ' Row -1 clears the selection first. The target row is looked up by the key "D" plus
            ' the ID; for example, ID 17 gives "D17". Any result outside 1 to Rows-1, including a
            ' failed search, falls back to row 1.
            If C1FlexGridClassicDetail.Rows > 1 Then
                C1FlexGridClassicDetail.Row = -1
                If parPositionKoBKBNetDetail IsNot Nothing Then
                    Dim lZeile As Integer = C1FlexGridClassicDetail.FindRow("D" & parPositionKoBKBNetDetail.ID)
                    If lZeile > 0 And lZeile < C1FlexGridClassicDetail.Rows Then
                        Flex_MakeRowVisible(C1FlexGridClassicDetail, lZeile)
                        C1FlexGridClassicDetail.Row = lZeile
                    Else
                        C1FlexGridClassicDetail.Row = 1
                    End If
                Else
                    C1FlexGridClassicDetail.Row = 1
                End If
            End If
            C1FlexGridClassicDetail.Redraw = RedrawSettings.True
            PBFortschritt.Visible = False
            RibbonPBFortschritt.Visible = False
            ' The DIN summary grid is reset to two rows before it may be refilled below.
            Me.C1FlexGridClassicNachDINNR.Rows = 2
            Me.mnuZusfasGridEin.Enabled = True
            RibbonCheckBoxZusfassAnsichtFensterelemente.Enabled = True
            If bldgs Then
                mnuZusfasGridEin.Enabled = False
                RibbonCheckBoxZusfassAnsichtFensterelemente.Enabled = False
            End If
            ' The DIN summary grid is only filled when the estimate is not by elements, which
            ' matches the menu items being disabled above.
            If bldgs = False Then
                Dim xK As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.SummenNachDINKoBKBNetDetail
                fillFlexNachDINNR(xK)
                ' Column widths are auto-sized only when this stored setting comes back empty.
                If Calletra_Eintrag(GlobalAppName, "C1FlexGridClassicNachDINNRSpalten", "") = "" Then
                    FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicNachDINNR, 0, 0)
                End If
            End If
            ' The same applies to the detail grid. After auto-sizing, three cost columns get fixed
            ' widths.
            If Calletra_Eintrag(GlobalAppName, "C1FlexGridClassicDetailSpalten", "") = "" Then
                FlexNetSpaltenOptimierenAuchVergroessern(Me.C1FlexGridClassicDetail, 0, 0)
                'Schaetzung und Lücke zu breit
                Me.C1FlexGridClassicDetail.ColumnCollection("EP").Width = 70
                Me.C1FlexGridClassicDetail.ColumnCollection("GPSchaetz").Width = 85
                Me.C1FlexGridClassicDetail.ColumnCollection("GPBudget").Width = 85
            End If
            Dim sVGLSchaetzSpalten As String = KoProjektAktuell.KoBKBNetAktuell.VGLSchaetzSpalten
            Dim sNachLBoderDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            Dim brutto As Boolean = KoProjektAktuell.KoBKBNetAktuell.BruttoFlag
            ' Comparison projects were hidden at the start with an empty UUID to ignore. They are
            ' shown again only when the net lists estimate columns.
            If sVGLSchaetzSpalten.Trim <> "" Then
                ' einblenden SchätzSpalten
                vergleichsProjekteEinblenden(sVGLSchaetzSpalten, sNachLBoderDIN, brutto)
            End If
        End If

        ' The thread reference is kept in _FormatGridThread so the next fillFlex or
        ' setBOLD_GPBudgetOrGPSchaetz can abort it. IsBackground means it does not keep the
        ' process alive on exit.
        _FormatGridThread = New System.Threading.Thread(AddressOf doFormatFlexCompleteThread)
        _FormatGridThread.Priority = System.Threading.ThreadPriority.Highest
        _FormatGridThread.IsBackground = True
        _FormatGridThread.Start()
        AddHandler C1FlexGridClassicDetail.SelChange, AddressOf C1FlexGridClassicDetail_SelChange
        bDoNootTrigger_C1FlexGridClassicDetail_SelChange = False
    End Sub

    ''' <summary>
    ''' Row 0, the header, is skipped. Each expanded row's RowData text is stored as both item and
    ''' key. A duplicate key or a null RowData throws inside Add and is swallowed, so each key
    ''' appears once.
    ''' </summary>
    Private Function getAufgeklappteZeilenRowData(parFlex As C1FlexGridClassic) As Collection
        Dim lRetCol As New Collection
        With parFlex
            For i As Integer = 1 To .Rows - 1
                If .IsCollapsed(i) = False Then
                    Try
                        lRetCol.Add(.RowData(i).ToString, .RowData(i).ToString)

                    Catch ex As Exception

                    End Try
                End If
            Next
        End With
        Return lRetCol
    End Function

    ''' <summary>
    ''' This is the counterpart of getAufgeklappteZeilenRowData. Rows are matched by RowData key
    ''' rather than by index, so expansion survives a rebuild in which row positions change. Rows
    ''' with null RowData are skipped.
    ''' </summary>
    Private Sub setAufgeklappteZeilenRowData(parRowDataKeysColl As Collection, parFlex As C1FlexGridClassic)
        With parFlex
            For i As Integer = 1 To .Rows - 1
                If .RowData(i) IsNot Nothing AndAlso parRowDataKeysColl.Contains(.RowData(i).ToString) Then
                    Try
                        .IsCollapsed(i) = False

                    Catch ex As Exception

                    End Try
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns an empty string when there is no project or net. Otherwise it builds a pipe-joined
    ''' list: the Trt text for deleting values, "%", every Kenngroessen abbreviation, then every
    ''' dimension. For example, Kenngroesse BGF and dimension m2 give "|&lt;Trt text&gt;|%|BGF|m2".
    ''' </summary>
    Private Function getDimensionComboStr() As String
        If KoProjektAktuell Is Nothing Then
            Return ""
        End If
        If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            Return ""
        End If
        Dim str As String = ""
        str &= "|" & Trt("<WERTE LÖSCHEN>")
        str &= "|" & "%"
        For Each xK As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
            str &= "|" & xK.KoKenngroessenKuerzel
        Next
        For Each xD As cKoDimensionen In KoProjektAktuell.KoBKBNetAktuell.KoDimensionenCol
            str &= "|" & xD.Dimension
        Next
        Return str
    End Function

    ''' <summary>
    ''' For each data row, the larger of the GPGESCHAETZT and GPERRECHNET values is made bold and
    ''' the other plain. For example, 120 against 100 bolds GPGESCHAETZT. Equal values leave both
    ''' plain.
    ''' </summary>
    Private Sub setBOLD_GPGeschaetztOrGPErrechnet()
        With Me.C1FlexGridClassicDetail
            Dim bRD As Boolean = .Redraw
            Dim intColGPSchaetzIndex As Integer = .ColIndex("GPGESCHAETZT")
            Dim intColGPBudgetIndex As Integer = .ColIndex("GPERRECHNET")
            For xZ As Integer = 1 To .Rows - 1
                If .ValueMatrix(xZ, intColGPSchaetzIndex) > .ValueMatrix(xZ, intColGPBudgetIndex) Then
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPSchaetzIndex) = True
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPBudgetIndex) = False
                ElseIf .ValueMatrix(xZ, intColGPSchaetzIndex) < .ValueMatrix(xZ, intColGPBudgetIndex) Then
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPSchaetzIndex) = False
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPBudgetIndex) = True

                Else
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPSchaetzIndex) = False
                    .Cell(CellPropertySettings.flexcpFontBold, xZ, intColGPBudgetIndex) = False
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' An empty parRowsSepByKomma formats all data rows, and "NIXDA" formats none. Any other value
    ''' is read as comma-separated row indices. For each row, GPSCHAETZ is bold unless the parent's
    ''' Kennung is DINNR or FRENR. DIFFBUDGETSCHAETZ is always bold, red when above 0 and green
    ''' otherwise, including 0.
    ''' </summary>
    Private Sub setBOLD_GPBudgetOrGPSchaetz(parRowsSepByKomma As String, Optional parInThread As Boolean = False)

        If KoProjektAktuell Is Nothing Then
            Exit Sub
        End If

        If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            Exit Sub
        End If

        With Me.C1FlexGridClassicDetail
            Dim bRD As Boolean = .Redraw
            Dim bBudgetGesperrt As Boolean = KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt
            Dim lColSchaetz As Integer = .ColIndex("GPSCHAETZ")
            Dim lColBudget As Integer = .ColIndex("GPBUDGET")
            Dim lColDiffBudgetSchaetz As Integer = .ColIndex("DIFFBUDGETSCHAETZ")

            If parRowsSepByKomma = "" Then
                For xZ As Integer = 1 To .Rows - 1
                    ' In thread mode, a change in row count since the thread started means the
                    ' grid was rebuilt, so the format thread is aborted. Because xZ Mod 1 is
                    ' always 0, DoEvents runs on every row.
                    If parInThread Then
                        If _RowsOfGridAtStartThread <> .Rows Then
                            If _FormatGridThread.IsAlive Then
                                _FormatGridThread.Abort()
                            End If
                            _FormatGridThread = Nothing
                        End If
                        If xZ Mod 1 = 0 Then
                            Application.DoEvents()
                        End If
                    End If
                    ' The detail is found through the row's RowData key. Any exception, such as
                    ' null RowData or a key missing from the collection, skips only that row.
                    Try
                        Dim strRowKeyString As String = .RowData(xZ).ToString
                        Dim xD As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(strRowKeyString), cKoBKBNetDetail)
                        If xD IsNot Nothing Then
                            Dim xDParent As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetParent(xD)
                            If xDParent IsNot Nothing Then
                                If xDParent.Kennung = "DINNR" Or xDParent.Kennung = "FRENR" Then
                                    .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = False
                                Else
                                    .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = True
                                End If
                            Else
                                .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = True
                            End If
                            .Cell(CellPropertySettings.flexcpFontBold, xZ, lColDiffBudgetSchaetz) = True
                            If .ValueMatrix(xZ, lColDiffBudgetSchaetz) > 0 Then
                                .Cell(CellPropertySettings.flexcpForeColor, xZ, lColDiffBudgetSchaetz) = System.Drawing.Color.Red
                            Else
                                .Cell(CellPropertySettings.flexcpForeColor, xZ, lColDiffBudgetSchaetz) = System.Drawing.Color.Green
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                Next
            Else
                If parRowsSepByKomma.Trim = "NIXDA" Then
                    Exit Sub
                End If
                ' A trailing comma is removed before splitting, so "3,7," formats rows 3 and 7.
                ' Entries that do not parse as integers are skipped by TryParse.
                If parRowsSepByKomma.Trim.EndsWith(",") Then
                    parRowsSepByKomma = parRowsSepByKomma.Substring(0, parRowsSepByKomma.Length - 1)
                End If
                Dim xZ As Integer
                For Each xZS As String In parRowsSepByKomma.Split(","c)
                    If Integer.TryParse(xZS, xZ) Then

                        Try
                            Dim strRowKeyString As String = .RowData(xZ).ToString
                            Dim xD As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(strRowKeyString), cKoBKBNetDetail)
                            If xD IsNot Nothing Then
                                Dim xDParent As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.GetParent(xD)
                                If xDParent IsNot Nothing Then
                                    If xDParent.Kennung = "DINNR" Or xDParent.Kennung = "FRENR" Then
                                        .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = False
                                    Else
                                        .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = True
                                    End If
                                Else
                                    .Cell(CellPropertySettings.flexcpFontBold, xZ, lColSchaetz) = True
                                End If
                                .Cell(CellPropertySettings.flexcpFontBold, xZ, lColDiffBudgetSchaetz) = True
                                If .ValueMatrix(xZ, lColDiffBudgetSchaetz) > 0 Then
                                    .Cell(CellPropertySettings.flexcpForeColor, xZ, lColDiffBudgetSchaetz) = System.Drawing.Color.Red
                                Else
                                    .Cell(CellPropertySettings.flexcpForeColor, xZ, lColDiffBudgetSchaetz) = System.Drawing.Color.Green
                                End If
                            End If

                        Catch ex As Exception

                        End Try

                    End If
                Next

            End If
        End With
    End Sub

    Private Sub setSperrfarbeGPBudgetGPSchaetz()
    End Sub

    ''' <summary>
    ''' The Type of the root node's Tag is read once and used for every node. This assumes all Tags
    ''' in the tree share that type. An empty tree adds no rows.
    ''' </summary>
    Private Sub fillFlexByTreeAllgemein(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parTree As TreeView, parBisLevel As Integer)
        Dim xPositionCachType As Type
        If parTree.Nodes.Count > 0 Then
            xPositionCachType = parTree.Nodes(0).Tag.GetType
            fillFlexByTreeNodeAllgemeinRekursiv(parFlex, parTree.Nodes(0), xPositionCachType, parBisLevel)
        End If
    End Sub

    ''' <summary>
    ''' Nodes deeper than parBisLevel are skipped together with their whole subtree, and the tree is
    ''' walked depth-first in node order. For example, parBisLevel 1 adds the root and its direct
    ''' children only.
    ''' </summary>
    Private Sub fillFlexByTreeNodeAllgemeinRekursiv(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parNode As TreeNode, parType As Type, parBisLevel As Integer)
        If parNode.Level <= parBisLevel Then
            Dim xPositionCachType As Type = parType
            With parFlex
                Dim xObject As Object = parNode.Tag
                ' DoEvents runs for each node to keep the UI responsive during long fills.
                Application.DoEvents()

                ' Each node becomes a subtotal row whose outline level is the node level and whose
                ' RowData is the node name. That makes the rows usable by the grid's outline tree
                ' and by the RowData-based expand and restore.
                .Rows += 1
                .IsSubtotal(.Rows - 1) = True
                .RowOutlineLevel(.Rows - 1) = parNode.Level
                .RowData(.Rows - 1) = parNode.Name
                ' A column is filled only when its ColKey matches a public property name of the
                ' Tag type. A property value of Nothing leaves the cell empty.
                For i As Integer = 0 To .Cols - 1
                    Dim ColKey As String = .ColKey(i)
                    Dim xPositionPropInfo As System.Reflection.PropertyInfo = xPositionCachType.GetProperty(ColKey)
                    If xPositionPropInfo IsNot Nothing Then
                        Dim xWert As Object = xPositionPropInfo.GetValue(xObject, Nothing)
                        If xWert IsNot Nothing Then
                            .TextMatrix(.Rows - 1, i) = xWert.ToString
                        End If
                    End If
                Next
            End With

            For Each xNode As TreeNode In parNode.Nodes
                fillFlexByTreeNodeAllgemeinRekursiv(parFlex, xNode, parType, parBisLevel)
            Next
        End If

    End Sub


#End Region

End Class
