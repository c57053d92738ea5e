' Keeps each cost detail in two structures, the keyed detail collection and the cached tree nodes
' of the detail tree, and keeps them in step when details are added, reloaded, moved or deleted.
' Both stores use the same key, "D" followed by the detail ID, and a detail's tree node can only
' be created once its parent's node is in the cache. The lookup functions scan the detail
' collection in memory, while the LfdNr and count helpers query the database directly with SQL.
' Recalculation of values after changes starts either from a collection of details or from the
' parent's tree node.
Imports VB = Microsoft.VisualBasic
Imports BPEleKalkBase.cEKKoef
Imports BPEleKalkBase

Imports DetailArt = Qualevia.Allgemein.ModBpIni.DetailArt
Imports System.Windows.Forms
Imports Qualevia.Allgemein
Imports OleDbStandIn
Imports Qualevia.Allgemein.DB
Imports Qualevia.Allgemein.ModBpIni
Imports System.Collections.Generic
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Partial Public Class cKoBKBNet
    Inherits cBaseBKBNet

    ''' <summary>
    ''' Recalculates one value column across the net in two steps: gather the details to process
    ''' into a fresh Hashtable, then pass that same table to NewCalcByColl.
    ''' </summary>
    Public Sub NewCalcAll(ByVal parSpalteToCalc As String, Optional parSaveChangedOnly As Boolean = False)

        Dim collToCalc As New Hashtable
        ' The table starts empty and is filled only by this call, so this call must come before
        ' NewCalcByColl.
        Me.getAllBKBNetDetail_ErrechnetFalse_WertNotNull(parSpalteToCalc, collToCalc)
        Me.NewCalcByColl(collToCalc, parSpalteToCalc, parSaveChangedOnly)

    End Sub

    ''' <summary>
    ''' Inserts a new BAUNR detail under a PRONR or LOSNR parent and moves the parent's direct
    ''' DINNR, FRENR and ELENR children under it. Returns Nothing when the parent ID is not in the
    ''' collection, or when no insertion is made for that parent's Kennung.
    ''' </summary>
    Public Function insBauteil(ByVal parParentBKBNetDetailID As Integer, ByVal parPrecessorBKBNetDetailID As Long, _
                          ByVal parSuccessorBKBNetDetailID As Long, ByVal parBauteilNr As String, ByVal parBauteilBez As String) As cKoBKBNetDetail

        Dim bParentNodeExpand As Boolean = False

        Dim ParentDetail As cKoBKBNetDetail
        Dim PrecessorDetail As cKoBKBNetDetail
        Dim SuccessorDetail As cKoBKBNetDetail

        Dim NewDetail As cKoBKBNetDetail = Nothing

        'Erst Parent da werden die Werte zum Bauteil übertragen
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parParentBKBNetDetailID)) Then

            ' The parent is read first because the new component takes its hierarchy level from it
            ' and its children are collected from it.
            ParentDetail = KoBKBNetDetailCol("D" & CStr(parParentBKBNetDetailID))

            Dim bStartNachBauteil As Boolean = False

            ' Under a project node the component is only inserted when no LOSNR and no DINNR
            ' detail exists at hierarchy level 1 anywhere in the collection. Under a lot it is
            ' always inserted, and any other parent Kennung leaves bStartNachBauteil False.
            If ParentDetail.Kennung = "PRONR" Then

                'Wenn unter Projekt LOSNRDET oder DINNR ist es keine Neuberechnung, sondern es geht direkt beim paret weiter
                If bHasDetailOfKennung("LOSNR", 1) = False AndAlso bHasDetailOfKennung("DINNR", 1) = False Then
                    bStartNachBauteil = True
                End If

            ElseIf ParentDetail.Kennung = "LOSNR" Then

                bStartNachBauteil = True

            End If

            If bStartNachBauteil Then

                'Wenn Losbaren Äste bereits Bauteil hat, erstes Bauteil unter Los finden. Alle vorhandenen Preise zu diesem
                'Bauteil addieren, den Summensatz als Preis ermitteln und den Preis in das erste Bauteil schreiben
                Dim precessorPrtDetail As cKoBKBNetDetail = Nothing
                Dim SuccessorPrtDetail As cKoBKBNetDetail = Nothing

                If parPrecessorBKBNetDetailID > 0 Then
                    precessorPrtDetail = KoBKBNetDetailCol("D" & CStr(parPrecessorBKBNetDetailID))

                End If

                If parSuccessorBKBNetDetailID > 0 Then
                    SuccessorPrtDetail = KoBKBNetDetailCol("D" & CStr(parSuccessorBKBNetDetailID))
                End If

                Dim neueLfdNr As Double = 0
                If precessorPrtDetail Is Nothing And SuccessorPrtDetail Is Nothing Then

                ElseIf Not precessorPrtDetail Is Nothing And SuccessorPrtDetail Is Nothing Then

                    neueLfdNr = precessorPrtDetail.LfdNr

                ElseIf precessorPrtDetail Is Nothing And Not SuccessorPrtDetail Is Nothing Then

                    neueLfdNr = SuccessorPrtDetail.LfdNr / 2

                ElseIf Not precessorPrtDetail Is Nothing And Not SuccessorPrtDetail Is Nothing Then

                    Dim lfdnr1 As Double = precessorPrtDetail.LfdNr
                    Dim lfdnr2 As Double = SuccessorPrtDetail.LfdNr
                    neueLfdNr = (lfdnr1 + lfdnr2) / 2

                End If

                'Nun dieses Bauteil einfügen
                NewDetail = New cKoBKBNetDetail()
                ' The new detail inherits database, Ko ID and owning net from this object and sits
                ' exactly one level below the parent, e.g. parent HierStufe 2 gives 3.
                NewDetail.FullDatabaseName = Me.DBNameOfDetail
                NewDetail.KoID = Me.ID
                NewDetail.KoBKBNetParent = Me
                NewDetail.Kennung = "BAUNR"
                NewDetail.ParentID = parParentBKBNetDetailID
                NewDetail.HierStufe = ParentDetail.HierStufe + 1
                NewDetail.Nr = parBauteilNr
                NewDetail.Bezeichnung = parBauteilBez
                NewDetail.MWSt = Me.MWStLosBauFre
                NewDetail.LfdNr = 0
                ' EPFaktor is set to 1 before AddBKBNetDetail so that its development-time warning
                ' about a zero factor is not triggered.
                NewDetail.EPFaktor = 1

                ' Saves the new detail and adds it to the collection and the tree. This must
                ' happen before the re-parenting, because the moved children then point at a
                ' detail that is already registered.
                Me.AddBKBNetDetail(NewDetail)

                ' With a non-Nothing parent these are only the parent's direct children of each
                ' Kennung, keyed by their "D"-keys. They are taken after the new BAUNR was added,
                ' and BAUNR is not among the three Kennungen, so the new detail is never in these
                ' lists.
                Dim collDIN As Hashtable = Me.getBKBDetailColOfKennung("DINNR", ParentDetail)
                Dim collFRE As Hashtable = Me.getBKBDetailColOfKennung("FRENR", ParentDetail)
                Dim collELE As Hashtable = Me.getBKBDetailColOfKennung("ELENR", ParentDetail)

                If collDIN.Count > 0 Or collFRE.Count > 0 Or collELE.Count > 0 Then

                    ' Re-parenting, then fillTreeByColl, then recalculation is the order used
                    ' here. The recalculation runs for both GPBudget and GPSchaetz on each of the
                    ' three moved groups.
                    Me.giveNewParent(collDIN, NewDetail)
                    Me.giveNewParent(collFRE, NewDetail)
                    Me.giveNewParent(collELE, NewDetail)

                    Me.fillTreeByColl()

                    'Jetzt musste noch die Summen richtig verrechnen
                    Me.NewCalcByColl(collDIN, "GPBudget", False)
                    Me.NewCalcByColl(collDIN, "GPSchaetz", False)
                    Me.NewCalcByColl(collFRE, "GPBudget", False)
                    Me.NewCalcByColl(collFRE, "GPSchaetz", False)
                    Me.NewCalcByColl(collELE, "GPBudget", False)
                    Me.NewCalcByColl(collELE, "GPSchaetz", False)

                End If 'If collDIN.Count > 0 Or collFRE.Count > 0 Or collELE.Count > 0 Then

            End If 'If bStartNachBauteil Then

        End If 'If KoBKBNetDetailCol.ContainsKey("D" & CStr(parParentBKBNetDetailID)) Then

        Return NewDetail

    End Function

    ''' <summary>
    ''' A detail with Exist = 0 is saved as new, and any other detail is reloaded. Either way it is
    ''' then registered in the collection and, if its parent node is cached, in the tree.
    ''' </summary>
    Public Sub AddBKBNetDetail(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        If parKoBKBNetDetail.Exist = 0 Then
            ' A zero EPFaktor only shows a message box in development builds and does not stop the
            ' save.
            If parKoBKBNetDetail.EPFaktor = 0 Then
                If FunktionenNET.bIstEntwicklungNET Then
                    MsgBox("parKoBKBNetDetail.EPFaktor = 0 - AddBKBNetDetail")
                End If
            End If
            parKoBKBNetDetail.Speichern()
        Else
            parKoBKBNetDetail.Laden()
        End If

        ' The key is built from the ID after Speichern or Laden, so the ID the detail holds at
        ' that point is the one used.
        insOneDetailRecToCol(parKoBKBNetDetail)
        insOneDetailRecToTree(parKoBKBNetDetail)

    End Sub

    ''' <summary>
    ''' Always saves the given detail. If a detail with the same key is already held, Laden is
    ''' called on that held instance and the given object is not stored. Otherwise the given object
    ''' is added to the collection and the tree.
    ''' </summary>
    Public Sub AddBKBNetDetailTakeValues(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        parKoBKBNetDetail.Speichern()
        Dim strKey As String = "D" & parKoBKBNetDetail.ID

        If KoBKBNetDetailCol.Contains(strKey) Then
            'Hier noch die Werte des Parameter übergeben
            'geht derzeit nur für das Produkt aus der BKBNetDetail

            Dim olDetail As cKoBKBNetDetail = KoBKBNetDetailCol(strKey)
            ' The held instance, not the parameter, is refreshed here, so other references to the
            ' held object see the reloaded values.
            olDetail.Laden()

        Else

            insOneDetailRecToCol(parKoBKBNetDetail)
            insOneDetailRecToTree(parKoBKBNetDetail)

        End If

    End Sub

    ''' <summary>
    ''' The database row is deleted only when the detail exists in it (Exist = 1). The collection
    ''' entry and the tree node are removed in either case.
    ''' </summary>
    Private Sub DelBKBNetDetail(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        If parKoBKBNetDetail.Exist = 1 Then
            parKoBKBNetDetail.Loeschen()
        End If

        delOneDetailRecFromCol(parKoBKBNetDetail)
        delOneDetailRecFromTree(parKoBKBNetDetail)

    End Sub

    ''' <summary>
    ''' Deletes a whole branch: the node's detail and all details collected below it are dropped
    ''' from the collection and the node cache, the node is detached from the tree, and their rows
    ''' are removed with three bulk DELETE statements.
    ''' </summary>
    Private Sub delAst(ByVal parNodeToDeleteWithChilds As TreeNode)

        ''Bin derzeit nicht als Rekursion if NodesMitDetailInCol(Node.third) = 0 dann delOneDetailRecFromTree
        ''So läuft es ohne Laufzeitfehler

        Dim strMassenDelWhere As String = ""

        Dim deleteDetail As cKoBKBNetDetail = CType(parNodeToDeleteWithChilds.Tag, cKoBKBNetDetail)
        ' The ID list starts with the branch root and each child ID is appended with a comma, e.g.
        ' root 7 with children 12 and 15 gives "7,12,15" for the IN clauses.
        strMassenDelWhere = CStr(deleteDetail.ID)

        Dim ChildDetailColToDel As New Hashtable
        Me.getAllChildsBKBNetDetailRekursiv(parNodeToDeleteWithChilds, ChildDetailColToDel)

        ' Child details are not deleted one by one with Loeschen. Their rows go only through the
        ' bulk statements below, and their tree nodes go when the root node is removed.
        For Each detailRek As cKoBKBNetDetail In ChildDetailColToDel.Values()
            strMassenDelWhere &= "," & detailRek.ID
            Me.delOneDetailRecFromCol(detailRek)
            TvDetailTreeNodeCache.Remove("D" & detailRek.ID)
        Next detailRek

        ' Removing the root node detaches its whole subtree, and the cache entries for the
        ' children were already dropped in the loop above.
        parNodeToDeleteWithChilds.Nodes.Clear()
        parNodeToDeleteWithChilds.Remove()
        TvDetailTreeNodeCache.Remove("D" & deleteDetail.ID)
        Me.delOneDetailRecFromCol(deleteDetail)

        Dim strSQL As String

        ' The quantity rows in TabMassen and TabMasHead that are linked to these details through
        ' KennVon 'KSDETAIL' are deleted before the detail rows themselves. All three statements
        ' run against the branch root's database.
        strSQL = "DELETE FROM TabMassen WHERE IdVon IN (" & strMassenDelWhere & ") AND KennVon = 'KSDETAIL'"
        BPDBEngine.SetUpNonSELECT(deleteDetail.FullDatabaseName, strSQL)

        strSQL = "DELETE FROM TabMasHead WHERE IdVon IN (" & strMassenDelWhere & ") AND KennVon = 'KSDETAIL'"
        BPDBEngine.SetUpNonSELECT(deleteDetail.FullDatabaseName, strSQL)

        strSQL = "DELETE FROM BKBNetDetail WHERE ID IN (" & strMassenDelWhere & ")"
        BPDBEngine.SetUpNonSELECT(deleteDetail.FullDatabaseName, strSQL)

    End Sub

#Region "Col-Methoden"

    ''' <summary>
    ''' Adds a detail under its "D"-key only if that key is not present yet, so an already held
    ''' instance is kept and a duplicate add is ignored.
    ''' </summary>
    Private Sub insOneDetailRecToCol(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        Dim strKey As String = "D" & parKoBKBNetDetail.ID
        If Not KoBKBNetDetailCol.Contains(strKey) Then

            KoBKBNetDetailCol.Add(strKey, parKoBKBNetDetail)

        End If

    End Sub

    ''' <summary>
    ''' Removes the entry if present. An absent key is a no-op.
    ''' </summary>
    Private Sub delOneDetailRecFromCol(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        Dim strKey As String = "D" & parKoBKBNetDetail.ID
        If KoBKBNetDetailCol.Contains(strKey) Then
            KoBKBNetDetailCol.Remove(strKey)
        End If

    End Sub

    ''' <summary>
    ''' Creates a tree node only if the detail has none yet and its parent's node is cached. If the
    ''' parent node is missing, nothing is added and no error is raised, so parents must be inserted
    ''' before their children.
    ''' </summary>
    Private Sub insOneDetailRecToTree(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        Dim strKeyParent As String
        Dim strKey As String
        Dim ParentNode As TreeNode
        Dim NewNode As TreeNode

        If Not TvDetailTreeNodeCache.Contains("D" & parKoBKBNetDetail.ID) Then

            strKeyParent = "D" & parKoBKBNetDetail.ParentID

            strKey = "D" & parKoBKBNetDetail.ID

            If TvDetailTreeNodeCache.Contains(strKeyParent) Then

                ParentNode = CType(TvDetailTreeNodeCache(strKeyParent), TreeNode)
                If ParentNode IsNot Nothing Then

                    NewNode = New TreeNode

                    ' The node Name repeats the cache key, Text shows the detail number, Tag holds
                    ' the detail object (delAst reads it back), and the Kennung selects the state
                    ' image.
                    NewNode.Name = strKey
                    NewNode.Text = parKoBKBNetDetail.Nr
                    NewNode.Tag = parKoBKBNetDetail
                    NewNode.StateImageKey = parKoBKBNetDetail.Kennung

                    ParentNode.Nodes.Add(NewNode)
                    TvDetailTreeNodeCache.Add(strKey, NewNode)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Any exception during the cache lookup is swallowed. The Finally block then removes the node
    ''' only if it was found.
    ''' </summary>
    Private Sub delOneDetailRecFromTree(ByVal parKoBKBNetDetail As cKoBKBNetDetail)

        'Wenn Node noch untergeordnete Nodes hat wird er nicht gelöscht!!!
        Dim NodeToDel As TreeNode = Nothing

        Try
            If TvDetailTreeNodeCache.Contains("D" & parKoBKBNetDetail.ID) Then

                NodeToDel = CType(TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), TreeNode)

            End If

        Catch ex As Exception

        Finally

            If Not NodeToDel Is Nothing Then
                ' TreeNode.Remove detaches the node together with all its child nodes, but only
                ' this detail's own key is dropped from the node cache.
                NodeToDel.Remove()
                TvDetailTreeNodeCache.Remove("D" & parKoBKBNetDetail.ID)
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Returns the depth of the deepest node below the first root node, counting the root as 0. It
    ''' returns -1 for an empty tree, and further root nodes are not examined.
    ''' </summary>
    Private Function getMaxLevelOfTvDetailTree() As Integer

        Dim iTreeLevel As Integer = -1
        Dim iCurrentLevel As Integer = -1

        If Me.TvDetailTree.Nodes.Count > 0 Then
            Me.getMaxLevelOfTvDetailTreeRek(Me.TvDetailTree.Nodes(0), iTreeLevel, iCurrentLevel)
        End If

        Return iTreeLevel

    End Function

    ''' <summary>
    ''' parCurrentLevel is passed ByVal so each branch counts from its own depth, while parTreeLevel
    ''' is ByRef and keeps the maximum. Example: for root, child and grandchild, the levels reached
    ''' are 0, 1 and 2, so the result is 2.
    ''' </summary>
    Private Sub getMaxLevelOfTvDetailTreeRek(ByVal parNode As TreeNode, ByRef parTreeLevel As Integer, ByVal parCurrentLevel As Integer)

        parCurrentLevel += 1

        If parTreeLevel < parCurrentLevel Then
            parTreeLevel = parCurrentLevel
        End If

        For Each ChildNode As TreeNode In parNode.Nodes

            getMaxLevelOfTvDetailTreeRek(ChildNode, parTreeLevel, parCurrentLevel)

        Next

    End Sub

    ''' <summary>
    ''' True as soon as any detail in the collection, at any level, has the given Kennung.
    ''' </summary>
    Private Function bHasDetailOfKennung(ByVal parKennung As String) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim KoBKBNetDetail As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If KoBKBNetDetail.Kennung = parKennung Then

                bReturn = True

                Exit While

            End If

        End While

        Return bReturn

    End Function

    ''' <summary>
    ''' True if some detail in the collection has the given parent as its direct parent (by
    ''' ParentID) and the given Kennung. Deeper descendants are not counted.
    ''' </summary>
    Public Function bParentHasDetailOfKennung(ByVal parBKBNetDetailParent As cKoBKBNetDetail, ByVal parKennung As String) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If BKBDetailR.ParentID = parBKBNetDetailParent.ID AndAlso BKBDetailR.Kennung = parKennung Then

                bReturn = True

                Exit While

            End If

        End While

        Return bReturn

    End Function

    ''' <summary>
    ''' Checks only direct children, by ParentID and Kennung, against the in-memory collection and
    ''' not the database.
    ''' </summary>
    Public Function bHasChildrenOfKennung(ByVal parParentDetail As cKoBKBNetDetail, ByVal parKennung As String) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If BKBDetailR.ParentID = parParentDetail.ID AndAlso BKBDetailR.Kennung = parKennung Then

                bReturn = True

                Exit While

            End If

        End While

        Return bReturn

    End Function

    ''' <summary>
    ''' Like the two-argument overload, but the child's subtype must also match. The subtype is
    ''' FRENRTyp for FRENR and ELENRTyp for ELENR, and "" for any other Kennung or when the type is
    ''' Nothing. For example, an FRENR child whose FRENRTyp is Nothing only matches parKennungSubTyp
    ''' "".
    ''' </summary>
    Public Function bHasChildrenOfKennung(ByVal parParentDetail As cKoBKBNetDetail, parKennung As String, parKennungSubTyp As String) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If BKBDetailR.ParentID = parParentDetail.ID AndAlso BKBDetailR.Kennung = parKennung Then
                Dim thisKennungSubTyp As String = ""

                If BKBDetailR.Kennung = "FRENR" AndAlso BKBDetailR.FRENRTyp IsNot Nothing Then
                    thisKennungSubTyp = BKBDetailR.FRENRTyp
                End If
                If BKBDetailR.Kennung = "ELENR" AndAlso BKBDetailR.ELENRTyp IsNot Nothing Then
                    thisKennungSubTyp = BKBDetailR.ELENRTyp
                End If

                If parKennungSubTyp = thisKennungSubTyp Then
                    bReturn = True

                    Exit While
                End If

            End If

        End While

        Return bReturn

    End Function

    ''' <summary>
    ''' True when the entry already has new positions (FRENR of type POSITION) as direct children.
    ''' </summary>
    Public Function bHasChildrenfromPosNeu(ByVal parParentDetail As cKoBKBNetDetail) As Boolean
        Return bHasChildrenOfKennung(parParentDetail, "FRENR", "POSITION")
    End Function

    ''' <summary>
    ''' True if at least one detail in the collection names this detail as its ParentID.
    ''' </summary>
    Public Function bHasChildren(ByVal parParentDetail As cKoBKBNetDetail) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If BKBDetailR.ParentID = parParentDetail.ID Then

                bReturn = True

                Exit While

            End If

        End While

        Return bReturn

    End Function



    ''' <summary>
    ''' Matches Kennung together with an exact hierarchy level. insBauteil uses level 1 to find lots
    ''' or DIN groups directly below the project.
    ''' </summary>
    Private Function bHasDetailOfKennung(ByVal parKennung As String, ByVal parHierStufe As Long) As Boolean

        Dim bReturn As Boolean = False

        Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
        While enumD.MoveNext()

            Dim DictionaryEntryD As DictionaryEntry = enumD.Current

            Dim KoBKBNetDetail As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

            If KoBKBNetDetail.HierStufe = parHierStufe AndAlso KoBKBNetDetail.Kennung = parKennung Then

                bReturn = True

                Exit While

            End If

        End While

        Return bReturn

    End Function

    ''' <summary>
    ''' With parent Nothing, collects every detail of the Kennung in the whole net. Otherwise it
    ''' collects only direct children of that parent. The result is a new Hashtable that keeps the
    ''' original "D"-keys and is empty when nothing matches.
    ''' </summary>
    Public Function getBKBDetailColOfKennung(ByVal parKennung As String, ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As Hashtable

        Dim collBKBNetDetail As New Hashtable

        If parKoBKBNetDetailParent Is Nothing Then

            Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
            While enumD.MoveNext()

                Dim DictionaryEntryD As DictionaryEntry = enumD.Current

                Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

                If BKBDetailR.Kennung = parKennung Then

                    collBKBNetDetail.Add(DictionaryEntryD.Key, BKBDetailR)

                End If

            End While

        Else

            Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
            While enumD.MoveNext()

                Dim DictionaryEntryD As DictionaryEntry = enumD.Current

                Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

                If BKBDetailR.ParentID = parKoBKBNetDetailParent.ID AndAlso BKBDetailR.Kennung = parKennung Then

                    collBKBNetDetail.Add(DictionaryEntryD.Key, BKBDetailR)

                End If

            End While

        End If

        Return collBKBNetDetail

    End Function

    ''' <summary>
    ''' With a parent, this collects embedded ELENR details anywhere below it, not only direct
    ''' children, by comparing paths. The path must start with the parent's Pfad and be strictly
    ''' longer, so the parent itself is never included.
    ''' </summary>
    Public Function getBKBDetailColOfELENREingebunden(ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As Hashtable

        Dim collBKBNetDetail As New Hashtable

        If parKoBKBNetDetailParent Is Nothing Then

            Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
            While enumD.MoveNext()

                Dim DictionaryEntryD As DictionaryEntry = enumD.Current

                Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

                If BKBDetailR.Kennung = "ELENR" AndAlso BKBDetailR.ELEEingebunden Then

                    collBKBNetDetail.Add(DictionaryEntryD.Key, BKBDetailR)

                End If

            End While

        Else

            Dim strColPathP As String = parKoBKBNetDetailParent.Pfad

            Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
            While enumD.MoveNext()

                Dim DictionaryEntryD As DictionaryEntry = enumD.Current

                Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

                If BKBDetailR.Kennung = "ELENR" AndAlso BKBDetailR.ELEEingebunden Then

                    Dim strColPath As String = BKBDetailR.Pfad
                    If strColPath.Length > strColPathP.Length AndAlso strColPath.StartsWith(strColPathP) Then

                        collBKBNetDetail.Add(DictionaryEntryD.Key, BKBDetailR)

                    End If

                End If

            End While

        End If

        Return collBKBNetDetail

    End Function


    ''' <summary>
    ''' Returns every DINNR detail whose Pfad, split on "DINNR__", gives exactly three parts, i.e.
    ''' whose path contains that marker exactly twice.
    ''' </summary>
    Public Function getBKBDetailDINNRColOfStufe(ByVal parStufe As Integer) As Hashtable

        Dim collReturn As New Hashtable

        'Alle Direkthinzufügungen komplett neu berechnen
        Dim NewCalcAllDirectInputHinzu As Boolean = True

        Dim strTrenn(0) As String
        strTrenn(0) = "DINNR__"

        If NewCalcAllDirectInputHinzu Then

            Dim enumD As IDictionaryEnumerator = Me.KoBKBNetDetailCol.GetEnumerator()
            While enumD.MoveNext()
                Dim DictionaryEntryD As DictionaryEntry = enumD.Current
                Dim BKBDetailR As cKoBKBNetDetail = CType(DictionaryEntryD.Value, cKoBKBNetDetail)

                If BKBDetailR.Kennung = "DINNR" AndAlso _
                    BKBDetailR.Pfad.Split(strTrenn, StringSplitOptions.None).Length() = 3 Then
                    collReturn.Add(DictionaryEntryD.Key, BKBDetailR)
                End If
            End While
        End If

        Return collReturn

    End Function

    ''' <summary>
    ''' Queries the smallest non-zero LfdNr among this net's direct children of the given parent. It
    ''' returns 0 when the parent is Nothing (after a message) or when no such child exists, because
    ''' MIN then yields DBNull.
    ''' </summary>
    Public Function GetMINDetailLfdNrOfParentNot0(ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As Double

        Dim strSQL As String = ""
        Dim ReturnValue As Object = Nothing

        If parKoBKBNetDetailParent Is Nothing Then

            MsgBox("cKoBKBNet.GetMINDetailLfdNrOfParentNot0: Der Parameter (parKoBKBNetDetailParent) darf nicht Nothing sein!!!", MsgBoxStyle.SystemModal, "Should not appear")

            Return 0

        Else

            strSQL = "SELECT MIN(LfdNr) AS MINLfdNr FROM BKBNetDetail WHERE KoID = " & Me.ID.ToString & " "
            strSQL &= "AND ParentID = " & parKoBKBNetDetailParent.ID.ToString & " "
            strSQL &= "AND LfdNr <> 0 "

            ' The result column is read by its upper-cased alias, and row 0 always exists because
            ' an aggregate query returns one row.
            ReturnValue = BPDBEngine.SetUpSELECT(parKoBKBNetDetailParent.FullDatabaseName, strSQL)(0).Item("MINLfdNr".ToUpper)

        End If

        If IsDBNull(ReturnValue) Then
            Return 0
        End If

        Return CDbl(ReturnValue)

    End Function

    ''' <summary>
    ''' This query filters on the passed detail's ParentID, not its ID. It therefore returns the
    ''' largest LfdNr among that detail and its siblings, zeros included, and 0 when MAX is DBNull.
    ''' </summary>
    Public Function GetMAXDetailLfdNrOfParent(ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As Double

        Dim strSQL As String = ""

        If parKoBKBNetDetailParent Is Nothing Then

            MsgBox("cKoBKBNet.GetMAXDetailLfdNrOfParent: Der Parameter (parKoBKBNetDetailParent) darf nicht Nothing sein!!!", MsgBoxStyle.SystemModal, "Should not appear")
            Return 0

        Else

            strSQL = "SELECT MAX(LfdNr) AS MAXLfdNr FROM BKBNetDetail WHERE KoID = " & Me.ID.ToString & " "
            strSQL &= "AND ParentID = " & parKoBKBNetDetailParent.ParentID.ToString & " "

            Dim ReturnValue As Object
            ReturnValue = BPDBEngine.SetUpSELECT(parKoBKBNetDetailParent.FullDatabaseName, strSQL)(0).Item("MAXLfdNr".ToUpper)

            If IsDBNull(ReturnValue) Then
                Return 0
            Else
                Return CDbl(ReturnValue)
            End If

        End If

    End Function

    ''' <summary>
    ''' Picks the direct child with the largest LfdNr from the in-memory child list. Only values
    ''' above 0 count, and on a tie the first child found is kept, so LfdNr 0, 2, 5, 5 returns the
    ''' first child with 5. It returns Nothing when there are no children or none has a positive
    ''' LfdNr.
    ''' </summary>
    Public Function GetDetailWithMAXLfdNrOfParent(ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As cKoBKBNetDetail

        Dim oReturnBKBDetail As cKoBKBNetDetail = Nothing

        If parKoBKBNetDetailParent Is Nothing Then

            MsgBox("cKoBKBNet.GetMAXDetailLfdNrOfParent: Der Parameter (parKoBKBNetDetailParent) darf nicht Nothing sein!!!", MsgBoxStyle.SystemModal, "Should not appear")

            Return oReturnBKBDetail

        Else

            Dim col As Collection = parKoBKBNetDetailParent.KoBKBNetParent.getAllDirectChildsBKBNetDetail(parKoBKBNetDetailParent)
            Dim dMaxLfdNr As Double = 0
            For Each child As cKoBKBNetDetail In col
                If child.LfdNr > dMaxLfdNr Then
                    oReturnBKBDetail = child
                    dMaxLfdNr = oReturnBKBDetail.LfdNr
                End If
            Next

            Return oReturnBKBDetail 'Es kann sein, dass kein Buckel am Parent ist

        End If

    End Function

    ''' <summary>
    ''' Returns the largest LfdNr of the nets in this project with the same NachLBoderDIN and
    ''' bVergl. Both NachLBoderDIN and ProjektID must be set first, otherwise a message is shown and
    ''' 0 is returned.
    ''' </summary>
    Public Function GetMAXLfdNr() As Double

        Dim strSQL As String = ""
        Dim ReturnValue As Object = Nothing

        If Me.NachLBoderDIN <> "" Then

            If Me.ProjektID > 0 Then

                strSQL = "SELECT MAX(LfdNr) AS MAXLfdNr FROM BKBNet WHERE ProjektID = " & ProjektID & " "
                strSQL &= "AND NachLBoderDIN = '" & Me.NachLBoderDIN.Replace("'", "''") & "' "
                ' CInt of a Boolean in VB gives -1 for True and 0 for False, so bVergl is compared
                ' with -1 or 0.
                strSQL &= "AND bVergl = " & CStr(CInt(Me.bVergl))

                ' A failing query is swallowed and leaves ReturnValue as Nothing, which the check
                ' below turns into 0, the same as an empty result.
                Try
                    ReturnValue = BPDBEngine.SetUpSELECT(Me.FullDatabaseName, strSQL)(0).Item("MAXLfdNr".ToUpper)
                Catch ex As Exception

                End Try


                If IsDBNull(ReturnValue) Or ReturnValue Is Nothing Then
                    Return 0
                Else

                    Return CDbl(ReturnValue)
                End If

            Else

                MsgBox("Im Objekt der Klasse cKoBKBNet müssen die Properties 'NachLBoderDIN, ProjektID, bVergl' vor Aufruf von GetMAXLfdNr bestückt werden!!!")

            End If

        Else

            MsgBox("Im Objekt der Klasse cKoBKBNet müssen die Properties 'NachLBoderDIN, ProjektID, bVergl' vor Aufruf von GetMAXLfdNr bestückt werden!!!")

        End If

        Return 0

    End Function

    ''' <summary>
    ''' Counts every row in BKBNetDetail of the project's file, built from the BKB folder, the
    ''' project number and ".BP3KS", without a KoID filter. It returns -1 after a message when there
    ''' is no project parent.
    ''' </summary>
    Private Function GetCountBKBNetDetail() As Long

        If Not Me.KoProjektParent Is Nothing Then

            Dim strSQL As String

            Dim strPfad As String = ModBpIniNET.WinPfad("BKB", False) & Me.KoProjektParent.ProNr & ".BP3KS"

            strSQL = "SELECT COUNT(*) AS ANZRec FROM BKBNetDetail"

            Return BPDBEngine.SetUpSELECT(strPfad, strSQL)(0).Item("ANZRec".ToUpper)

        Else
            MsgBox("Fehler in cKoBKBNet.GetCountBKBNetDetail: KoProjektParent ist Nothing", MsgBoxStyle.Information, "Kostenschaetzung")

            Return -1

        End If

    End Function

#End Region



    ''' <summary>
    ''' Folgende Berechnung wird durchgeführt, hier mehrstufig reel mit JOIN nachziehen oder den Coll. übergeben
    ''' 1. Berechnung der übergeordneten InputSummen des Parents
    ''' 2. Berechnung der übergeordneten DirektInputSummen des Parents
    ''' 3. Berechnung des Parents selbst kommt hier nicht darauf an er wird fast ausschiesslich über joins abgerechnet!!!
    ''' 4. Berechnung der übergeordneten Gruppen und Summen ausgelöst durch den Parent
    ''' </summary>
    ''' <param name="parKoBKBNetDetail"></param>
    ''' <param name="parSpalteToCalc"></param>
    ''' <param name="conn"></param>
    ''' <remarks></remarks>
    Public Sub NewCalc(ByVal parKoBKBNetDetail As cKoBKBNetDetail, parSpalteToCalc As String, Optional ByVal conn As OleDbStandIn.OleDbConnection = Nothing, Optional parSaveChangedOnly As Boolean = False)

        ' bNoNewCalc turns off all recalculation through this method, for example during bulk
        ' changes.
        If bNoNewCalc = True Then
            Exit Sub
        End If

        'Auf gar keinen Fall wenn es sich um ein Subelement handelt, da hier die AVA-Tabellen verwendet werden!!!
        If parKoBKBNetDetail.DetailIsSUBELEMENT Then Exit Sub

        Dim strKeyParent As String = "D" & parKoBKBNetDetail.ParentID
        Dim strKey As String = "D" & parKoBKBNetDetail.ID

        Const bTiefenBerechnung As Boolean = True

        Dim NodeToRefresh As TreeNode = Nothing


        ' The detail is marked as changed before the recursion starts, so the flag is already set
        ' however the recalculation is reached.
        parKoBKBNetDetail.WertChanged = True

        ' Recalculation starts at the parent's cached node. If that node is not cached, it starts
        ' at the first root node of the tree instead.
        If TvDetailTreeNodeCache.Contains(strKeyParent) Then

            NodeToRefresh = CType(TvDetailTreeNodeCache(strKeyParent), TreeNode)

        End If

        If NodeToRefresh IsNot Nothing Then
            NewCalcByTreeRekursiv(NodeToRefresh, parSpalteToCalc, conn, parSaveChangedOnly)
        Else

            Try
                ' On an empty tree Nodes(0) throws. The exception is caught and
                ' NewCalcByTreeRekursiv is then called with Nothing.
                NodeToRefresh = TvDetailTree.Nodes(0)
            Catch
                NodeToRefresh = Nothing
            End Try

            NewCalcByTreeRekursiv(NodeToRefresh, parSpalteToCalc, conn, parSaveChangedOnly)
        End If

    End Sub


End Class
