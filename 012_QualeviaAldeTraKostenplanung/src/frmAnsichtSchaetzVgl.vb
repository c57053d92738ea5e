' Shows a grid that compares the current cost estimate with other estimates the user selects, each
' with a budget column and an estimate column. On first show the form asks for projects and
' estimates. It leaves out any estimate whose lot or building-part structure differs from the
' current one. It merges the detail trees of the remaining estimates into one tree keyed by a path
' string. That tree, sorted by NodeSorter, becomes the outline rows of the grid, and the same path
' key then finds the row for each detail value. The current estimate's columns are moved next to
' the description column, and the grid feeds the status bar, type-ahead search, search dialog,
' print, export and clipboard actions.
Imports Qualevia.Allgemein.BPSearchDialogNET
Public Class frmAnsichtSchaetzVgl

    ''' <summary>
    ''' Estimate the comparison is built around; when it is Nothing the form closes as soon as it is
    ''' shown.
    ''' </summary>
    Private _KoBKBNet As cKoBKBNet = Nothing
    ''' <summary>
    ''' Parent project of _KoBKBNet, used for header and print text and to find this project's
    ''' columns by its ID.
    ''' </summary>
    Private _KoProjekt As cKoProjekt = Nothing

    ''' <summary>
    ''' Projects with their selected estimates as returned by the selection in the Shown handler;
    ''' each item is read as cKoProjekt.
    ''' </summary>
    Private locCollGewaehlteProsMitSchaetzungen As New Collection

    ''' <summary>
    ''' Grid the toolbar and menu actions work on, set in the Load handler only when TransForm
    ''' succeeds and an estimate was passed; while it is Nothing those actions do nothing.
    ''' </summary>
    Private _C1FlexGridUebersicht As C1.Win.C1FlexGrid.C1FlexGrid = Nothing

    ''' <summary>
    ''' Search dialog whose events are handled below; the reference is dropped when it raises
    ''' EndSearch.
    ''' </summary>
    Private WithEvents _SearchDialog As clsBPSearch = Nothing

    ''' <summary>
    ''' Stores the estimate and takes its project from KoProjektParent; if Nothing is passed, both
    ''' fields stay Nothing.
    ''' </summary>
    Public Sub New(ByVal parKoBKBNet As cKoBKBNet)
        MyBase.new()

        Me.InitializeComponent()

        _KoBKBNet = parKoBKBNet
        If _KoBKBNet IsNot Nothing Then
            _KoProjekt = parKoBKBNet.KoProjektParent
        End If
    End Sub

    ''' <summary>
    ''' Looks up a cost group head by name and returns it only when loading yields an ID above zero,
    ''' otherwise Nothing. Exceptions are caught and also give Nothing; a message box appears only
    ''' when bIstEntwicklungNET returns True.
    ''' </summary>
    Private Function getKoKostenGrpHead(ByVal parKostenGrpHeadName As String) As cKoKostenGrpHead
        Dim lReturnValue As cKoKostenGrpHead = Nothing
        Try
            Dim lKoKostenGrpHead As cKoKostenGrpHead

            lKoKostenGrpHead = New cKoKostenGrpHead
            lKoKostenGrpHead.Name = parKostenGrpHeadName
            lKoKostenGrpHead.Laden()
            If lKoKostenGrpHead.ID > 0 Then
                lReturnValue = lKoKostenGrpHead
            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("getKoKostenGrpHead: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "frmAnsichtScaetzVgl (KPL + ELE)")
            End If
        End Try

        Return lReturnValue
    End Function

    ''' <summary>
    ''' Stores the window position so LoadWindowPosKPL in the Load handler can restore it next time.
    ''' </summary>
    Private Sub frmAnsichtSchaetzVgl_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call SaveWindowPosKPL(Me)
    End Sub

    Private Sub frmAnsichtSchaetzVgl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call LoadWindowPosKPL(Me)

        ' Docking, title and the active-grid field are set only when TransForm returns True.
        If TransForm(Me, Nothing) Then
            'Hier sonstige Stringübersetzungen:

            Me.C1FlexGridClassicUebersicht.Dock = DockStyle.Fill

            ' Element-based estimates get the calculation comparison title and all others the
            ' estimate comparison title; the print subtitle makes the same split.
            If _KoBKBNet IsNot Nothing Then

                If _KoBKBNet.IsSchaetzungNachELEMENTE Then
                    Me.Text = Trt("Kalkulationsvergleich")
                Else
                    Me.Text = Trt("Schätzungsvergleich")
                End If

                Me._C1FlexGridUebersicht = Me.C1FlexGridClassicUebersicht

            End If
        End If
    End Sub

    ''' <summary>
    ''' Selection and filling run here rather than in Load, after the form has first been shown.
    ''' </summary>
    Private Sub frmAnsichtSchaetzVgl_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If _KoBKBNet Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        Dim lNachLBoderDIN As String = _KoBKBNet.NachLBoderDIN
        Dim lBKBNetID As Integer = _KoBKBNet.ID

        ' The form stays hidden while the selection runs and becomes visible again only if at
        ' least one project comes back; an empty result closes the form without filling anything.
        Me.Visible = False '09.07.2007
        ' The selection receives the current estimate's NachLBoderDIN value and ID and returns the
        ' chosen projects with their estimates.
        locCollGewaehlteProsMitSchaetzungen = modKoFunc.schaetzungsAuswahlGlobal("", "", False, lNachLBoderDIN, True, lBKBNetID)
        If locCollGewaehlteProsMitSchaetzungen.Count > 0 Then
            '09.07.2007
            If Me.Visible = False Then
                Me.Visible = True
            End If
            Call fillFlexGrid(locCollGewaehlteProsMitSchaetzungen)
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Resets the grid to three fixed header rows (row 0 project number, row 1 estimate name, row 2
    ''' column caption, as fillFlexVgl fills them), the fixed column, and the Nr and Bezeichnung
    ''' columns; estimate columns are appended later by fillFlexVgl.
    ''' </summary>
    Private Sub init_FlexVgl(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parCollOfProsMitSchaetzungen As Collection, ByVal parBKBNetIDsSepByKommaExcluding As String)
        With parFlex
            ' The row/column change handler is detached while rows and columns are rebuilt and
            ' attached again at the end, so the status bar handler does not run during the
            ' rebuild.
            RemoveHandler Me.C1FlexGridClassicUebersicht.AfterRowColChange, AddressOf C1FlexGridClassicUebersicht_AfterRowColChange

            .MergeCells = C1.Win.C1FlexGrid.Classic.MergeSettings.flexMergeFixedOnly
            ' Setting Rows to 0 first discards every existing row, so the three header rows start
            ' out empty.
            .Rows = 0
            .Rows = 3
            .FixedRows = 3

            .Cols = 1
            .FixedCols = 1
            ' Later code finds columns only through get_ColIndex on these keys, so FIXEDCOL, Nr
            ' and Bezeichnung must keep exactly these names.
            .set_ColKey(0, "FIXEDCOL")
            .set_ColWidth(.get_ColIndex("FIXEDCOL"), 25)

            Dim lRow As Integer

            lRow = 2
            .Cols = .Cols + 1
            .set_ColKey(.Cols - 1, "Nr")
            .set_TextMatrix(lRow, .Cols - 1, Trt("Nummer"))

            .Cols = .Cols + 1
            .set_ColKey(.Cols - 1, "Bezeichnung")
            .set_TextMatrix(lRow, .Cols - 1, Trt("Bezeichnung"))

            ' The outline tree is drawn in column 1, the Nr column;
            ' fillFlexByTreeNodeAllgemeinRekursiv sets the outline level of each row.
            .OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarSimpleLeaf
            .OutlineCol = 1
            .set_ColAlignment(.get_ColIndex("DINNummer"), C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter)

            AddHandler Me.C1FlexGridClassicUebersicht.AfterRowColChange, AddressOf C1FlexGridClassicUebersicht_AfterRowColChange
            ' MergeCells covers fixed cells only, so merging rows 0 and 1 lets each project number
            ' and estimate name span its budget and estimate pair, because fillFlexVgl writes the
            ' same text into both columns.
            .set_MergeRow(0, True)
            .set_MergeRow(1, True)
        End With
    End Sub

    ''' <summary>
    ''' Returns a new tree that combines the two inputs without changing either. With both Nothing
    ''' the result is Nothing. With one Nothing, the other is copied, stripped of position, root
    ''' element and heading nodes, and renamed to path keys. With both present, parTreeView1 is
    ''' copied as is and each root of parTreeView2 is merged into the copy, so parTreeView1 must
    ''' already be stripped and named, as the running tree in fillFlexVgl is after its first call.
    ''' </summary>
    Private Function mergeTreeViews(ByVal parTreeView1 As System.Windows.Forms.TreeView, ByVal parTreeView2 As System.Windows.Forms.TreeView) As System.Windows.Forms.TreeView
        Dim lReturnValue As System.Windows.Forms.TreeView = Nothing

        If parTreeView1 Is Nothing AndAlso parTreeView2 Is Nothing Then
            lReturnValue = Nothing
        Else
            If parTreeView1 Is Nothing AndAlso parTreeView2 IsNot Nothing Then
                lReturnValue = getCopyOfTreeView(parTreeView2)
                For Each lTreeNode As System.Windows.Forms.TreeNode In lReturnValue.Nodes
                    delNodes_FRENR_ELENR_FromTree(lTreeNode)
                Next

                For Each lTreeNode As System.Windows.Forms.TreeNode In lReturnValue.Nodes
                    setNodeNamesOfTreeNode(lTreeNode)
                Next
            End If
            If parTreeView2 Is Nothing AndAlso parTreeView1 IsNot Nothing Then
                lReturnValue = getCopyOfTreeView(parTreeView1)
                For Each lTreeNode As System.Windows.Forms.TreeNode In lReturnValue.Nodes
                    delNodes_FRENR_ELENR_FromTree(lTreeNode)
                Next

                For Each lTreeNode As System.Windows.Forms.TreeNode In lReturnValue.Nodes
                    setNodeNamesOfTreeNode(lTreeNode)
                Next
            End If

            ' A result from one of the one-sided cases is returned here; the merge below runs only
            ' when both trees exist.
            If lReturnValue IsNot Nothing Then
                Return lReturnValue
            End If

            lReturnValue = getCopyOfTreeView(parTreeView1)

            ' A Nothing target node makes mergeRekursiv search the whole copied tree for each root
            ' of the second tree.
            For Each lTreeNode1 As System.Windows.Forms.TreeNode In parTreeView2.Nodes
                Call mergeRekursiv(lReturnValue, Nothing, lTreeNode1)
            Next
        End If
        Return lReturnValue
    End Function

    ''' <summary>
    ''' Merges one source node into the target tree. If its key already exists, it descends into the
    ''' match so only missing branches are added. Otherwise the node is cloned in whole under the
    ''' given target node, or at the root when that node is Nothing. Every node is expected to carry
    ''' a cKoBKBNetDetail in Tag.
    ''' </summary>
    Private Sub mergeRekursiv(ByVal parZielTreeView As System.Windows.Forms.TreeView, ByVal parZielTreeViewNode As System.Windows.Forms.TreeNode, ByVal parNodeToMergeIn As System.Windows.Forms.TreeNode)
        Dim lKoBKBNetDetail As cKoBKBNetDetail = parNodeToMergeIn.Tag

        ' Position, root element and heading details are neither added nor descended into,
        ' matching what delNodes_FRENR_ELENR_FromTree removes from copied trees.
        If lKoBKBNetDetail.DetailIsPOSITION OrElse lKoBKBNetDetail.DetailIsROOTELEMENT OrElse lKoBKBNetDetail.DetailIsUEBERSCHRIFT Then
            'Hier NICHT mergen
        Else
            ' Key rule: an empty Pfad gives PRONR; otherwise the first ;-separated segment is
            ' dropped and Kennung__Nr is appended, e.g. Pfad A;B;C with Kennung X and Nr 12 gives
            ' B;C;X__12. The same rule is repeated in setNodeNamesOfTreeNode and fillFlexVgl, and
            ' all three must match or nodes will not merge and values will not find their rows.
            Dim lPfad As String = lKoBKBNetDetail.Pfad
            If lPfad = "" Then
                lPfad = "PRONR"
            Else
                Dim lPfadSplitted() As String = lPfad.Split(";")
                lPfad = ""
                For lj As Integer = 1 To lPfadSplitted.Length - 1
                    lPfad = lPfad & lPfadSplitted(lj) & ";"
                Next

                lPfad = lPfad & lKoBKBNetDetail.Kennung & "__" & lKoBKBNetDetail.Nr
            End If

            If lPfad <> "" Then
                ' es wird kein KoKostenGrp per BKBNetDetail gespeichert,
                ' andernfalls müßte gelten: If lKoBKBNetDetail.Kennung = cTeilLeistung.Kennung Then
                Dim lNodeAry() As System.Windows.Forms.TreeNode = Nothing
                ' Find with searchAllChildren True matches at any depth below the starting point,
                ' not just among direct children, and only the first hit is used.
                If parZielTreeViewNode Is Nothing Then
                    lNodeAry = parZielTreeView.Nodes.Find(lPfad, True)
                Else
                    lNodeAry = parZielTreeViewNode.Nodes.Find(lPfad, True)
                End If

                If lNodeAry Is Nothing OrElse lNodeAry.Length = 0 Then
                    ' The clone carries the whole source subtree, which is then stripped and
                    ' renamed so it follows the same rules as the nodes already in the target.
                    Dim lClonedNode As System.Windows.Forms.TreeNode = parNodeToMergeIn.Clone()
                    If parZielTreeViewNode Is Nothing Then
                        parZielTreeView.Nodes.Add(lClonedNode)
                    Else
                        parZielTreeViewNode.Nodes.Add(lClonedNode)
                    End If

                    Call delNodes_FRENR_ELENR_FromTree(lClonedNode)
                    Call setNodeNamesOfTreeNode(lClonedNode)

                Else
                    ' On a match only the source's children are merged, into the existing node,
                    ' which keeps its own Tag and name.
                    Dim lSamePathTreeNode As System.Windows.Forms.TreeNode = lNodeAry(0)
                    For Each lTreeNode As System.Windows.Forms.TreeNode In parNodeToMergeIn.Nodes
                        Call mergeRekursiv(parZielTreeView, lSamePathTreeNode, lTreeNode)
                    Next
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes position, root element and heading nodes from their parent; other nodes stay and
    ''' their children are checked in turn. A matching node without a parent, i.e. a root, is left
    ''' in place.
    ''' </summary>
    Private Sub delNodes_FRENR_ELENR_FromTree(ByVal parNode As System.Windows.Forms.TreeNode)

        If parNode IsNot Nothing Then
            Dim lKoBKBNetDetail As cKoBKBNetDetail = parNode.Tag

            If lKoBKBNetDetail.DetailIsPOSITION OrElse lKoBKBNetDetail.DetailIsROOTELEMENT OrElse lKoBKBNetDetail.DetailIsUEBERSCHRIFT Then
                Dim lParent As System.Windows.Forms.TreeNode = parNode.Parent

                If lParent IsNot Nothing Then
                    lParent.Nodes.Remove(parNode)
                End If
            Else
                For Each lTreeNode As System.Windows.Forms.TreeNode In parNode.Nodes
                    Call delNodes_FRENR_ELENR_FromTree(lTreeNode)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets each node's Name to its path key, which Nodes.Find in mergeRekursiv matches and
    ''' fillFlexByTreeNodeAllgemeinRekursiv stores as row data. A node without a Tag keeps its name,
    ''' and its subtree is not visited.
    ''' </summary>
    Private Sub setNodeNamesOfTreeNode(ByVal parNode As System.Windows.Forms.TreeNode)

        Dim lKoBKBNetDetail As cKoBKBNetDetail = parNode.Tag

        If lKoBKBNetDetail IsNot Nothing Then
            Dim lPfad As String = lKoBKBNetDetail.Pfad
            If lPfad = "" Then
                parNode.Name = "PRONR"
            Else
                ' The name is rebuilt from empty, so renaming an already named node gives the same
                ' key again.
                parNode.Name = ""
                Dim lPfadSplitted() As String = lPfad.Split(";")
                For lj As Integer = 1 To lPfadSplitted.Length - 1
                    parNode.Name = parNode.Name & lPfadSplitted(lj) & ";"
                Next
                parNode.Name = parNode.Name & lKoBKBNetDetail.Kennung & "__" & lKoBKBNetDetail.Nr
            End If

            For Each lTreeNode As System.Windows.Forms.TreeNode In parNode.Nodes
                Call setNodeNamesOfTreeNode(lTreeNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a new TreeView holding clones of the source's root nodes with their subtrees, so
    ''' later pruning and renaming change only the copy and not the estimate's own tree.
    ''' </summary>
    Private Function getCopyOfTreeView(ByVal parTreeViewQuelle As System.Windows.Forms.TreeView) As System.Windows.Forms.TreeView
        Dim lReturnValue As New System.Windows.Forms.TreeView

        For Each lTreeNodeQuelle As System.Windows.Forms.TreeNode In parTreeViewQuelle.Nodes
            lReturnValue.Nodes.Add(lTreeNodeQuelle.Clone())
        Next

        Return lReturnValue
    End Function

    ''' <summary>
    ''' Total number of estimates over all projects, excluded ones included; fillFlexVgl uses it as
    ''' the 100 percent value of its progress bar.
    ''' </summary>
    Private Function getAnzOfSchaetzungen(ByVal parCollOfKoProjekt As Collection) As Integer
        Dim lReturnValue As Integer = 0

        For Each lKoBKBNet As cKoProjekt In parCollOfKoProjekt
            lReturnValue = lReturnValue + lKoBKBNet.KoBKBNetCol.Count
        Next

        Return lReturnValue
    End Function

    ''' <summary>
    ''' Builds the comparison in three passes: columns plus the merged row tree, then one row per
    ''' tree node, then the detail values. Estimates whose ID appears in
    ''' parBKBNetIDsSepByKommaExcluding, a list such as ,7,12, are left out of every pass. The
    ''' current project's and current estimate's columns are then moved next to Bezeichnung. Unless
    ''' the setting asks for all budgets, every budget column except the current estimate's is
    ''' removed.
    ''' </summary>
    Private Sub fillFlexVgl(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parCollOfProsMitSchaetzungen As Collection, ByVal parOhneNullZeilen As Boolean, ByVal parBKBNetIDsSepByKommaExcluding As String)
        Dim lFirst As Boolean = True
        Dim lTree As System.Windows.Forms.TreeView = Nothing

        Call init_FlexVgl(parFlex, parCollOfProsMitSchaetzungen, parBKBNetIDsSepByKommaExcluding)

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        parFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone

        ' The setting is read with default 0. When it is False, only the first budget column
        ' created stays visible during the build, and only the current estimate's budget column
        ' remains at the end.
        Dim lBudgetSpalteFuerAlleSchaetzungen As Boolean = Bechwin_Eintrag(GlobalAppName, "BudgetSpalteFuerAlleSchaetzungen", 0)
        Dim lAnzSchaetzungen As Integer
        lAnzSchaetzungen = getAnzOfSchaetzungen(parCollOfProsMitSchaetzungen)

        If parCollOfProsMitSchaetzungen IsNot Nothing AndAlso parCollOfProsMitSchaetzungen IsNot Nothing Then
            Dim lCounter As Integer = 0

            'Je Chip Progressbar-Wert ermitteln und Grundwert setzen!!
            PBFortschritt.Visible = True
            Call SetStatusBarLabels(Trt("Spalten werden generiert"), "")

            ' Estimates in each project are walked from last to first, so their column pairs
            ' appear in reverse collection order.
            For Each lKoProjekt As cKoProjekt In parCollOfProsMitSchaetzungen
                For i As Integer = lKoProjekt.KoBKBNetCol.Count To 1 Step -1
                    Dim lKoBKBNet As cKoBKBNet
                    lKoBKBNet = lKoProjekt.KoBKBNetCol(i)

                    ' Wrapping the ID in commas avoids partial matches: against ,7,12, the ID 2
                    ' becomes ,2, and is not found, while 12 becomes ,12, and is. An empty list
                    ' excludes nothing.
                    Dim lKoBKBNetIDSepByComma As String = "," & lKoBKBNet.ID & ","
                    If parBKBNetIDsSepByKommaExcluding.Contains(lKoBKBNetIDSepByComma) = False Then
                        lCounter = lCounter + 1
                        ' The counter counts only included estimates while the divisor counts all
                        ' of them, so the bar can stop short of 100 here.
                        PBFortschritt.Value = (lCounter * 100) / lAnzSchaetzungen
                        Application.DoEvents()
                        ' Each included estimate's detail tree is merged into the running tree;
                        ' the first call starts from Nothing, so that first tree is copied,
                        ' stripped and renamed.
                        lTree = Me.mergeTreeViews(lTree, lKoBKBNet.TvDetailTree)

                        With parFlex
                            ' Each estimate gets a budget column and then an estimate column,
                            ' keyed GPBudget_ or GPSchaetz_ plus project ID and estimate ID, e.g.
                            ' GPSchaetz_4_17. Later passes find columns by these keys, and
                            ' isNullRow tests the GP prefix.
                            .Cols = .Cols + 1

                            '10.06.2008
                            .set_ColKey(.Cols - 1, "GPBudget_" & lKoProjekt.ID & "_" & lKoBKBNet.ID)
                            .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                            .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"
                            ' With the setting off, every budget column after the very first is
                            ' hidden at creation.
                            If lFirst = False And lBudgetSpalteFuerAlleSchaetzungen = False Then
                                .set_ColHidden(.Cols - 1, True)
                            End If

                            .Cols = .Cols + 1
                            '10.06.2008
                            .set_ColKey(.Cols - 1, "GPSchaetz_" & lKoProjekt.ID & "_" & lKoBKBNet.ID)
                            .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                            .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"

                            ' Both columns of a pair get the same project number and estimate
                            ' name, so the merge of rows 0 and 1 joins them.
                            .set_TextMatrix(0, .Cols - 1, lKoProjekt.ProNr)
                            .set_TextMatrix(0, .Cols - 2, lKoProjekt.ProNr)
                            .set_TextMatrix(1, .Cols - 1, lKoBKBNet.Bezeichnung)
                            .set_TextMatrix(1, .Cols - 2, lKoBKBNet.Bezeichnung)
                            .set_TextMatrix(2, .Cols - 1, Trt("Schätzwert"))

                            ' A non-zero phase replaces the estimate caption. The default is Phase
                            ' n. If the project has that phase, its customer name is used instead,
                            ' or the text from SetLPH2KPLPhasenBez when customer and standard
                            ' names are equal.
                            If lKoBKBNet.Phase <> 0 Then
                                Dim lSpaltenKopf As String = Trt("Phase") & " " & lKoBKBNet.Phase

                                With lKoProjekt
                                    For Each lKPLPhase As cBaseKPLPhase In .CollOfKPLPhasen
                                        If lKPLPhase.Phase = lKoBKBNet.Phase Then
                                            If lKPLPhase.PhasenameKunde = lKPLPhase.PhasenameStandard Then
                                                lSpaltenKopf = SetLPH2KPLPhasenBez(lKPLPhase.PhasenameKunde, lKPLPhase.Phase)
                                            Else
                                                lSpaltenKopf = lKPLPhase.PhasenameKunde
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End With

                                .set_TextMatrix(2, .Cols - 1, lSpaltenKopf)
                            End If

                            .set_TextMatrix(2, .Cols - 2, Trt("Budget"))

                        End With
                        lFirst = False
                    End If
                Next
                ' Header alignment is reapplied after each project: row 0 centred, row 1 left, and
                ' row 2 right from column 3 on, so the Nr and Bezeichnung captions are not
                ' changed.
                parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 0, 1, 0, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
                parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 1, 1, 1, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter)
                parFlex.set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 2, 3, 2, parFlex.Cols - 1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter)

            Next

            ' NodeSorter orders the siblings at every level before rows are generated, so the grid
            ' row order follows it.
            lTree.TreeViewNodeSorter = New NodeSorter
            lTree.Sort()

            PBFortschritt.Value = 0
            Call SetStatusBarLabels(Trt("Zeilen werden generiert"), "")

            ' The node count becomes the 100 percent value of the progress bar while rows are
            ' generated.
            Dim lAnzOfNodes As Integer = Me.getAnzOfNodes(lTree)

            ' Rows are added for nodes down to level 100, each carrying its path key as row data
            ' for FindRow below.
            Call fillFlexByTreeAllgemein(parFlex, lTree, 100, lAnzOfNodes)

            PBFortschritt.Value = 0
            Call SetStatusBarLabels(Trt("Spalten werden mit Daten gefüllt"), "")

            With parFlex
                ' The first data row holds the tree's first root node and is relabelled as the
                ' total row; the null-row removal below stops above it, so this row always stays.
                .set_TextMatrix(.FixedRows, .get_ColIndex("Nr"), Trt("SUMME"))
                .set_TextMatrix(.FixedRows, .get_ColIndex("Bezeichnung"), "")
                lCounter = 0
                Dim leProjekt As cKoProjekt
                leProjekt = Nothing

                ' This pass visits every estimate again, excluded ones included so the progress
                ' count matches its divisor, but writes values only for included estimates.
                For Each leProjekt In parCollOfProsMitSchaetzungen
                    For Each lBKBNet As cKoBKBNet In leProjekt.KoBKBNetCol
                        lCounter = lCounter + 1
                        PBFortschritt.Value = (lCounter * 100) / lAnzSchaetzungen
                        Application.DoEvents()
                        Dim lKoBKBNetIDSepByComma As String = "," & lBKBNet.ID & ","
                        If parBKBNetIDsSepByKommaExcluding.Contains(lKoBKBNetIDSepByComma) = False Then
                            Dim lKeySchaetz As String = "GPSchaetz_" & leProjekt.ID & "_" & lBKBNet.ID
                            Dim lBKBNetIDColSchaetz As Integer = .get_ColIndex(lKeySchaetz)
                            Dim lKeyBudget As String = "GPBudget_" & leProjekt.ID & "_" & lBKBNet.ID
                            Dim lBKBNetIDColBudget As Integer = .get_ColIndex(lKeyBudget)

                            Dim lRow As Integer = -1
                            ' Each detail's key is built by the same rule as in mergeRekursiv and
                            ' setNodeNamesOfTreeNode and looked up among the row data; position,
                            ' root element and heading details are skipped.
                            For Each lDetail As cKoBKBNetDetail In lBKBNet.KoBKBNetDetailCol.Values
                                If lDetail.DetailIsPOSITION OrElse lDetail.DetailIsROOTELEMENT OrElse lDetail.DetailIsUEBERSCHRIFT Then
                                Else
                                    Dim lNewKey As String = lDetail.Pfad
                                    If lNewKey = "" Then
                                        lNewKey = "PRONR"
                                    Else
                                        Dim lPfadSplitted() As String = lNewKey.Split(";")
                                        lNewKey = ""
                                        For lj As Integer = 1 To lPfadSplitted.Length - 1
                                            lNewKey = lNewKey & lPfadSplitted(lj) & ";"
                                        Next

                                        lNewKey = lNewKey & lDetail.Kennung & "__" & lDetail.Nr
                                    End If

                                    lRow = parFlex.FindRow(lNewKey)
                                    ' Only data rows are written; a result outside FixedRows to
                                    ' Rows - 1, as when no row has the key, writes nothing.
                                    If lRow >= .FixedRows AndAlso lRow <= (.Rows - 1) Then
                                        ' Both values are written as text in the same
                                        ' #,###,###,##0.00 format the columns were given.
                                        .set_TextMatrix(lRow, lBKBNetIDColSchaetz, lDetail.GPSchaetz.ToString("#,###,###,##0.00"))
                                        .set_TextMatrix(lRow, lBKBNetIDColBudget, lDetail.GPBudget.ToString("#,###,###,##0.00"))
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next

                If parOhneNullZeilen Then
                    ' Rows are checked bottom-up, so removing one does not shift the rows still to
                    ' be checked; the loop ends at FixedRows + 1, leaving the total row.
                    For i As Integer = .Rows - 1 To .FixedRows + 1 Step -1
                        If isNullRow(parFlex, i) = True Then
                            .RemoveItem(i)
                        End If
                    Next
                End If

                ' Sperrfärben LeistungsverzeichnisPositionen bei alternierender Farbe bei Schätzvergleich
                Dim lEntsperrFarbeFlexAlternate As Color = ModC1FlexNetC.entsperrFarbeFlexAlternate
                ' Each budget column and the estimate column to its right share one background
                ' colour, alternating per pair: the first pair gets entsperrFarbeFlexAlternate,
                ' the second sperrFarbeFlex, the third the alternate colour again.
                For ix As Integer = 0 To .Cols - 1
                    Dim lKey As String = .get_ColKey(ix)
                    If lKey.Contains("GPBudget") Then
                        .set_Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, .FixedRows, ix, .Rows - 1, ix + 1, lEntsperrFarbeFlexAlternate)
                        If lEntsperrFarbeFlexAlternate.Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                            lEntsperrFarbeFlexAlternate = ModC1FlexNetC.entsperrFarbeFlexAlternate
                        Else
                            lEntsperrFarbeFlexAlternate = ModC1FlexNetC.sperrFarbeFlex
                        End If
                    End If
                Next
            End With

        End If

        With parFlex
            'Nur aktuelle Schätzung
            Dim lColIdx As Integer = .Cols - 1
            Dim lAktuelleGefunden As Boolean = False
            For ix As Integer = .Cols - 1 To .FixedCols + .get_ColIndex("Bezeichnung") Step -1
                Dim lKeyBudget As String = "GPBudget_" & _KoProjekt.ID.ToString() & "_"
                Dim lKeySchaetz As String = "GPSchaetz_" & _KoProjekt.ID.ToString() & "_"

                Dim lKey As String = .get_ColKey(lColIdx)
                If lKey.StartsWith(lKeyBudget) Then
                    If .get_ColHidden(lColIdx) Then
                        .set_ColHidden(lColIdx, False)
                    End If
                End If
                If lKey.StartsWith(lKeyBudget) OrElse lKey.StartsWith(lKeySchaetz) Then
                    If lAktuelleGefunden = False Then
                        lAktuelleGefunden = True
                    End If
                    .ColumnCollection(lColIdx).Move(.get_ColIndex("Bezeichnung") + 1)
                Else
                    If lAktuelleGefunden Then
                        Exit For
                    End If
                    lColIdx = lColIdx - 1
                End If
            Next

            'Aktuelle Schätzung links neben Bezeichnung:
            Dim lFirstCount As Integer = 0
            ' Second pass does the same for the exact two columns of the current estimate and
            ' stops after two moves. The estimate column is met first and moved, then the budget
            ' column is moved in front of it, giving the order Bezeichnung, budget, estimate.
            lColIdx = .Cols - 1
            For ix As Integer = .Cols - 1 To .FixedCols + 1 Step -1
                Dim lKeyBudget As String = "GPBudget_" & _KoProjekt.ID.ToString() & "_" & _KoBKBNet.ID.ToString()
                Dim lKeySchaetz As String = "GPSchaetz_" & _KoProjekt.ID.ToString() & "_" & _KoBKBNet.ID.ToString()
                Dim lKey As String = .get_ColKey(lColIdx)

                If lKey = lKeyBudget OrElse lKey = lKeySchaetz Then
                    If lFirstCount >= 2 Then
                        Exit For
                    Else
                        lFirstCount = lFirstCount + 1
                        .ColumnCollection(lColIdx).Move(.get_ColIndex("Bezeichnung") + 1)
                    End If
                Else
                    If lFirstCount >= 2 Then
                        Exit For
                    End If
                    lColIdx = lColIdx - 1
                End If
            Next

            ' With the setting off, every budget column from two columns right of Bezeichnung
            ' onward is hidden, leaving only the current estimate's budget at Bezeichnung + 1
            ' visible.
            If lBudgetSpalteFuerAlleSchaetzungen = False Then
                For ix As Integer = .Cols - 1 To .get_ColIndex("Bezeichnung") + 2 Step -1
                    If .get_ColKey(ix).StartsWith("GPBudget_") Then
                        If .get_ColHidden(ix) = False Then
                            .set_ColHidden(ix, True)
                        End If
                    End If
                Next
            End If
        End With

        ' Hidden budget columns are then moved to the end and dropped by shrinking Cols, so they
        ' are gone from the grid and therefore also from the XML copies used for print, export and
        ' clipboard.
        If lBudgetSpalteFuerAlleSchaetzungen = False Then
            With parFlex
                For ix As Integer = .Cols - 1 To 1 Step -1
                    If .get_ColKey(ix).Contains("GPBudget") AndAlso .get_ColHidden(ix) Then
                        .ColumnCollection(ix).Move(.Cols - 1)
                        .Cols = .Cols - 1
                    End If
                Next
            End With
        End If

        ModC1FlexNetC.FlexNetSpaltenOptimierenAuchVergroessern(parFlex, 0, 0)

        parFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect

        Me.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Counts every node at every depth and serves as the progress total for row generation.
    ''' </summary>
    Private Function getAnzOfNodes(ByVal parTreeView As System.Windows.Forms.TreeView) As Integer
        Dim lReturnValue As Integer = 0

        For Each lNode As System.Windows.Forms.TreeNode In parTreeView.Nodes
            Call countNodes(lNode, lReturnValue)
        Next

        Return lReturnValue
    End Function

    ''' <summary>
    ''' Adds one for this node, then recurses into its children, accumulating through the ByRef
    ''' counter.
    ''' </summary>
    Private Sub countNodes(ByVal parTreeNode As System.Windows.Forms.TreeNode, ByRef parCounter As Integer)
        parCounter = parCounter + 1
        If parTreeNode.Nodes IsNot Nothing Then
            For Each lNode As System.Windows.Forms.TreeNode In parTreeNode.Nodes
                Call countNodes(lNode, parCounter)
            Next
        End If

    End Sub

    ''' <summary>
    ''' A row counts as null when every column whose key starts with GP, budget and estimate alike,
    ''' holds zero; the first non-zero value ends the check. A grid without GP columns reports every
    ''' row as null.
    ''' </summary>
    Private Function isNullRow(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parRow As Integer) As Boolean
        Dim lReturnValue As Boolean = True


        With parFlex

            For lCol As Integer = .FixedCols To .Cols - 1
                If .get_ColKey(lCol).StartsWith("GP") Then
                    If CDec(.get_ValueMatrix(parRow, lCol)) <> 0D Then
                        lReturnValue = False
                        Exit For
                    End If
                End If
            Next
        End With

        Return lReturnValue
    End Function

    ''' <summary>
    ''' Adds one grid row per node in depth-first pre-order, so each row is directly followed by its
    ''' descendants and the outline levels line up. Each row is a subtotal row at the node's tree
    ''' level, with the node's Name, the path key, as row data. Nodes deeper than parBisLevel are
    ''' skipped together with their children.
    ''' </summary>
    Private Sub fillFlexByTreeNodeAllgemeinRekursiv(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parNode As System.Windows.Forms.TreeNode, ByVal parType As System.Type, ByVal parBisLevel As Integer, ByVal parPEFortschritt100 As Integer)

        ' The Static counter keeps its value across calls, including the recursive ones, and
        ' drives the progress bar.
        Static lCounter As Integer = 0

        If parNode.Level <= parBisLevel Then

            With parFlex
                Dim lObj As Object = parNode.Tag

                lCounter = lCounter + 1
                PBFortschritt.Value = (lCounter * 100) / parPEFortschritt100
                Application.DoEvents()

                .Rows = .Rows + 1
                .set_IsSubtotal(.Rows - 1, True)
                .set_RowOutlineLevel(.Rows - 1, CShort(parNode.Level))
                .set_RowData(.Rows - 1, parNode.Name)

                ' A column whose key equals a public property name of parType is filled from that
                ' property of the node's Tag; columns whose key matches no property stay empty
                ' here.
                For i As Integer = 0 To .Cols - 1
                    Dim lKey As String = .get_ColKey(i)
                    Dim lProperty As Reflection.PropertyInfo = parType.GetProperty(lKey)

                    If lProperty IsNot Nothing Then
                        Dim lValue As Object = lProperty.GetValue(lObj, Nothing)
                        If lValue IsNot Nothing Then
                            .set_TextMatrix(.Rows - 1, i, lValue.ToString)
                        End If
                    End If
                Next

                For Each lSubNode As System.Windows.Forms.TreeNode In parNode.Nodes
                    Call fillFlexByTreeNodeAllgemeinRekursiv(parFlex, lSubNode, parType, parBisLevel, parPEFortschritt100)
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Only the first root node and its subtree are written, and the type of that node's Tag is
    ''' used for every node; an empty tree adds no rows.
    ''' </summary>
    Private Sub fillFlexByTreeAllgemein(ByVal parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parTree As System.Windows.Forms.TreeView, ByVal parBisLevel As Integer, ByVal parPEFortschritt100 As Integer)

        If parTree.Nodes.Count > 0 Then
            Dim lType As System.Type = parTree.Nodes(0).Tag.GetType

            Call fillFlexByTreeNodeAllgemeinRekursiv(parFlex, parTree.Nodes(0), lType, parBisLevel, parPEFortschritt100)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the two status labels depending on whether their text is empty and sizes the
    ''' detail label to the free width. Example: a status bar 800 wide, a visible progress bar 150
    ''' wide and a shown position label 100 wide leave 800 - (20 + 150) - 100 = 530 for the detail
    ''' label.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBPositionText As String)

        Dim lBorderWidth As Integer = 20

        If Me.PBFortschritt.Visible Then
            lBorderWidth = lBorderWidth + Me.PBFortschritt.Width
        End If

        If parLBAktDetailAnzeigeText <> "" Then
            Me.LBAktDetailAnzeige.Visible = True
            Me.LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
            Me.LBAktDetailAnzeige.Width = StatusBar.Width - lBorderWidth
        Else
            Me.LBAktDetailAnzeige.Visible = False
            Me.LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        End If

        If parLBPositionText <> "" Then
            Me.LBPosition.Visible = True
            Me.LBPosition.Text = parLBPositionText
            Me.LBAktDetailAnzeige.Width = Me.LBAktDetailAnzeige.Width - Me.LBPosition.Width

        Else
            Me.LBPosition.Visible = False
            Me.LBPosition.Text = parLBPositionText
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the status text on resize so the label widths follow the new status bar width. The
    ''' position text is the current data row over the number of data rows: with 3 fixed rows, 13
    ''' rows and Row 3 it reads 1 / 10.
    ''' </summary>
    Private Sub frmAnsichtSchaetzVgl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim lFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        lFlex = Me.C1FlexGridClassicUebersicht
        Dim lLBAktDetailAnzeigeText As String = lFlex.get_TextMatrix(lFlex.Row, lFlex.get_ColIndex("Nr")) & "   " & lFlex.get_TextMatrix(lFlex.Row, lFlex.get_ColIndex("Bezeichnung"))
        Dim lLBPositionText As String = lFlex.Row - lFlex.FixedRows + 1 & " / " & lFlex.Rows - 1 - lFlex.FixedRows + 1

        Call SetStatusBarLabels(lLBAktDetailAnzeigeText, lLBPositionText)

    End Sub

    Private Function getAktiveFlex() As C1.Win.C1FlexGrid.C1FlexGrid

        Return _C1FlexGridUebersicht

    End Function

    ''' <summary>
    ''' Collapses the outline so only level 0 rows show.
    ''' </summary>
    Private Sub TSMIZuklappen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMIZuklappen.Click
        Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = getAktiveFlex()

        If lFlex IsNot Nothing Then
            lFlex.Tree.Show(0)
        End If

    End Sub

    Private Sub TSBCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Printing works on a copy: the grid is written to a temporary XML file and read into a new
    ''' classic grid, so setting Row to -1 and the print routine leave the displayed grid untouched.
    ''' An export file name built from the project folder, the current project number and the window
    ''' title is passed only when a project folder is found.
    ''' </summary>
    Private Sub TSBSchnelldruck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBSchnelldruck.Click

        Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = getAktiveFlex()

        If lFlex IsNot Nothing Then
            Dim lTempFileName As String = GetTempFileName("")

            Call lFlex.WriteXml(lTempFileName)

            Dim lFlexTempControl As New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
            Call lFlexTempControl.ReadXml(lTempFileName)

            Dim lFileFlexSpezialExport As String = ""

            Dim lLFPSpezAuswahlProjektDir As String = getProjektDirOfKoProjektAktuell()
            If lLFPSpezAuswahlProjektDir <> "" Then
                lFileFlexSpezialExport = lLFPSpezAuswahlProjektDir & "\" & KoProjektAktuell.ProNr & "_" & Me.Text
            End If

            Dim lSubTitle As String = ""

            ' The subtitle names the NachLBoderDIN value for element-based estimates and the
            ' estimate name otherwise, followed by project number and name.
            If _KoBKBNet.IsSchaetzungNachELEMENTE Then
                lSubTitle = Trt("Kalkulationsvergleich") & ": '" & _KoBKBNet.NachLBoderDIN & "' " & vbCrLf & Trt("Projekt: ") & _KoProjekt.ProNr & "   " & _KoProjekt.ProBez
            Else
                lSubTitle = Trt("Schätzungsvergleich") & ": '" & _KoBKBNet.Bezeichnung & "' " & vbCrLf & Trt("Projekt: ") & _KoProjekt.ProNr & "   " & _KoProjekt.ProBez
            End If

            lFlexTempControl.Row = -1
            Call C1FlexSchnelldruck(Me, lFlexTempControl, lSubTitle, "", lFileFlexSpezialExport, "", "")

        End If
    End Sub
    Private Sub mnuAbbrechenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbbrechenToolStripMenuItem.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Print preview goes through the same path as quick print.
    ''' </summary>
    Private Sub mnuDruckvorschauToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDruckvorschauToolStripMenuItem.Click
        Call TSBSchnelldruck_Click(sender, e)

    End Sub


    ''' <summary>
    ''' Export uses the same XML copy of the grid and passes the window title as the export name.
    ''' </summary>
    Private Sub mnuExportierenNachToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportierenNachToolStripMenuItem.Click
        Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = getAktiveFlex()

        If lFlex IsNot Nothing Then
            Dim lTempFileName As String = GetTempFileName("")

            Call lFlex.WriteXml(lTempFileName)

            Dim lFlexTempControl As New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
            Call lFlexTempControl.ReadXml(lTempFileName)

            Dim lLFPSpezAuswahlProjektDir As String = getProjektDirOfKoProjektAktuell()

            Dim lFlexName As String = Me.Text
            C1FlexExportieren(Me, lFlexTempControl, lLFPSpezAuswahlProjektDir, lFlexName, "")

        End If

    End Sub
    ''' <summary>
    ''' Copies all cells of an XML copy, header rows included, as text; the clipboard is changed
    ''' only when that text is not blank.
    ''' </summary>
    Private Sub TSBCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCopyToClipboard.Click
        Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = getAktiveFlex()

        If lFlex IsNot Nothing Then
            Dim lTempFileName As String = GetTempFileName("")

            Call lFlex.WriteXml(lTempFileName)

            Dim lFlexTempControl As New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
            Call lFlexTempControl.ReadXml(lTempFileName)
            lFlexTempControl.Select(0, 0, lFlexTempControl.Rows - 1, lFlexTempControl.Cols - 1)
            Dim lText As String = ModC1FlexNetC.Flex_2_Clip(lFlexTempControl)
            If lText.Trim <> "" Then
                Clipboard.Clear()
                Clipboard.SetText(lText)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads every selected estimate and compares its lot and building-part flags with the current
    ''' estimate's. Any mismatch puts the estimate's ID on the exclusion list and adds its project
    ''' and name to a message shown once before filling. The list is built as 7,12, and then
    ''' prefixed with a comma to ,7,12, so fillFlexVgl can test for ,ID,.
    ''' </summary>
    Private Sub fillFlexGrid(ByVal parCollOfProsMitSchaetzungen As Collection)

        Me.Cursor = Cursors.WaitCursor
        Dim lHasLos As Boolean = _KoBKBNet.HasLos
        Dim lHasBauteil As Boolean = _KoBKBNet.HasBauteil
        Dim lExcludingBKBNetIDs As String = ""
        Dim lInfoOnExcluding As String = ""
        Dim lBKBNetOrKalkul As String = "Schätzungen"
        If _KoBKBNet.IsSchaetzungNachELEMENTE Then
            lBKBNetOrKalkul = "Kalkulationen"
        End If
        Dim lNachLBoderDINOrSchaetzung As String = "Schätzung"
        If _KoBKBNet.IsSchaetzungNachELEMENTE Then
            lNachLBoderDINOrSchaetzung = "Kalkulation"
        End If
        lInfoOnExcluding = "Folgende " & lBKBNetOrKalkul & " weisen eine andere Struktur als die aktuelle auf."
        lInfoOnExcluding = Trt(lInfoOnExcluding) & vbCrLf
        lInfoOnExcluding = lInfoOnExcluding & Trt("Diese werden nicht in den Vergleich mit einbezogen.") & vbCrLf & vbCrLf

        For Each lKoProjekt As cKoProjekt In parCollOfProsMitSchaetzungen
            For Each lKoBKBNet As cKoBKBNet In lKoProjekt.KoBKBNetCol
                If lKoBKBNet IsNot Nothing Then
                    ' Laden is called on each candidate before its flags are read.
                    lKoBKBNet.Laden()
                    Dim lHasLos_Kandidaten As Boolean = lKoBKBNet.HasLos
                    Dim lHasBauteil_Kandidaten As Boolean = lKoBKBNet.HasBauteil
                    If lHasLos <> lHasLos_Kandidaten OrElse lHasBauteil <> lHasBauteil_Kandidaten Then
                        lExcludingBKBNetIDs = lExcludingBKBNetIDs & lKoBKBNet.ID & ","
                        lInfoOnExcluding = lInfoOnExcluding & Trt("Projekt: ") & lKoProjekt.ProNr & "   " & lKoProjekt.ProBez & "; " & Trt(lNachLBoderDINOrSchaetzung) & ": '" & lKoBKBNet.Bezeichnung & "'" & vbCrLf
                    End If
                End If
            Next
        Next
        If lExcludingBKBNetIDs <> "" Then
            Me.Cursor = Cursors.Default
            MsgBox(lInfoOnExcluding, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Vergleich"))
            lExcludingBKBNetIDs = "," & lExcludingBKBNetIDs
        End If

        ' Zero rows are always removed in this view.
        Dim lOhneNullZeilen As Boolean = True

        Call fillFlexVgl(Me.C1FlexGridClassicUebersicht, parCollOfProsMitSchaetzungen, lOhneNullZeilen, lExcludingBKBNetIDs)
        PBFortschritt.Visible = False
        '10.06.2008
        Me.C1FlexGridClassicUebersicht.Row = -1
        Me.C1FlexGridClassicUebersicht.Row = Me.C1FlexGridClassicUebersicht.FixedRows

    End Sub
    ''' <summary>
    ''' A column change clears the type-ahead buffer, so text typed in one column does not carry
    ''' over to the next; the status text is then rebuilt as in the Resize handler.
    ''' </summary>
    Private Sub C1FlexGridClassicUebersicht_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGridClassicUebersicht.AfterRowColChange
        Dim lFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = Me.C1FlexGridClassicUebersicht

        If e.NewRange.c1 <> e.OldRange.c1 Then
            clsSearchInFlexC.ClearBuffer()
        End If

        Dim lLBAktDetailAnzeigeText As String = lFlex.get_TextMatrix(lFlex.Row, lFlex.get_ColIndex("Nr")) & "   " & lFlex.get_TextMatrix(lFlex.Row, lFlex.get_ColIndex("Bezeichnung"))
        Dim lLBPositionText As String = lFlex.Row - lFlex.FixedRows + 1 & " / " & lFlex.Rows - 1 - lFlex.FixedRows + 1

        Call SetStatusBarLabels(lLBAktDetailAnzeigeText, lLBPositionText)

    End Sub

    ''' <summary>
    ''' Entering the grid points the shared type-ahead search at this grid, clears its buffer and
    ''' starts its timer; Leave stops the timer.
    ''' </summary>
    Private Sub C1FlexGridClassicUebersicht_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridClassicUebersicht.Enter
        clsSearchInFlexC.FlexGridClassic = Me.C1FlexGridClassicUebersicht
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub
    Private Sub C1FlexGridClassicUebersicht_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridClassicUebersicht.Leave
        clsSearchInFlexC.EndTimer()
    End Sub
    ''' <summary>
    ''' Each typed character extends the search buffer, and a hit above row 0 becomes the current
    ''' row and is made visible.
    ''' </summary>
    Private Sub C1FlexGridClassicUebersicht_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles C1FlexGridClassicUebersicht.KeyPress
        Dim lRow As Integer
        clsSearchInFlexC.Buffer = clsSearchInFlexC.Buffer & e.KeyChar
        lRow = clsSearchInFlexC.Search(False)

        With Me.C1FlexGridClassicUebersicht
            If lRow > 0 Then
                .Row = lRow
                Call Flex_MakeRowVisible(Me.C1FlexGridClassicUebersicht, .Row)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The search dialog is reopened on focus only while an instance is held in _SearchDialog.
    ''' </summary>
    Private Sub C1FlexGridClassicUebersicht_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridClassicUebersicht.GotFocus


        If _SearchDialog IsNot Nothing Then
            _SearchDialog.ShowSearchDialog(Me, _
                                           Me.C1FlexGridClassicUebersicht, "", "", "", _
                                           True, True, True, True, EnumMatchTyp.freierText, 0, True)
        End If
    End Sub

    ''' <summary>
    ''' Dropping the reference keeps the focus handler from reopening the dialog.
    ''' </summary>
    Private Sub _SearchDialog_EndSearch() Handles _SearchDialog.EndSearch
        _SearchDialog = Nothing
    End Sub

    ''' <summary>
    ''' Selects every reported row in row selection mode, expanding its ancestor nodes first, then
    ''' reports the count; an empty or missing result shows a message instead.
    ''' </summary>
    Private Sub _SearchDialog_PressedAlleMarkieren(ByVal parNewRowDataBzwNodeNameBzwRowIdx() As FoundInfo) Handles _SearchDialog.PressedAlleMarkieren
        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing OrElse parNewRowDataBzwNodeNameBzwRowIdx.Length < 1 Then
            MsgBox(Trt("Keine Übereistimmungen mit den aktuellen Suchkriterien gefunden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Alles ersetzen"))
        Else
            If Me._SearchDialog IsNot Nothing Then
                Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = Me._SearchDialog.FlexForSearch
                If lFlex IsNot Nothing Then
                    Dim lFlexC1 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = lFlex
                    Dim lCounter As Integer = 0

                    For Each lFoundInfo As FoundInfo In parNewRowDataBzwNodeNameBzwRowIdx
                        Dim lFlexRowIdx As Integer = lFoundInfo.FlexRowIdx
                        Dim lFlexCol As Integer = lFoundInfo.FlexCol

                        lCounter = lCounter + 1
                        Call FlexNew_MakeRowVisible(lFlex, lFlexRowIdx)
                        lFlex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                        lFlex.Rows(lFlexRowIdx).Selected = True
                    Next

                    If lCounter > 0 Then
                        MsgBox(Trt("Anzahl der markiereten Zeilen: ") & lCounter, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Alles Markieren"))
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expands every ancestor outline node of the given row by following parent links up to the
    ''' top, so a row inside collapsed groups becomes reachable; a row without a node is left as it
    ''' is.
    ''' </summary>
    Public Sub FlexNew_MakeRowVisible(ByVal parFlex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRow As Integer)
        Dim lNode As C1.Win.C1FlexGrid.Node

        lNode = parFlex.Rows(lRow).Node

        If lNode IsNot Nothing Then
            Dim lNode2 As C1.Win.C1FlexGrid.Node
            lNode2 = Nothing
            lNode2 = lNode.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
            Do While lNode2 IsNot Nothing
                lNode2.Collapsed = False
                lNode2 = lNode2.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Moves to the found row and column after expanding the row's ancestors; a Nothing result
    ''' shows the search text unless parNoMsg is set.
    ''' </summary>
    Private Sub _SearchDialog_PressedSuchen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As FoundInfo, ByVal parNoMsg As Boolean) Handles _SearchDialog.PressedSuchen
        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing Then
            If parNoMsg = False Then
                MsgBox(Trt("Suche nicht erfolgreich:") & " <" & _SearchDialog.SuchBuffer & ">", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Suche"))
            End If
        Else
            Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = Me._SearchDialog.FlexForSearch
            Dim lTree As System.Windows.Forms.TreeView = Me._SearchDialog.TreeForSearch
            If lFlex IsNot Nothing Then
                Dim lFlexRowIdx As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexRowIdx
                Dim lFlexCol As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexCol

                Call FlexNew_MakeRowVisible(lFlex, lFlexRowIdx)
                lFlex.Row = lFlexRowIdx
                lFlex.Col = lFlexCol
            End If
        End If

    End Sub
    ''' <summary>
    ''' Expands the outline down to its deepest level.
    ''' </summary>
    Private Sub TSMIAufklappen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMIAufklappen.Click
        Dim lFlex As C1.Win.C1FlexGrid.C1FlexGrid = getAktiveFlex()

        If lFlex IsNot Nothing Then
            Dim lMaxLevel As Integer = lFlex.Tree.MaximumLevel

            lFlex.Tree.Show(lMaxLevel)
        End If
    End Sub

    ''' <summary>
    ''' Orders sibling tree nodes by their cKoBKBNetDetail tags for TreeView.Sort; a positive result
    ''' places x after y.
    ''' </summary>
    Private Class NodeSorter
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim tx As System.Windows.Forms.TreeNode = CType(x, System.Windows.Forms.TreeNode)
            Dim ty As System.Windows.Forms.TreeNode = CType(y, System.Windows.Forms.TreeNode)
            Dim lKoBKBNetDetail_X As cKoBKBNetDetail = tx.Tag
            Dim lKoBKBNetDetail_Y As cKoBKBNetDetail = ty.Tag

            ' When both have a non-zero running number and exactly one is a hierarchy node, the
            ' hierarchy node goes after the other whatever the numbers; e.g. x a hierarchy node
            ' with LfdNr 5 against y a non-hierarchy node with LfdNr 3 gives 1.
            If lKoBKBNetDetail_X.LfdNr <> 0 AndAlso lKoBKBNetDetail_Y.LfdNr <> 0 _
                AndAlso (lKoBKBNetDetail_X.DetailIsHIERARCHIE AndAlso Not lKoBKBNetDetail_Y.DetailIsHIERARCHIE _
                OrElse Not lKoBKBNetDetail_X.DetailIsHIERARCHIE AndAlso lKoBKBNetDetail_Y.DetailIsHIERARCHIE) Then
                If lKoBKBNetDetail_X.DetailIsHIERARCHIE Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                ' Different running numbers where one is 0: KG/LB or free KG/LB details go last,
                ' then root elements, and two positions compare by Nr as text.
                If lKoBKBNetDetail_X.LfdNr <> lKoBKBNetDetail_Y.LfdNr Then
                    If lKoBKBNetDetail_X.LfdNr = 0 OrElse lKoBKBNetDetail_Y.LfdNr = 0 Then

                        If lKoBKBNetDetail_X.DetailIsKGorLB OrElse lKoBKBNetDetail_X.DetailIsFREIEKGorLB Then
                            Return 1
                        ElseIf lKoBKBNetDetail_Y.DetailIsKGorLB OrElse lKoBKBNetDetail_Y.DetailIsFREIEKGorLB Then
                            Return -1
                        ElseIf lKoBKBNetDetail_X.DetailIsROOTELEMENT Then
                            Return 1
                        ElseIf lKoBKBNetDetail_Y.DetailIsROOTELEMENT Then
                            Return -1
                        ElseIf lKoBKBNetDetail_X.DetailIsPOSITION AndAlso lKoBKBNetDetail_Y.DetailIsPOSITION Then
                            Return [String].Compare(lKoBKBNetDetail_X.Nr, lKoBKBNetDetail_Y.Nr)
                        End If
                    End If

                    ' Otherwise the smaller LfdNr goes first, e.g. 3 against 7 gives -1; the
                    ' numbers differ here, so this fallback returns only 1 or -1.
                    If lKoBKBNetDetail_X.LfdNr - lKoBKBNetDetail_Y.LfdNr > 0 Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    ' Equal running numbers but different Kennung: a KG/LB or free KG/LB detail
                    ' sorts after a root element, and with equal Nr a free KG/LB sorts after a
                    ' plain one; every other case falls back to comparing Nr as text.
                    If lKoBKBNetDetail_X.Kennung <> lKoBKBNetDetail_Y.Kennung Then
                        If lKoBKBNetDetail_X.DetailIsKGorLB OrElse lKoBKBNetDetail_X.DetailIsFREIEKGorLB Then
                            If lKoBKBNetDetail_Y.DetailIsROOTELEMENT Then
                                Return 1
                            End If
                        End If
                        If lKoBKBNetDetail_Y.DetailIsKGorLB OrElse lKoBKBNetDetail_Y.DetailIsFREIEKGorLB Then
                            If lKoBKBNetDetail_X.DetailIsROOTELEMENT Then
                                Return -1
                            End If
                        End If

                        If lKoBKBNetDetail_X.Nr = lKoBKBNetDetail_Y.Nr Then
                            If lKoBKBNetDetail_X.DetailIsFREIEKGorLB AndAlso lKoBKBNetDetail_Y.DetailIsKGorLB Then
                                Return 1
                            End If
                            If lKoBKBNetDetail_X.DetailIsKGorLB AndAlso lKoBKBNetDetail_Y.DetailIsFREIEKGorLB Then
                                Return -1
                            End If
                        End If
                    End If
                    Return [String].Compare(lKoBKBNetDetail_X.Nr, lKoBKBNetDetail_Y.Nr)
                End If
            End If

        End Function
    End Class
End Class
