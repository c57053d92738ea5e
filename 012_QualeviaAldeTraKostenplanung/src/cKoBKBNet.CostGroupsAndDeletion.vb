' Removes quantity records, detail rows and whole branches of a cost plan, and inserts cost groups
' below its project, lot or component levels. Details are looked up through KoBKBNetDetailCol and
' TvDetailTreeNodeCache, both keyed by "D" followed by the detail ID, and the branch operations
' check a detail's Kennung before acting. After a delete, budget (GPBudget) and estimate
' (GPSchaetz) are recomputed through NewCalc, NewCalcByColl or NewCalcELE_EP, starting at the
' parent, a sibling or an enclosing element. Values flagged as computed are reset to zero once a
' parent has no children left. insKostengruppeByNr walks a cost group's ancestors from the top
' down, calling insKostengruppen one level at a time and descending into the matching DINNR detail
' after each step. The bulk Massen deletes send SQL to the database of the root tree node's
' detail, filtered by this plan's ID.
Option Explicit On

Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.Allgemein
Imports Qualevia.Allgemein.ModBpIniNET
Imports Qualevia.Allgemein.FunktionenNET
Imports bp_AVA_ProKos
Imports bpClsStammtext
Imports bp_Massen_Class

Partial Public Class cKoBKBNet
    Inherits cBaseBKBNet



#Region "Klassenmember"


#End Region


    ''' <summary>
    ''' Adds the detail in locNode.Tag to locResultCollection, then every detail below it, depth
    ''' first, with parents before their children. Each entry is keyed "D" followed by its ID. A Tag
    ''' that is not a cKoBKBNetDetail makes DirectCast throw. A key that is already present makes
    ''' Collection.Add raise an error, so the collection must not already hold any detail of the
    ''' subtree.
    ''' </summary>
    Private Sub getLV_As_Collection_Rekursiv(ByVal locNode As TreeNode, _
                                             ByVal locResultCollection As Collection)

        Dim locTreeNodeBase As cKoBKBNetDetail

        locTreeNodeBase = DirectCast(locNode.Tag, cKoBKBNetDetail)

        locResultCollection.Add(locTreeNodeBase, _
                                "D" & CStr(locTreeNodeBase.ID))


        ' Recursion depth equals the height of the subtree, and siblings are visited in the order
        ' of their TreeNodeCollection.
        For Each locFalteNode As TreeNode In locNode.Nodes

            getLV_As_Collection_Rekursiv(locFalteNode, _
                                         locResultCollection)

        Next

    End Sub

    ''' <summary>
    ''' Deletes the quantity rows (TabMassen) and then the quantity headers (TabMasHead) attached to
    ''' this plan's detail rows. A row qualifies when its IdVon equals the ID of a BKBNetDetail row
    ''' whose KoID is this plan's ID, and its KennVon is 'KSDETAIL'. With ID 42 the filter reads
    ''' "[BKBNetDetail].[KoID] = 42". The two statements run as separate SetUpNonSELECT calls.
    ''' </summary>
    Public Sub MassenLoeschenAlle()
        Dim loKoBKBNetDetail As cKoBKBNetDetail
        Dim SQLMloeschen As String = ""

        ' The root node's detail is used only to get the database name, so the tree must hold at
        ' least one node or Nodes(0) throws.
        loKoBKBNetDetail = DirectCast(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

        SQLMloeschen = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMassen].[IdMas] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMassen], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[KennVon] = 'KSDETAIL') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

        ' Headers are matched by the same join as the rows above, so both tables are cleared for
        ' the same set of detail IDs.
        SQLMloeschen = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMasHead].[IdMasHead] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMasHead], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[KennVon] = 'KSDETAIL') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)
    End Sub

    ''' <summary>
    ''' Works like MassenLoeschenAlle but only for quantities whose KennVon is 'KSELEFAKTOR'. It has
    ''' the same need for a non-empty tree.
    ''' </summary>
    Public Sub MassenELEFaktorLoeschenAlle()
        Dim loKoBKBNetDetail As cKoBKBNetDetail
        Dim SQLMloeschen As String = ""

        loKoBKBNetDetail = DirectCast(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

        SQLMloeschen = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMassen].[IdMas] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMassen], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[KennVon] = 'KSELEFAKTOR') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

        SQLMloeschen = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMasHead].[IdMasHead] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMasHead], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[KennVon] = 'KSELEFAKTOR') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

    End Sub

    ''' <summary>
    ''' Works like MassenLoeschenAlle but only for quantities whose KennVon is 'KSEPFAKTOR'. The
    ''' root node must exist here too.
    ''' </summary>
    Public Sub MassenEPFaktorLoeschenAlle()
        Dim loKoBKBNetDetail As cKoBKBNetDetail
        Dim SQLMloeschen As String = ""

        loKoBKBNetDetail = DirectCast(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

        SQLMloeschen = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMassen].[IdMas] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMassen], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMassen].[KennVon] = 'KSEPFAKTOR') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

        SQLMloeschen = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("

        SQLMloeschen = SQLMloeschen & "SELECT [TabMasHead].[IdMasHead] FROM "
        SQLMloeschen = SQLMloeschen & "[TabMasHead], [BKBNetDetail] WHERE "
        SQLMloeschen = SQLMloeschen & "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[IdVon] = [BKBNetDetail].[ID] AND "
        SQLMloeschen = SQLMloeschen & "[TabMasHead].[KennVon] = 'KSEPFAKTOR') "

        BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)
    End Sub

    ''' <summary>
    ''' Clears the quantity rows and headers tied to this plan's BKBNetKenngroessen rows (KennVon
    ''' 'KSPARAM') rather than to its detail rows. Unlike the other Massen deletes, it does nothing
    ''' when the tree has no nodes, because the root detail is still needed for the database name.
    ''' </summary>
    Public Sub MassenLoeschenAlleKenngroessen()
        If Not TvDetailTree.Nodes Is Nothing Then
            If Not TvDetailTree.Nodes.Count = 0 Then
                Dim loKoBKBNetDetail As cKoBKBNetDetail
                Dim SQLMloeschen As String = ""

                loKoBKBNetDetail = DirectCast(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

                SQLMloeschen = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("

                SQLMloeschen = SQLMloeschen & "SELECT [TabMassen].[IdMas] FROM "
                SQLMloeschen = SQLMloeschen & "[TabMassen], [BKBNetKenngroessen] WHERE "
                SQLMloeschen = SQLMloeschen & "[BKBNetKenngroessen].[KoID] = " & ID.ToString & " AND "
                SQLMloeschen = SQLMloeschen & "[TabMassen].[IdVon] = [BKBNetKenngroessen].[ID] AND "
                SQLMloeschen = SQLMloeschen & "[TabMassen].[KennVon] = 'KSPARAM') "

                BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

                SQLMloeschen = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("

                SQLMloeschen = SQLMloeschen & "SELECT [TabMasHead].[IdMasHead] FROM "
                SQLMloeschen = SQLMloeschen & "[TabMasHead], [BKBNetKenngroessen] WHERE "
                SQLMloeschen = SQLMloeschen & "[BKBNetKenngroessen].[KoID] = " & ID.ToString & " AND "
                SQLMloeschen = SQLMloeschen & "[TabMasHead].[IdVon] = [BKBNetKenngroessen].[ID] AND "
                SQLMloeschen = SQLMloeschen & "[TabMasHead].[KennVon] = 'KSPARAM') "

                BPDBEngine.SetUpNonSELECT(loKoBKBNetDetail.FullDatabaseName, SQLMloeschen)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the plan in stages. First each detail and then each Kenngroessen entry is removed
    ''' through its own Loeschen. Next the project's .BP3KS file is removed if no detail rows
    ''' remain. Last, the plan row itself is deleted through the base class.
    ''' </summary>
    Public Overrides Sub Loeschen()
        If KoBKBNetDetailCol.Count > 0 Then
            ' KoBKBNetDetailCol yields DictionaryEntry items whose Value is the detail, while
            ' KoBKBNetKenngroessenCol below yields its entries directly.
            For Each KoBKBNetDetailEle As DictionaryEntry In KoBKBNetDetailCol
                Dim loKoBKBNetDetail As cKoBKBNetDetail
                loKoBKBNetDetail = DirectCast(KoBKBNetDetailEle.Value, cKoBKBNetDetail)
                ' Pumps the message loop between single detail deletions so the window keeps
                ' responding during long runs.
                System.Windows.Forms.Application.DoEvents()
                loKoBKBNetDetail.Loeschen()
            Next KoBKBNetDetailEle
        End If

        If KoBKBNetKenngroessenCol.Count > 0 Then
            For Each KoBKBNetKenngroessenEle As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
                KoBKBNetKenngroessenEle.Loeschen()
            Next KoBKBNetKenngroessenEle
        End If

        If Not KoProjektParent Is Nothing Then
            Dim lokoBPName As String
            ' The path is the directory returned by WinPfad("BKB", False), followed by the project
            ' number and ".BP3KS". It is only built when the plan belongs to a project.
            lokoBPName = ModBpIniNET.WinPfad("BKB", False) & KoProjektParent.ProNr & ".BP3KS"

            ' GetCountBKBNetDetail is checked after the detail deletions above, so the file is
            ' removed only when none of them is left.
            If Me.GetCountBKBNetDetail() = 0 Then
                FunktionenNET.UnserKillNET(lokoBPName, False, False, False)
            End If

        End If

        ' The current detail reference is cleared before the base delete runs, so it no longer
        ' points at a removed record.
        KoBKBNetDetailAktuell = Nothing

        ' An error from MyBase.Loeschen is ignored here, and Err.Number is the only sign that
        ' it failed. An error raised by the fallback DELETE below is passed to the caller.
        On Error Resume Next
        MyBase.Loeschen()

        If Err.Number <> 0 Then
            ' Without a positive ID there is no BKBNet row to target, so the method returns
            ' quietly and the earlier error is dropped.
            If Not Me.ID > 0 Then Exit Sub

            On Error GoTo 0
            ' The fallback removes only the BKBNet row with this ID, using the base class's
            ' database.
            Dim SQLMloeschen As String = "Delete from BKBNet where ID = " & ID
            BPDBEngine.SetUpNonSELECT(MyBase.FullDatabaseName, SQLMloeschen)
        End If
    End Sub

    ''' <summary>
    ''' Inserts cost groups from a cost group tree below the given detail. For PRONR the targets are
    ''' all BAUNR details if any exist, else the LOSNR details returned for this detail, else the
    ''' PRONR itself. For LOSNR the targets are its BAUNR details if any exist, else the LOSNR
    ''' itself. BAUNR and DINNR are their own target. Any other Kennung, an unknown ID or an empty
    ''' target set inserts nothing.
    ''' </summary>
    Public Sub insKostengruppen(ByVal parParentBKBNetDetailID As Long, _
                                ByVal parKoKostenGrpHeadTvDetailTreeNode As TreeNode, _
                                ByVal parIDStrFirstHierarchieToTake As String, _
                                ByVal parBisStufeToTake As Long)
        Dim locCanRemove As Boolean
        Dim locBoq As Hashtable
        Dim loKoBKBNetDetail As cKoBKBNetDetail

        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parParentBKBNetDetailID)) Then
            locCanRemove = True
            loKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parParentBKBNetDetailID)), cKoBKBNetDetail)

            locBoq = Nothing

            If loKoBKBNetDetail.Kennung = "PRONR" Then
                If bHasDetailOfKennung("BAUNR") Then
                    ' Here the filter argument is Nothing, while the other
                    ' getBKBDetailColOfKennung calls pass the current detail.
                    locBoq = getBKBDetailColOfKennung("BAUNR", Nothing)
                Else
                    If bHasDetailOfKennung("LOSNR") Then
                        locBoq = getBKBDetailColOfKennung("LOSNR", loKoBKBNetDetail)
                    Else
                        locBoq = New Hashtable
                        locBoq.Add("D" & CStr(loKoBKBNetDetail.ID), _
                                   loKoBKBNetDetail)
                    End If
                End If
            End If

            If loKoBKBNetDetail.Kennung = "LOSNR" Then
                If bHasDetailOfKennung("BAUNR") Then
                    locBoq = getBKBDetailColOfKennung("BAUNR", loKoBKBNetDetail)
                Else
                    locBoq = New Hashtable
                    locBoq.Add("D" & CStr(loKoBKBNetDetail.ID), _
                               loKoBKBNetDetail)
                End If
            End If

            If loKoBKBNetDetail.Kennung = "BAUNR" Then
                locBoq = New Hashtable
                locBoq.Add("D" & CStr(loKoBKBNetDetail.ID), _
                           loKoBKBNetDetail)
            End If

            If loKoBKBNetDetail.Kennung = "DINNR" Then
                locBoq = New Hashtable
                locBoq.Add("D" & CStr(loKoBKBNetDetail.ID), _
                           loKoBKBNetDetail)
            End If

            If locBoq Is Nothing Then
                locCanRemove = False
            Else
                If locBoq.Count <= 0 Then
                    locCanRemove = False
                End If
            End If


            If locCanRemove Then

                Dim locKoKostenGrpHead As cKoKostenGrpHead
                Dim parTvDetailTreeNode As TreeNode
                locKoKostenGrpHead = New cKoKostenGrpHead

                parTvDetailTreeNode = parKoKostenGrpHeadTvDetailTreeNode

                ' When no starting node is given, a cost group head named NachLBoderDIN is loaded
                ' and its root node becomes the start.
                If parTvDetailTreeNode Is Nothing Then
                    locKoKostenGrpHead.Name = NachLBoderDIN
                    locKoKostenGrpHead.Laden()

                    parTvDetailTreeNode = locKoKostenGrpHead.TvDetailTree.Nodes(0)
                End If

                ' Turns the absolute depth limit into one relative to the start node. For example,
                ' a limit of 3 from a node at Level 1 becomes 2.
                parBisStufeToTake = parBisStufeToTake - parTvDetailTreeNode.Level

                ' Hashtable order is unspecified, so the targets receive their groups in no fixed
                ' order. Each recursion starts at relative level 1.
                For Each locBKBNetDetail As cKoBKBNetDetail In locBoq.Values
                    insKostengruppenRekursiv(parTvDetailTreeNode, _
                                             locBKBNetDetail.ID, _
                                             parIDStrFirstHierarchieToTake, _
                                             parBisStufeToTake, 1)
                Next locBKBNetDetail

            End If

        End If
    End Sub

    ''' <summary>
    ''' Inserts, level by level, the path of cost groups leading to the group numbered parKGNr below
    ''' the given detail. It returns the deepest DINNR detail it finds along that path, which is the
    ''' group's own detail only when every level was found. It returns Nothing if the head has no
    ''' details, if no group number matches, if the parent ID is unknown or if the parent is not an
    ''' allowed level.
    ''' </summary>
    Public Function insKostengruppeByNr(ByVal parKoKostenGrpHead As cKoKostenGrpHead, _
                                        ByVal parParentBKBNetDetailID As Long, _
                                        ByVal parKGNr As String) As cKoBKBNetDetail
        insKostengruppeByNr = Nothing

        If parKoKostenGrpHead Is Nothing Then Exit Function
        If parKoKostenGrpHead.KoKostenGrpDetailCol Is Nothing Then Exit Function

        If parKoKostenGrpHead.KoKostenGrpDetailCol.Count <= 0 Then Exit Function

        Dim locKoKostenGrpDetail As cKoKostenGrpDetail

        locKoKostenGrpDetail = Nothing

        ' The first group whose number matches is used, and the comparison trims both sides, so "
        ' 330" matches "330".
        For Each loKoKostenGrpDetail As cKoKostenGrpDetail In parKoKostenGrpHead.KoKostenGrpDetailCol
            If loKoKostenGrpDetail.DINNummer.Trim = parKGNr.Trim Then
                locKoKostenGrpDetail = loKoKostenGrpDetail
                Exit For
            End If
        Next loKoKostenGrpDetail

        If locKoKostenGrpDetail Is Nothing Then Exit Function


        Dim locParentKoBKBNetDetail As cKoBKBNetDetail

        locParentKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parParentBKBNetDetailID)), cKoBKBNetDetail)

        If locParentKoBKBNetDetail Is Nothing Then Exit Function


        ' Only PRONR, LOSNR and BAUNR details may receive groups, and together with the two checks
        ' below the parent must be the lowest of these levels the plan has. PRONR is accepted only
        ' when HasLos and HasBauteil are both false, and LOSNR only when HasBauteil is false.
        Select Case locParentKoBKBNetDetail.Kennung
            Case "PRONR", "LOSNR", "BAUNR"
            Case Else
                Exit Function
        End Select

        If locParentKoBKBNetDetail.Kennung = "PRONR" Then
            If HasBauteil Or HasLos Then
                Exit Function
            End If
        End If

        If locParentKoBKBNetDetail.Kennung = "LOSNR" Then
            If HasBauteil Then
                Exit Function
            End If
        End If

        Dim locKoKostenGrpDetailLevel As Int32 = 0

        Dim locKoKostenGrpDetailAllParents() As cKoKostenGrpDetail
        Dim locKoKostenGrpDetailAllParentsUppest As cKoKostenGrpDetail

        locKoKostenGrpDetailAllParents = Nothing

        ' ReDim Preserve on an array that is Nothing creates a one-element array, so index 0 holds
        ' the matched group itself.
        ReDim Preserve locKoKostenGrpDetailAllParents(locKoKostenGrpDetailLevel)
        locKoKostenGrpDetailAllParents(locKoKostenGrpDetailLevel) = locKoKostenGrpDetail

        'jetzt das Array aufbauen 
        locKoKostenGrpDetailAllParentsUppest = parKoKostenGrpHead.GetParent(locKoKostenGrpDetail)
        ' Appends each ancestor returned by GetParent, so the array runs from the group at index 0
        ' to the topmost ancestor at the last index. For a group C under B under A, it holds C, B,
        ' A.
        Do
            If locKoKostenGrpDetailAllParentsUppest Is Nothing Then Exit Do

            locKoKostenGrpDetailLevel = locKoKostenGrpDetailLevel + 1
            ReDim Preserve locKoKostenGrpDetailAllParents(locKoKostenGrpDetailLevel)
            locKoKostenGrpDetailAllParents(locKoKostenGrpDetailLevel) = locKoKostenGrpDetailAllParentsUppest

            locKoKostenGrpDetailAllParentsUppest = parKoKostenGrpHead.GetParent(locKoKostenGrpDetailAllParentsUppest)
        Loop Until locKoKostenGrpDetailAllParentsUppest Is Nothing

        '######### hier wird dann immer unterhalb der Stufe gesucht 

        For loKGIndex As Int32 = locKoKostenGrpDetailAllParents.Length - 1 To 0 Step -1
            ' The loop runs top down, so each level is inserted below the detail found for the
            ' level above.
            Dim loKoKostenGrpDetail As cKoKostenGrpDetail = locKoKostenGrpDetailAllParents(loKGIndex)

            ' Passes the group's parent tree node as the start and the group's own Level as the
            ' limit. insKostengruppen subtracts the start node's Level, which is one less, so the
            ' relative limit is 1; for example, Level 2 minus 1. For a root group, Parent is
            ' Nothing, so insKostengruppen loads the head named NachLBoderDIN instead.
            insKostengruppen(locParentKoBKBNetDetail.ID, _
                             DirectCast(parKoKostenGrpHead.TvDetailTreeNodeCache.Item("D" & CStr(loKoKostenGrpDetail.ID)), TreeNode).Parent, _
                             loKoKostenGrpDetail.ID.ToString, _
                             DirectCast(parKoKostenGrpHead.TvDetailTreeNodeCache.Item("D" & CStr(loKoKostenGrpDetail.ID)), TreeNode).Level)

            Dim locKoBKBNetDetailAllDirectChilds As Collection
            ' Direct children are read after each insKostengruppen call and then searched for the
            ' DINNR whose Nr equals this level's DINNummer. This comparison does not trim.
            locKoBKBNetDetailAllDirectChilds = getAllDirectChildsBKBNetDetail(locParentKoBKBNetDetail)

            Dim locFound As Boolean
            locFound = False

            For Each locNextDirectChildsKoBKBNetDetail As cKoBKBNetDetail In locKoBKBNetDetailAllDirectChilds
                If locNextDirectChildsKoBKBNetDetail.Kennung = "DINNR" Then
                    'das Kind mit der richtigen Nummer 
                    'enthalten
                    If locNextDirectChildsKoBKBNetDetail.Nr = loKoKostenGrpDetail.DINNummer Then
                        ' The detail found becomes both the parent for the next, lower level and
                        ' the current return value.
                        locFound = True
                        locParentKoBKBNetDetail = locNextDirectChildsKoBKBNetDetail
                        insKostengruppeByNr = locParentKoBKBNetDetail
                        Exit For

                    End If
                End If
            Next locNextDirectChildsKoBKBNetDetail

            ' A missing level stops the walk. The return value is then the detail of the last
            ' level found, or Nothing if none was found.
            If Not locFound Then
                Exit Function
            End If

        Next loKGIndex

    End Function

    ''' <summary>
    ''' Removes the branch of a single DINNR detail through delAst and then repairs the totals of
    ''' its former parent. IDs missing from TvDetailTreeNodeCache, and details of any other Kennung,
    ''' are ignored.
    ''' </summary>
    Public Sub delKostengruppenAstFast(ByVal parParentBKBNetDetailID As Long)
        Dim loBaseTvDetailTreeNode As TreeNode

        loBaseTvDetailTreeNode = Nothing

        If TvDetailTreeNodeCache.Contains("D" & CStr(parParentBKBNetDetailID)) Then
            loBaseTvDetailTreeNode = DirectCast(TvDetailTreeNodeCache.Item("D" & CStr(parParentBKBNetDetailID)), TreeNode)
        End If

        If Not loBaseTvDetailTreeNode Is Nothing Then

            Dim locParentTvDetailTreeNode As TreeNode
            Dim locParentKoBKBNetDetail As cKoBKBNetDetail

            locParentTvDetailTreeNode = loBaseTvDetailTreeNode
            locParentKoBKBNetDetail = DirectCast(locParentTvDetailTreeNode.Tag, cKoBKBNetDetail)


            If locParentKoBKBNetDetail.Kennung = "DINNR" Then
                ' The removed group's values and the parent's values are read before delAst runs,
                ' because the later branches test and write back these earlier figures.
                Dim locDINNRGPSchaetz As Decimal = locParentKoBKBNetDetail.GPSchaetz
                Dim locDINNRGPBudget As Decimal = locParentKoBKBNetDetail.GPBudget

                Dim loOldParent As cKoBKBNetDetail = GetParent(locParentKoBKBNetDetail)

                Dim locParentGPSchaerz As Decimal = loOldParent.GPSchaetz
                Dim locParentGPBudget As Decimal = loOldParent.GPBudget

                delAst(locParentTvDetailTreeNode)

                ' GetOneChild tells whether the parent still has any child after the removal.
                Dim loOneChild As cKoBKBNetDetail = GetOneChild(loOldParent)
                If loOneChild Is Nothing Then
                    'keiner mehr da, kg auf 0 setzen und neu berechnen 
                    If loOldParent.GPSchaetzErrechnet Then
                        ' Only GPSchaetzErrechnet decides here, for both values. A computed parent
                        ' is reset to 0; otherwise the figures read before delAst are written
                        ' back.
                        loOldParent.GPSchaetz = 0
                        loOldParent.GPBudget = 0
                    Else
                        'wenn nicht errechnet, muss wieder der Wert eingesetzt werden
                        loOldParent.GPSchaetz = locParentGPSchaerz
                        loOldParent.GPBudget = locParentGPBudget
                    End If

                    ' Whichever branch ran, both computed flags end up False and the parent is
                    ' saved before any recalculation.
                    loOldParent.GPSchaetzErrechnet = False
                    loOldParent.GPBudgetErrechnet = False
                    loOldParent.Speichern()

                    ' A value is recalculated only if it was non-zero before the removal. For
                    ' example, a parent with GPSchaetz 1000 and GPBudget 0 gets only the GPSCHAETZ
                    ' run.
                    If locParentGPSchaerz <> 0 Then
                        NewCalc(loOldParent, "GPSCHAETZ", Nothing, False)
                    End If

                    If locParentGPBudget <> 0 Then
                        NewCalc(loOldParent, "GPBUDGET", Nothing, False)
                    End If
                Else
                    ' When siblings are left, recalculation starts from one remaining child, and
                    ' only for values the removed DINNR actually carried.
                    If locDINNRGPSchaetz <> 0 Then
                        NewCalc(loOneChild, "GPSCHAETZ", Nothing, False)
                    End If

                    If locDINNRGPBudget <> 0 Then
                        NewCalc(loOneChild, "GPBUDGET", Nothing, False)
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes all descendants of a PRONR, LOSNR, BAUNR or DINNR detail one by one. A DINNR is then
    ''' deleted as well, while the other levels stay and are only saved and recalculated. Unknown
    ''' IDs and other Kennungen do nothing.
    ''' </summary>
    Public Sub delKostengruppen(ByVal parParentBKBNetDetailID As Long)
        Dim locCanRemove As Boolean
        Dim loKoBKBNetDetail As cKoBKBNetDetail

        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parParentBKBNetDetailID)) Then
            locCanRemove = False
            loKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parParentBKBNetDetailID)), cKoBKBNetDetail)

            If loKoBKBNetDetail.Kennung = "PRONR" _
                Or loKoBKBNetDetail.Kennung = "LOSNR" _
                Or loKoBKBNetDetail.Kennung = "BAUNR" _
                Or loKoBKBNetDetail.Kennung = "DINNR" Then
                locCanRemove = True
            End If


            If locCanRemove Then
                Dim parTvDetailTreeNode As TreeNode

                parTvDetailTreeNode = DirectCast(TvDetailTreeNodeCache.Item("D" & CStr(parParentBKBNetDetailID)), TreeNode)

                Dim locBKBNetDetailFeh As Hashtable
                locBKBNetDetailFeh = New Hashtable

                ' The descendants are gathered from the detail's tree node, so that node must be
                ' present in TvDetailTreeNodeCache.
                getAllChildsBKBNetDetailRekursiv(parTvDetailTreeNode, locBKBNetDetailFeh)

                For Each locBKBNetDetail As cKoBKBNetDetail In locBKBNetDetailFeh.Values
                    ' DoEvents keeps the window responsive between single deletions.
                    System.Windows.Forms.Application.DoEvents()
                    DelBKBNetDetail(locBKBNetDetail)
                Next locBKBNetDetail

                If loKoBKBNetDetail.Kennung = "DINNR" Then

                    ' The DINNR's values are zeroed, saved and recalculated before it is deleted,
                    ' so the removal of its amounts passes through NewCalc while the detail still
                    ' exists.
                    loKoBKBNetDetail.GPSchaetz = 0
                    loKoBKBNetDetail.GPBudget = 0
                    loKoBKBNetDetail.Speichern()

                    NewCalc(loKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(loKoBKBNetDetail, "GPSchaetz", Nothing, False)

                    ' The parent is read before DelBKBNetDetail removes the detail. If the parent
                    ' then has no child left, its computed flags are cleared and it is saved.
                    Dim locParent As cKoBKBNetDetail = GetParent(loKoBKBNetDetail)

                    DelBKBNetDetail(loKoBKBNetDetail)

                    Dim locOneChild As cKoBKBNetDetail = GetOneChild(locParent)
                    If locOneChild Is Nothing Then
                        locParent.GPSchaetzErrechnet = False
                        locParent.GPBudgetErrechnet = False

                        locParent.Speichern()
                    End If

                Else
                    ' A level detail is kept; it is saved, and its budget and estimate are
                    ' recalculated after it lost its children.
                    loKoBKBNetDetail.Speichern()

                    NewCalc(loKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(loKoBKBNetDetail, "GPSchaetz", Nothing, False)
                End If

            End If

        End If
    End Sub


    ''' <summary>
    ''' Removes a lot (LOSNR) detail; other Kennungen and unknown IDs are ignored. The old parent is
    ''' the detail keyed by the lot's ParentID.
    ''' </summary>
    Public Sub delLosAstFast(ByVal parLosBKBNetDetailID As Long)
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parLosBKBNetDetailID)) Then
            Dim locCanRemove As Boolean
            locCanRemove = False

            Dim locLosKoBKBNetDetail As cKoBKBNetDetail

            locLosKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parLosBKBNetDetailID)), cKoBKBNetDetail)

            If locLosKoBKBNetDetail.Kennung = "LOSNR" Then
                locCanRemove = True
            End If

            If locCanRemove Then
                '1. Fall - Das Los wird gelöscht, wenn es das einzige ist
                'das muss geprüft werden
                '      die A-Krüge müssen umgehangen werden um eine Ebene höher
                Dim locCanJustDeleteLos As Boolean
                locCanJustDeleteLos = False

                Dim locOldParentBKBNetDetail As cKoBKBNetDetail
                locOldParentBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(locLosKoBKBNetDetail.ParentID)), cKoBKBNetDetail)

                ' A count of 1 in the collection getBKBDetailColOf returns for the parent means
                ' this lot is the parent's only one.
                If Me.getBKBDetailColOf(locOldParentBKBNetDetail.ID).Count = 1 Then
                    locCanJustDeleteLos = True
                End If

                If locCanJustDeleteLos Then

                    Dim locChildBoq As Hashtable

                    ' The lot's children are collected before the lot is deleted. giveNewParent
                    ' moves them to the old parent, and they are then recalculated in their new
                    ' place. A parent with a single lot ends up holding that lot's children
                    ' directly.
                    locChildBoq = getBKBDetailColOf(locLosKoBKBNetDetail.ID)

                    giveNewParent(locChildBoq, locOldParentBKBNetDetail)

                    DelBKBNetDetail(locLosKoBKBNetDetail)

                    NewCalcByColl(locChildBoq, "GPBudget", False)
                    NewCalcByColl(locChildBoq, "GPSchaetz", False)

                Else
                    '2. Fall - Das Los wird gelöscht, es gibt aber noch mehr Lose, daher muss auch die Ableitung mit weg 
                    Dim loParentTvDetailTreeNode As TreeNode
                    ' The lot's node must be in TvDetailTreeNodeCache, because delAst removes it
                    ' together with its whole subtree.
                    loParentTvDetailTreeNode = DirectCast(TvDetailTreeNodeCache.Item("D" & CStr(locLosKoBKBNetDetail.ID)), TreeNode)
                    delAst(loParentTvDetailTreeNode)

                    Dim locChildBoq As New Hashtable

                    ' The remaining siblings are recalculated. For example, deleting lot A out of
                    ' lots A and B recalculates B.
                    locChildBoq = getBKBDetailColOf(locOldParentBKBNetDetail.ID)
                    NewCalcByColl(locChildBoq, "GPBudget", False)
                    NewCalcByColl(locChildBoq, "GPSchaetz", False)
                End If

                ' If the parent ended up with no children, values flagged as computed are reset to
                ' 0 and their flags cleared. Values not flagged keep their figures, and the parent
                ' is then saved and recalculated.
                If getBKBDetailColOf(locOldParentBKBNetDetail.ID).Count = 0 Then
                    If locOldParentBKBNetDetail.GPBudgetErrechnet Then
                        locOldParentBKBNetDetail.GPBudgetErrechnet = False
                        locOldParentBKBNetDetail.GPBudget = 0
                    End If
                    If locOldParentBKBNetDetail.GPSchaetzErrechnet Then
                        locOldParentBKBNetDetail.GPSchaetzErrechnet = False
                        locOldParentBKBNetDetail.GPSchaetz = 0
                    End If

                    locOldParentBKBNetDetail.Speichern()

                    'es geht hier noch um die Info für das Pronr
                    NewCalc(locOldParentBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(locOldParentBKBNetDetail, "GPSchaetz", Nothing, False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes an ELENR detail whose ELENRTyp ends in "ELEMENT", together with its subtree, and
    ''' then recalculates. EndsWith is case-sensitive here. Other details and unknown IDs are
    ''' ignored.
    ''' </summary>
    Public Sub delElement(ByVal parElementBKBNetDetailID As Long)
        Dim locTrue As Boolean = True
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parElementBKBNetDetailID)) Then
            Dim locCanRemove As Boolean
            locCanRemove = False

            Dim locLosKoBKBNetDetail As cKoBKBNetDetail

            locLosKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parElementBKBNetDetailID)), cKoBKBNetDetail)

            If locLosKoBKBNetDetail.Kennung = "ELENR" Then
                If locLosKoBKBNetDetail.ELENRTyp.EndsWith("ELEMENT") = locTrue Then
                    locCanRemove = True
                End If
            End If

            If locCanRemove Then
                Dim locElementBKBNetDetail As cKoBKBNetDetail
                Dim locParentAlternativBKBNetDetail As cKoBKBNetDetail
                Dim locElementEingebunden As Boolean

                ' locElementBKBNetDetail receives the detail keyed by the element's ParentID, that
                ' is, its parent.
                locElementBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(locLosKoBKBNetDetail.ParentID)), cKoBKBNetDetail)
                locElementEingebunden = locLosKoBKBNetDetail.ELEEingebunden

                locParentAlternativBKBNetDetail = Nothing

                ' For an element that is not itself ELEEingebunden, the enclosing ELEEingebunden
                ' detail is looked up before delAst removes the branch.
                If Not locElementEingebunden Then
                    locParentAlternativBKBNetDetail = GetElementEingebunden(locLosKoBKBNetDetail)
                End If

                Dim locParentElementTvDetailTreeNode As TreeNode
                locParentElementTvDetailTreeNode = DirectCast(TvDetailTreeNodeCache.Item("D" & CStr(locLosKoBKBNetDetail.ID)), TreeNode)
                delAst(locParentElementTvDetailTreeNode)

                ' If such an enclosing detail exists, only NewCalcELE_EP runs on it. Otherwise the
                ' parent is handled in the same way as the parent of a deleted lot.
                If Not locParentAlternativBKBNetDetail Is Nothing Then
                    NewCalcELE_EP(locParentAlternativBKBNetDetail)
                Else
                    Dim locChildBoq As New Hashtable

                    locChildBoq = getBKBDetailColOf(locElementBKBNetDetail.ID)
                    ' With no children left, the parent's computed values are reset to 0, their
                    ' flags cleared, and the parent is saved and recalculated.
                    If locChildBoq.Count = 0 Then
                        If locElementBKBNetDetail.GPBudgetErrechnet Then
                            locElementBKBNetDetail.GPBudgetErrechnet = False
                            locElementBKBNetDetail.GPBudget = 0
                        End If
                        If locElementBKBNetDetail.GPSchaetzErrechnet Then
                            locElementBKBNetDetail.GPSchaetzErrechnet = False
                            locElementBKBNetDetail.GPSchaetz = 0
                        End If

                        locElementBKBNetDetail.Speichern()

                        'es geht hier noch um die Info für das Pronr
                        NewCalc(locElementBKBNetDetail, "GPBudget", Nothing, False)
                        NewCalc(locElementBKBNetDetail, "GPSchaetz", Nothing, False)

                    Else
                        ' With children left, one child taken from the unordered Hashtable starts
                        ' the recalculation. GPBudget runs if the parent's budget is computed, and
                        ' GPSchaetz if its estimate is computed. The loop never looks at a second
                        ' child.
                        For Each locFirstChild As cKoBKBNetDetail In locChildBoq.Values
                            If locElementBKBNetDetail.GPBudgetErrechnet Then
                                NewCalc(locFirstChild, "GPBudget", Nothing, False)
                            End If

                            If locElementBKBNetDetail.GPSchaetzErrechnet Then
                                NewCalc(locFirstChild, "GPSchaetz", Nothing, False)
                                Exit Sub
                            End If

                            Exit For
                        Next locFirstChild
                    End If


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes a single ELENR detail whose ELENRTyp is "UEBERSCHRIFT" in any letter case. No
    ''' recalculation follows.
    ''' </summary>
    Public Sub delELEUeberschrift(ByVal parEleUeBKBNetDetailID As Integer)
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parEleUeBKBNetDetailID)) Then
            Dim locCanRemove As Boolean
            locCanRemove = False

            Dim locKoBKBNetDetail As cKoBKBNetDetail

            locKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parEleUeBKBNetDetailID)), cKoBKBNetDetail)

            If locKoBKBNetDetail.Kennung = "ELENR" Then
                Select Case locKoBKBNetDetail.ELENRTyp.ToUpper
                    Case "UEBERSCHRIFT"
                        locCanRemove = True
                End Select
            End If

            If locCanRemove Then
                DelBKBNetDetail(locKoBKBNetDetail)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes an ELENR detail whose ELENRTyp is "POSITION" in any letter case, then reruns
    ''' NewCalcELE_EP on the enclosing ELEEingebunden detail.
    ''' </summary>
    Public Sub delELEPosition(ByVal parElePosBKBNetDetailID As Integer)
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parElePosBKBNetDetailID)) Then
            Dim locCanRemove As Boolean
            locCanRemove = False

            Dim locKoBKBNetDetail As cKoBKBNetDetail

            locKoBKBNetDetail = DirectCast(KoBKBNetDetailCol.Item("D" & CStr(parElePosBKBNetDetailID)), cKoBKBNetDetail)

            If locKoBKBNetDetail.Kennung = "ELENR" Then
                Select Case locKoBKBNetDetail.ELENRTyp.ToUpper
                    Case "POSITION"
                        locCanRemove = True
                End Select


            End If

            If locCanRemove Then
                Dim locElementBKBNetDetail As cKoBKBNetDetail

                ' The enclosing detail is resolved before the position is deleted. It is Nothing
                ' when GetElementEingebunden finds none.
                locElementBKBNetDetail = GetElementEingebunden(locKoBKBNetDetail)
                DelBKBNetDetail(locKoBKBNetDetail)
                NewCalcELE_EP(locElementBKBNetDetail)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the nearest ELEEingebunden detail at or above an ELENR detail. That is the detail
    ''' itself if it is flagged; otherwise it is the first flagged detail reached by GetParent while
    ''' climbing through ELENR details. Input that is not ELENR returns Nothing.
    ''' </summary>
    Public Function GetElementEingebunden(ByVal parBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        GetElementEingebunden = Nothing

        Dim locParentBKBNetDetail As cKoBKBNetDetail

        If parBKBNetDetail.Kennung = "ELENR" Then
            If parBKBNetDetail.ELEEingebunden Then
                GetElementEingebunden = parBKBNetDetail
            Else
                locParentBKBNetDetail = parBKBNetDetail

                ' For example, a POSITION under a flagged element returns that element after one
                ' step. For a chain of POSITION, UEBERSCHRIFT and DINNR with no flags, the walk
                ' stops at the DINNR because its Kennung is not ELENR, and the check below returns
                ' Nothing. A flagged non-ELENR parent is still returned, because Loop Until tests
                ' the flag before the Kennung check runs again.
                Do
                    If locParentBKBNetDetail.Kennung <> "ELENR" Then
                        Exit Do
                    End If

                    locParentBKBNetDetail = GetParent(locParentBKBNetDetail)
                Loop Until locParentBKBNetDetail.ELEEingebunden

                If locParentBKBNetDetail.ELEEingebunden Then
                    GetElementEingebunden = locParentBKBNetDetail
                End If

            End If
        End If

    End Function
End Class
