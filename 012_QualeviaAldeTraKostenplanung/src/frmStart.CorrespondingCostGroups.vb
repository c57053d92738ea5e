' Transfers estimate or budget values from a source cost structure into a target structure whose
' detail tree follows another numbering scheme, using a cost group table named after the target's
' scheme. Each source DIN or free-number node is matched through the chosen number property to a
' cost group. That group's chain of ancestors is rebuilt in the target tree under the matching Los
' and Bauteil nodes, and the source value is added to the resulting node and saved. Values that
' find no cost group are summed per Los/Bauteil key and written as extra free entries, or as one
' entry under the root when the source has neither Los nor Bauteil. A recursive correction of the
' target tree runs last, so it sees every value inserted before it.
Imports C1.Win.C1FlexGrid
Imports Kostenplanung
Imports BP.bpDBDElemente

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "Kopieren"

#Region "Entsprechende KGs zuordnen"
    ''' <param name="parPropertyName">LBNr oder DIN06Nr oder DIN18Nr</param>
    Private Sub addKorresponding_KGs(parBKBNetQuelle As cKoBKBNet, parBKBNetZiel As cKoBKBNet, parGPSCHAETZorGPBUDGET As String, parPropertyName As String)
        ' Any string other than exactly "GPSCHAETZ" selects the budget path, where
        ' GPBudgetDiffZuChilds is read from source nodes and GPBudget is written to the target.
        Dim isGPSCHAETZ As Boolean = parGPSCHAETZorGPBUDGET = "GPSCHAETZ"
        Dim BKBNetQuelle As cKoBKBNet = parBKBNetQuelle
        Dim BKBNetZiel As cKoBKBNet = parBKBNetZiel
        ' Only these four names map to a number property read further down; any other name shows a
        ' message and returns before the target is touched.
        Select Case parPropertyName
            Case "DIN06Nr",
                 "DIN18Nr",
                 "LBNr",
                 "DINFreiNr"
                'Weiter geht es
            Case Else
                MsgBox("Falscher PropertyName übergeben bei addKorresponding_KGs. PropertyName = '" & parPropertyName & "'", MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
                Exit Sub
        End Select

        Dim Quell_NachLBOderDIN As String = BKBNetQuelle.NachLBoderDIN
        Dim Ziel_NachLBOderDIN As String = BKBNetZiel.NachLBoderDIN
        ' The cost group table is looked up by the target's scheme name. An ID of 0 after Laden
        ' means no table was found, and the method returns without transferring anything or
        ' running the final correction.
        Dim KoKostenGrpHead As New cKoKostenGrpHead
        KoKostenGrpHead.Name = Ziel_NachLBOderDIN
        KoKostenGrpHead.Laden()
        If KoKostenGrpHead.ID = 0 Then
            Exit Sub
        End If

        ' Both flags come from the source and decide whether Los and Bauteil numbers go into
        ' grouping keys and into the descent through the target tree, which looks for target nodes
        ' with the same numbers.
        Dim hasBauteil As Boolean = BKBNetQuelle.HasBauteil
        Dim hasLos As Boolean = BKBNetQuelle.HasLos
        Dim DINNRCol_All_DINNummernNode As New Hashtable
        ' The called method fills the Hashtable passed in; only its Values are used, and Hashtable
        ' enumeration order is not tree order.
        BKBNetQuelle.getAllBKBNetDetail_ErrechnetFalse_WertNotNull(parGPSCHAETZorGPBUDGET, DINNRCol_All_DINNummernNode)
        ' gpBud_all sums every unassignable value. gpBudCol holds the same values split per
        ' Los/Bauteil key and gets entries only when the source has Los or Bauteil.
        Dim gpBud_all As Decimal = 0
        Dim gpBudCol As New Collection
        ' checkFRE is a string of ";key;" entries recording DIN ancestors already reached from
        ' POSITION free entries, so each such ancestor is transferred only once however many
        ' positions sit below it.
        Dim checkFRE As String = ""
        For Each BKBNetDet As cKoBKBNetDetail In DINNRCol_All_DINNummernNode.Values
            Dim DINNummernNode As Boolean = True
            ' Nodes with any other Kennung are skipped entirely.
            If Not (BKBNetDet.Kennung = "DINNR" Or BKBNetDet.Kennung = "FRENR") Then
                DINNummernNode = False
            End If
            If DINNummernNode Then
                Dim DINNRNodeNet As cKoBKBNetDetail = BKBNetDet
                Dim isAlreadyFreiFertig As Boolean = False
                ' A POSITION free entry is replaced by its nearest DINNR ancestor, but only when
                ' its parent has no DINNR below it; otherwise DINNRNodeNet becomes Nothing and the
                ' position's own value is treated as unassignable.
                If DINNRNodeNet.Kennung = "FRENR" AndAlso
                    DINNRNodeNet.FRENRTyp = "POSITION" Then
                    Dim FreiNode As cKoBKBNetDetail = BKBNetQuelle.GetParent(DINNRNodeNet)
                    Dim tmpDINNRCol As Hashtable = BKBNetQuelle.getBKBDetailColOfKennung("DINNR", FreiNode)
                    If tmpDINNRCol.Count = 0 Then
                        ' Climbs until a DINNR ancestor is found or the top is passed; in the
                        ' latter case DINNRNodeNet ends as Nothing and the position is booked as
                        ' unassignable below.
                        While Not DINNRNodeNet Is Nothing
                            DINNRNodeNet = BKBNetQuelle.GetParent(DINNRNodeNet)
                            If DINNRNodeNet Is Nothing Then
                                Exit While
                            ElseIf DINNRNodeNet.Kennung = "DINNR" Then
                                Exit While
                            End If
                        End While

                        If Not DINNRNodeNet Is Nothing Then
                            Dim lonr As String = ""
                            Dim btnr As String = ""
                            Dim key_Lo_Ba As String = ""
                            If hasLos Or hasBauteil Then
                                DINNRNodeNet.GetLosNr_BTNr(lonr, btnr)
                                If hasLos Then
                                    key_Lo_Ba = lonr & Chr(158)
                                End If
                                If hasBauteil Then
                                    key_Lo_Ba = key_Lo_Ba & btnr & Chr(158)
                                End If
                            End If
                            key_Lo_Ba = key_Lo_Ba & DINNRNodeNet.Nr
                            ' Without Los or Bauteil, DIN "300" gives ";300;", which the Contains
                            ' test does not find inside an earlier ";1300;". With Los "1" and
                            ' Bauteil "A" the key is ";1", Chr(158), "A", Chr(158), "300;".
                            key_Lo_Ba = ";" & key_Lo_Ba & ";"
                            ' A repeat marks the node as done so the ancestor's value is not added
                            ' twice; the first occurrence is recorded and then transferred like
                            ' any DINNR node.
                            If checkFRE.Contains(key_Lo_Ba) Then
                                isAlreadyFreiFertig = True
                            Else
                                checkFRE = checkFRE & key_Lo_Ba
                            End If
                        End If
                    Else
                        DINNRNodeNet = Nothing
                    End If
                End If
                If isAlreadyFreiFertig = False Then
                    Dim Lo_Node_Ab As String = ""
                    Dim Ba_Node_Ab As String = ""
                    ' No mappable DIN node, so the source node's own value is booked as
                    ' unassignable, both in the per-key sum and in the overall total.
                    If DINNRNodeNet Is Nothing Then

                        DINNRNodeNet = BKBNetDet
                        If hasLos Or hasBauteil Then
                            DINNRNodeNet.GetLosNr_BTNr(Lo_Node_Ab, Ba_Node_Ab)

                            ' Key format shared with the later lookup: Los only gives "1", Bauteil
                            ' only gives "A", both give "1;A".
                            Dim key_Lo_Ba As String = ""
                            If hasLos Then
                                key_Lo_Ba = Lo_Node_Ab
                            End If
                            If hasLos And hasBauteil Then
                                key_Lo_Ba = key_Lo_Ba & ";"
                            End If
                            If hasBauteil Then
                                key_Lo_Ba = key_Lo_Ba & Ba_Node_Ab
                            End If
                            ' Collection items cannot be changed in place, so an existing sum is
                            ' removed and re-added under the same key.
                            If Not gpBudCol.Contains(key_Lo_Ba) Then
                                Dim Budget As Decimal = 0
                                If isGPSCHAETZ Then
                                    Budget = DINNRNodeNet.GPSchaetz
                                Else
                                    Budget = DINNRNodeNet.GPBudgetDiffZuChilds
                                End If
                                gpBudCol.Add(Budget, key_Lo_Ba)
                            Else
                                Dim Budget As Decimal = gpBudCol(key_Lo_Ba)
                                If isGPSCHAETZ Then
                                    Budget = Budget + DINNRNodeNet.GPSchaetz
                                Else
                                    Budget = Budget + DINNRNodeNet.GPBudgetDiffZuChilds
                                End If
                                gpBudCol.Remove(key_Lo_Ba)
                                gpBudCol.Add(Budget, key_Lo_Ba)
                            End If
                        End If
                        ' The total is kept even without Los or Bauteil, where it is the only
                        ' record of the value.
                        If isGPSCHAETZ Then
                            gpBud_all = gpBud_all + DINNRNodeNet.GPSchaetz
                        Else
                            gpBud_all = gpBud_all + DINNRNodeNet.GPBudgetDiffZuChilds
                        End If
                    Else
                        ' Los and Bauteil numbers locate the matching branch of the target tree
                        ' before the cost group chain is inserted there.
                        If hasLos Or hasBauteil Then
                            DINNRNodeNet.GetLosNr_BTNr(Lo_Node_Ab, Ba_Node_Ab)
                        End If

                        Dim DINNR As String = DINNRNodeNet.Nr.Trim
                        ' Only DINNR and non-POSITION FRENR nodes are looked up in the cost group
                        ' table; any other node falls to the unassignable sums in the final Else.
                        If DINNRNodeNet.Kennung = "DINNR" Or (DINNRNodeNet.Kennung = "FRENR" AndAlso DINNRNodeNet.FRENRTyp <> "POSITION") Then

                            Dim DIN As String = ""
                            ' Reads the number in the scheme named by parPropertyName; it is
                            ' compared with DINNummer of the target's cost groups.
                            Select Case parPropertyName
                                Case "DIN06Nr"
                                    DIN = DINNRNodeNet.DIN06Nr
                                Case "DIN18Nr"
                                    DIN = DINNRNodeNet.DIN18Nr
                                Case "LBNr"
                                    DIN = DINNRNodeNet.LBNr
                                Case "DINFreiNr"
                                    DIN = DINNRNodeNet.DINFreiNr
                            End Select
                            Dim DIN_ID As Long = 0
                            ' Linear search: the first cost group with the same DINNummer wins,
                            ' and DIN_ID stays 0 when none matches.
                            For Each KoKostenGrpDetail As cKoKostenGrpDetail In KoKostenGrpHead.KoKostenGrpDetailCol
                                If DIN = KoKostenGrpDetail.DINNummer Then
                                    DIN_ID = KoKostenGrpDetail.ID
                                    Exit For
                                End If
                            Next

                            If Not DIN_ID = 0 Then

                                ' Descent starts at the target's first root node. If no Los or
                                ' Bauteil child carries the source number, the search stays at the
                                ' current level and the groups are inserted there.
                                Dim DINNummernNode_Diverse As TreeNode = BKBNetZiel.TvDetailTree.Nodes(0)

                                If hasLos Then
                                    For Each NodeTmp As TreeNode In DINNummernNode_Diverse.Nodes
                                        Dim BKBNetDetTmp As cKoBKBNetDetail = NodeTmp.Tag
                                        If Lo_Node_Ab = BKBNetDetTmp.Nr Then
                                            DINNummernNode_Diverse = NodeTmp
                                            Exit For
                                        End If
                                    Next
                                End If
                                If hasBauteil Then
                                    For Each NodeTmp As TreeNode In DINNummernNode_Diverse.Nodes
                                        Dim BKBNetDetTmp As cKoBKBNetDetail = NodeTmp.Tag
                                        If Ba_Node_Ab = BKBNetDetTmp.Nr Then
                                            DINNummernNode_Diverse = NodeTmp
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' Builds parallel ;-separated lists of IDs and numbers from the
                                ' matched group up to, but not including, MYROOT, leaf first.
                                ' Example: group 331 under 330 under 300 gives DINs "331;330;300".
                                Dim DINIDs As String = DIN_ID.ToString

                                Dim DINs As String = DIN

                                ' Cost group tree nodes are taken from the table's cache under "D"
                                ' followed by the ID.
                                Dim KoKostenGrpDetailNode As TreeNode = KoKostenGrpHead.TvDetailTreeNodeCache("D" & DINIDs)

                                ' The loop ends on reaching MYROOT; the check inside keeps MYROOT
                                ' itself out of the lists.
                                Do Until KoKostenGrpDetailNode.Name = "MYROOT"
                                    KoKostenGrpDetailNode = KoKostenGrpDetailNode.Parent
                                    If KoKostenGrpDetailNode.Name = "MYROOT" Then
                                        Exit Do
                                    End If
                                    Dim KoKostenGrpDetail As cKoKostenGrpDetail = KoKostenGrpDetailNode.Tag
                                    DINIDs = DINIDs & ";" & KoKostenGrpDetail.ID
                                    DINs = DINs & ";" & KoKostenGrpDetail.DINNummer
                                Loop
                                Dim Split As String() = DINIDs.Split(";"c)
                                Dim SplitDin As String() = DINs.Split(";"c)

                                ' Walks the chain from the top-level group down to the matched
                                ' one, so each level is found or created under the node reached in
                                ' the previous step. After index 0, DINNummernNode_Diverse is the
                                ' target node for the matched group.
                                For split_Index As Integer = Split.GetUpperBound(0) To 0 Step -1
                                    Dim DIN_ID_tmp As Integer = 0
                                    Integer.TryParse(Split(split_Index), DIN_ID_tmp)
                                    Dim DIN_tmp As String = SplitDin(split_Index)
                                    Dim HasAlready As Boolean = False
                                    For Each node_inner As TreeNode In DINNummernNode_Diverse.Nodes
                                        Dim BKBNetDet_Diverse As cKoBKBNetDetail = node_inner.Tag

                                        If DIN_tmp = BKBNetDet_Diverse.Nr Then
                                            DINNummernNode_Diverse = node_inner
                                            HasAlready = True
                                            Exit For
                                        End If

                                    Next

                                    ' A missing level is inserted under the current target node,
                                    ' and the new node is then located again among that node's
                                    ' children by its number.
                                    If HasAlready = False Then
                                        Dim BKBNetDet_Diverse As cKoBKBNetDetail = DINNummernNode_Diverse.Tag

                                        ' The new node copies its place from the cost group tree:
                                        ' node_2.Parent is the group's parent there and LEVEL its
                                        ' depth.
                                        Dim node_2 As TreeNode = KoKostenGrpHead.TvDetailTreeNodeCache("D" & DIN_ID_tmp)
                                        Dim LEVEL As Integer = node_2.Level
                                        Dim KoKostenGrpDetailNodeZiel As TreeNode = node_2.Parent
                                        'Hier mal komplett alle Ebenene nachbauen
                                        BKBNetZiel.insKostengruppen(BKBNetDet_Diverse.ID, KoKostenGrpDetailNodeZiel, DIN_ID_tmp.ToString, LEVEL)

                                        For Each node_inner As TreeNode In DINNummernNode_Diverse.Nodes
                                            Dim BKBNetDet_Diverse_Neu_angelegt As cKoBKBNetDetail = node_inner.Tag

                                            If DIN_tmp = BKBNetDet_Diverse_Neu_angelegt.Nr Then
                                                DINNummernNode_Diverse = node_inner
                                                Exit For
                                            End If

                                        Next
                                    End If
                                    ' Only the matched group (index 0) receives the value. It is
                                    ' added to what is already there, so several source nodes with
                                    ' the same number accumulate, and each addition is saved at
                                    ' once.
                                    If split_Index = 0 Then
                                        Dim Ziel_BKBNetDetail As cKoBKBNetDetail = DINNummernNode_Diverse.Tag
                                        If isGPSCHAETZ Then
                                            Ziel_BKBNetDetail.GPSchaetz = Ziel_BKBNetDetail.GPSchaetz + DINNRNodeNet.GPSchaetz
                                        Else
                                            Ziel_BKBNetDetail.GPBudget = Ziel_BKBNetDetail.GPBudget + DINNRNodeNet.GPBudgetDiffZuChilds
                                        End If
                                        Ziel_BKBNetDetail.WertChanged = True
                                        Ziel_BKBNetDetail.Speichern()

                                    End If
                                Next

                            Else
                                ' No cost group carries this number, so the value joins the
                                ' unassignable sums with the same key format as above.
                                If hasLos Or hasBauteil Then
                                    DINNRNodeNet.GetLosNr_BTNr(Lo_Node_Ab, Ba_Node_Ab)

                                    Dim key_Lo_Ba As String = ""
                                    If hasLos Then
                                        key_Lo_Ba = Lo_Node_Ab
                                    End If
                                    If hasLos And hasBauteil Then
                                        key_Lo_Ba = key_Lo_Ba & ";"
                                    End If
                                    If hasBauteil Then
                                        key_Lo_Ba = key_Lo_Ba & Ba_Node_Ab
                                    End If
                                    If Not gpBudCol.Contains(key_Lo_Ba) Then
                                        Dim Budget As Decimal = 0
                                        If isGPSCHAETZ Then
                                            Budget = DINNRNodeNet.GPSchaetz
                                        Else
                                            Budget = DINNRNodeNet.GPBudgetDiffZuChilds
                                        End If
                                        gpBudCol.Add(Budget, key_Lo_Ba)
                                    Else
                                        Dim Budget As Decimal = gpBudCol(key_Lo_Ba)
                                        If isGPSCHAETZ Then
                                            Budget = Budget + DINNRNodeNet.GPSchaetz
                                        Else
                                            Budget = Budget + DINNRNodeNet.GPBudgetDiffZuChilds
                                        End If
                                        gpBudCol.Remove(key_Lo_Ba)
                                        gpBudCol.Add(Budget, key_Lo_Ba)
                                    End If
                                End If
                                If isGPSCHAETZ Then
                                    gpBud_all = gpBud_all + DINNRNodeNet.GPSchaetz
                                Else
                                    gpBud_all = gpBud_all + DINNRNodeNet.GPBudgetDiffZuChilds
                                End If
                            End If
                        Else
                            ' Nodes of any other kind are also booked as unassignable.
                            If hasLos Or hasBauteil Then
                                DINNRNodeNet.GetLosNr_BTNr(Lo_Node_Ab, Ba_Node_Ab)

                                Dim key_Lo_Ba As String = ""
                                If hasLos Then
                                    key_Lo_Ba = Lo_Node_Ab
                                End If
                                If hasLos And hasBauteil Then
                                    key_Lo_Ba = key_Lo_Ba & ";"
                                End If
                                If hasBauteil Then
                                    key_Lo_Ba = key_Lo_Ba & Ba_Node_Ab
                                End If
                                If Not gpBudCol.Contains(key_Lo_Ba) Then
                                    Dim Budget As Decimal = 0
                                    If isGPSCHAETZ Then
                                        Budget = DINNRNodeNet.GPSchaetz
                                    Else
                                        Budget = DINNRNodeNet.GPBudgetDiffZuChilds
                                    End If
                                    gpBudCol.Add(Budget, key_Lo_Ba)
                                Else
                                    Dim Budget As Decimal = gpBudCol(key_Lo_Ba)
                                    If isGPSCHAETZ Then
                                        Budget = Budget + DINNRNodeNet.GPSchaetz
                                    Else
                                        Budget = Budget + DINNRNodeNet.GPBudgetDiffZuChilds
                                    End If
                                    gpBudCol.Remove(key_Lo_Ba)
                                    gpBudCol.Add(Budget, key_Lo_Ba)
                                End If
                            End If
                            If isGPSCHAETZ Then
                                gpBud_all = gpBud_all + DINNRNodeNet.GPSchaetz
                            Else
                                gpBud_all = gpBud_all + DINNRNodeNet.GPBudgetDiffZuChilds
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Unassignable values are written only when their total is non-zero; positive and negative
        ' values that cancel produce no entry.
        If gpBud_all <> 0 Then

            ' Per-key entries exist only when the source has Los or Bauteil; otherwise the whole
            ' total goes to one entry under the target root.
            If gpBudCol.Count > 0 Then
                ' Candidate parents are the target's Bauteil nodes when Bauteil exists, else its
                ' Los nodes, matching the deepest level used in the keys.
                Dim DINNRCol_hasAlready As Hashtable = Nothing
                If hasBauteil Then
                    DINNRCol_hasAlready = BKBNetZiel.getBKBDetailColOfKennung("BAUNR", Nothing)
                ElseIf hasLos Then
                    DINNRCol_hasAlready = BKBNetZiel.getBKBDetailColOfKennung("LOSNR", Nothing)
                End If

                ' pointvalue is rebuilt in the gpBudCol key format: "Los;Bauteil" when a Bauteil
                ' sits directly under a Los node, otherwise just the node's own number.
                For Each BKBNetDet As cKoBKBNetDetail In DINNRCol_hasAlready.Values
                    Dim pointvalue As String = ""
                    If hasBauteil Then
                        If hasLos Then
                            Dim BKBNetDetLOSNR As cKoBKBNetDetail = BKBNetZiel.GetParent(BKBNetDet)
                            If BKBNetDetLOSNR.Kennung = "LOSNR" Then
                                pointvalue = BKBNetDetLOSNR.Nr & ";" & BKBNetDet.Nr
                            Else
                                pointvalue = BKBNetDet.Nr
                            End If
                        Else
                            pointvalue = BKBNetDet.Nr
                        End If
                    Else
                        pointvalue = BKBNetDet.Nr
                    End If

                    ' Keys with no matching target node are not written. The new free entry's
                    ' number is "_S_" or "_B_" plus the key with ";" replaced, so "1;A" gives
                    ' "_S_1_A".
                    If gpBudCol.Contains(pointvalue) Then
                        Dim Budget As Decimal = gpBudCol(pointvalue)

                        Dim BKBNetDetNEU As cKoBKBNetDetail = Nothing
                        If isGPSCHAETZ Then
                            BKBNetDetNEU = BKBNetZiel.insFreierEintrag(BKBNetDet.ID, "_S_" & pointvalue.Replace(";", "_"), Trt("Summe nicht zuordenbarer DIN-Nummern Schätzwert"))
                            BKBNetDetNEU.GPSchaetz = Budget
                        Else
                            BKBNetDetNEU = BKBNetZiel.insFreierEintrag(BKBNetDet.ID, "_B_" & pointvalue.Replace(";", "_"), Trt("Summe nicht zuordenbarer DIN-Nummern Budget"))
                            BKBNetDetNEU.GPBudget = Budget
                        End If
                        ' WertChanged is set before Speichern, as for the mapped values above.
                        BKBNetDetNEU.WertChanged = True
                        BKBNetDetNEU.Speichern()
                    End If
                Next
            Else
                ' Without Los or Bauteil the entry hangs under the first root node, and its number
                ' is "_S_" or "_B_" followed by the root's number.
                Dim Root_BKBNetDetail As cKoBKBNetDetail = BKBNetZiel.TvDetailTree.Nodes(0).Tag
                Dim Budget As Decimal = gpBud_all


                Dim BKBNetDetNEU As cKoBKBNetDetail = Nothing
                If isGPSCHAETZ Then
                    BKBNetDetNEU = BKBNetZiel.insFreierEintrag(Root_BKBNetDetail.ID, "_S_" & Root_BKBNetDetail.Nr, Trt("Summe nicht zuordenbarer DIN-Nummern Schätzwert"))
                    BKBNetDetNEU.GPSchaetz = Budget
                Else
                    BKBNetDetNEU = BKBNetZiel.insFreierEintrag(Root_BKBNetDetail.ID, "_B_" & Root_BKBNetDetail.Nr, Trt("Summe nicht zuordenbarer DIN-Nummern Budget"))
                    BKBNetDetNEU.GPBudget = Budget
                End If
                BKBNetDetNEU.WertChanged = True
                BKBNetDetNEU.Speichern()

            End If
        End If
        ' Runs on every path past the cost group check, including when nothing was unassignable.
        ' It covers the whole target tree from its first root for the chosen value kind.
        Dim RootNode As TreeNode = BKBNetZiel.TvDetailTree.Nodes(0)
        berichtigeSchaetzungNachErstellungRekursiv(RootNode, parGPSCHAETZorGPBUDGET)
    End Sub

#End Region

#End Region

End Class
