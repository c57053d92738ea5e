' Recalculates the budget (GPBudget) and estimate (GPSchaetz) totals of a tree of cKoBKBNetDetail
' items, which sit in the Tag of each node of TvDetailTree, and writes changed rows to the
' BKBNetDetail table. NewCalc4ChangeMwst takes the root node and passes it to
' NewCalc4ChangeMwstAll. That method converts the amounts of the collected items between gross and
' net, saves each one, and then re-sums both columns through NewCalcAll. NewCalcByTreeRekursiv
' sums the children of one node and then climbs the chain of Parent nodes up to the root. The
' other members classify dimension strings against KoBKBNetKenngroessenCol, find tree neighbours
' through TvDetailTreeNodeCache (keyed "D" plus the detail ID), lock or unlock the budget, give
' out phases across the nets of the project, order nodes (NodeSorter) and hold the phase button
' images (cKoKPLPhase).
Imports System.Text.RegularExpressions
Imports Qualevia.Allgemein.DB

Partial Public Class cKoBKBNet
    Inherits cBaseBKBNet

#Region " Eigenschaften / Collections "
    '
    ' nur 1 TreeView und die SSTab-Verwaltung hierzu BKBNET-weit
    '
#End Region

#Region " Neuberechnungen "
    ''' <summary>
    ''' Starts the VAT conversion from the first root node of TvDetailTree; an empty tree does
    ''' nothing.
    ''' </summary>
    Public Sub NewCalc4ChangeMwst(ByVal IsBrutto As Boolean, ByVal WantBrutto As Boolean)
        Dim FirstNode As TreeNode = Nothing
        Try
            ' Nodes(0) throws when the tree has no nodes; the Catch leaves FirstNode as Nothing,
            ' so the conversion is skipped.
            FirstNode = TvDetailTree.Nodes(0)
        Catch
            FirstNode = Nothing
        End Try
        If FirstNode IsNot Nothing Then
            '
            Call NewCalc4ChangeMwstAll(FirstNode, IsBrutto, WantBrutto)
            '
        End If
    End Sub
    ' NewCalcByTreeRekursiv()
    '
    ' Anhand des Tree die übergeordneten Werte für alle summieren
    ' PARAMETER:
    ' =========
    ' StartNode
    ' parSpalteToCalar = "GPBudget" oder "GPSchaetz"
    '
    Private Sub NewCalcByTreeRekursiv(ByVal parNode As TreeNode, _
                                      ByVal parSpalteToCalc As String, _
                                      Optional ByVal conn As OleDbStandIn.OleDbConnection = Nothing, _
                                      Optional ByVal parSaveChangedOnly As Boolean = False)
        '
        Dim tmpGPBudgetErrechnet As Boolean
        Dim tmpGPSchaetzErrechnet As Boolean
        '
        Dim tmpGPBudget As Decimal
        Dim tmpNodeGPBudget As Decimal
        '
        Dim tmpGPSchaetz As Decimal
        Dim tmpNodeGPSchaetz As Decimal
        '
        Dim tmpEP As Decimal
        '
        Dim tmpSumValue As Decimal
        Dim tmpNodeSumValue As Decimal
        '
        tmpSumValue = 0
        tmpNodeSumValue = 0
        '
        If parNode IsNot Nothing Then
            '
            With CType(parNode.Tag, cKoBKBNetDetail)
                ' Snapshot of the flags and amounts before recalculation; the UPDATE condition
                ' compares these with the new values when parSaveChangedOnly is True.
                tmpGPBudgetErrechnet = .GPBudgetErrechnet
                tmpGPSchaetzErrechnet = .GPSchaetzErrechnet
                '
                tmpGPBudget = .GPBudget
                tmpGPSchaetz = .GPSchaetz
                tmpEP = .EP
            End With
            '
            Select Case parSpalteToCalc.ToUpper
                ' The Errechnet flag of the chosen column is cleared before summing; for GPSchaetz
                ' it is set again below as soon as one child has a non-zero estimate, while the
                ' GPBudget flag stays False. An unknown column only shows a message: nothing is
                ' summed, but the row can still be written and the walk still goes up.
                Case "GPBUDGET" : CType(parNode.Tag, cKoBKBNetDetail).GPBudgetErrechnet = False
                Case "GPSCHAETZ" : CType(parNode.Tag, cKoBKBNetDetail).GPSchaetzErrechnet = False
                Case Else
                    MsgBox("NewCalcByTreeRecursiv: Column -> '" & parSpalteToCalc & "' is unknown")
            End Select
            '
            If parNode.Nodes.Count > 0 Then
                '
                With CType(parNode.Tag, cKoBKBNetDetail)
                    For Each tmpNode As TreeNode In parNode.Nodes
                        '
                        With CType(tmpNode.Tag, cKoBKBNetDetail)
                            '
                            Select Case parSpalteToCalc.ToUpper
                                ' The child's value in the chosen column; an unknown column leaves
                                ' tmpNodeSumValue at 0.
                                Case "GPBUDGET" : tmpNodeSumValue = .GPBudget
                                    If tmpNodeSumValue <> 0 Then
                                    End If
                                Case "GPSCHAETZ" : tmpNodeSumValue = .GPSchaetz
                                    If tmpNodeSumValue <> 0 Then
                                        CType(parNode.Tag, cKoBKBNetDetail).GPSchaetzErrechnet = True
                                    End If
                            End Select
                            '
                            ' Positionstypen ohne GP werden nicht aufsummiert
                            If .Kennung <> "PRONR" Then
                                Dim tmpPosTyp As clsPosTyp = clsKoPosTypen.Liste("NNN")
                                If .PosTyp IsNot Nothing AndAlso clsKoPosTypen.Liste.ContainsKey(.PosTyp) Then
                                    tmpPosTyp = clsKoPosTypen.Liste(.PosTyp)
                                End If
                                If tmpPosTyp.OhneGP Then
                                    tmpNodeSumValue = 0
                                End If
                            End If
                            '
                        End With
                        '
                        tmpSumValue = tmpSumValue + tmpNodeSumValue
                    Next
                    '
                End With
                '
                Select Case parSpalteToCalc.ToUpper
                    Case "GPBUDGET"
                        ' The budget is never lowered by its children. A negative sum is only
                        ' taken when the budget is still 0, and a non-negative sum only when it is
                        ' larger. Example: budget 500 with sum 300 stays 500; sum 700 gives 700;
                        ' sum -40 gives -40 only if the budget was 0.
                        If tmpSumValue < CDec(0) Then
                            If CType(parNode.Tag, cKoBKBNetDetail).GPBudget = 0 Then
                                '  .GPBudget wird der akutelle (rekursive gesetzte) Wert zugewiesen !
                                CType(parNode.Tag, cKoBKBNetDetail).GPBudget = tmpSumValue
                            End If
                        Else
                            If tmpSumValue > CType(parNode.Tag, cKoBKBNetDetail).GPBudget Then
                                CType(parNode.Tag, cKoBKBNetDetail).GPBudget = tmpSumValue
                            End If
                        End If
                    Case "GPSCHAETZ"
                        ' Unlike the budget, the estimate is always replaced by the children's
                        ' sum, even when that sum is 0.
                        CType(parNode.Tag, cKoBKBNetDetail).GPSchaetz = tmpSumValue
                        '
                        ' Element("HIERARCHIE") Berechnung kann GPSchaetz >0 ergeben 
                        ' ==> auch EP muss berechnet sein, damit auf parWhatCalc ein gültiger Wert erhält,
                        '     (MenÜ Item Enabled, Aktion ohne Fehler/MSSges ablaufen)
                        If CType(parNode.Tag, cKoBKBNetDetail).GPSchaetzErrechnet Then
                            ' A node whose estimate comes from its children becomes a pure sum
                            ' node: dimension, quantity, unit price and surcharge are cleared, and
                            ' the factor goes back to the neutral 1.
                            CType(parNode.Tag, cKoBKBNetDetail).Dimension = ""
                            CType(parNode.Tag, cKoBKBNetDetail).Menge = 0
                            CType(parNode.Tag, cKoBKBNetDetail).EP = 0
                            CType(parNode.Tag, cKoBKBNetDetail).EPZuschlag = 0
                            CType(parNode.Tag, cKoBKBNetDetail).EPFaktor = 1
                        End If

                End Select
                '
                If (tmpGPBudgetErrechnet <> CType(parNode.Tag, cKoBKBNetDetail).GPBudgetErrechnet Or _
                tmpGPSchaetzErrechnet <> CType(parNode.Tag, cKoBKBNetDetail).GPSchaetzErrechnet Or _
                tmpGPBudget <> CType(parNode.Tag, cKoBKBNetDetail).GPBudget Or _
                tmpGPSchaetz <> CType(parNode.Tag, cKoBKBNetDetail).GPSchaetz Or _
                tmpEP <> CType(parNode.Tag, cKoBKBNetDetail).EP) And parSaveChangedOnly Or _
                Not parSaveChangedOnly Then
                    '
                    Dim tmpSql As String
                    ' And binds tighter than Or, so the row is written when parSaveChangedOnly is
                    ' False, or when it is True and at least one snapshot value differs.
                    tmpSql = ""
                    ' The SQL is built by concatenation. Booleans go in as their ToString text,
                    ' and Str formats decimals with a period whatever the culture (non-negative
                    ' values get a leading space). Single quotes in Dimension are doubled so they
                    ' stay inside the string literal.
                    tmpSql = "Update BKBNetDetail" & _
                    " set GPBudgetErrechnet = " & CType(parNode.Tag, cKoBKBNetDetail).GPBudgetErrechnet.ToString & _
                    ",GPSchaetzErrechnet =" & CType(parNode.Tag, cKoBKBNetDetail).GPSchaetzErrechnet.ToString & _
                    ",GPBudget = " & Str(CType(parNode.Tag, cKoBKBNetDetail).GPBudget) & _
                    ",GPSchaetz = " & Str(CType(parNode.Tag, cKoBKBNetDetail).GPSchaetz) & _
                    ",Dimension = '" & Replace(CType(parNode.Tag, cKoBKBNetDetail).Dimension, "'", "''") & _
                    "',Menge=" & Str(CType(parNode.Tag, cKoBKBNetDetail).Menge) & _
                    ",EP=" & Str(CType(parNode.Tag, cKoBKBNetDetail).EP) & _
                    ",EPZuschlag= " & Str(CType(parNode.Tag, cKoBKBNetDetail).EPZuschlag) & _
                    ",EPFaktor= " & Str(CType(parNode.Tag, cKoBKBNetDetail).EPFaktor) & _
                   " where ID = " & CType(parNode.Tag, cKoBKBNetDetail).ID.ToString

                    '
                    If conn IsNot Nothing And BPDBEngine.GETDBMode() = 1 Then
                        ' The shared connection is used only when one is passed and GETDBMode
                        ' returns 1; otherwise the statement runs against the detail's own
                        ' FullDatabaseName.
                        BPDBEngine.SetUpNonSELECTWithConn(conn, tmpSql, 0)
                    Else
                        BPDBEngine.SetUpNonSELECT(CType(parNode.Tag, cBaseBKBNetDetail).FullDatabaseName, tmpSql)
                    End If
                    parNode.Tag = CType(parNode.Tag, cKoBKBNetDetail)
                    ' Marks the node as changed by the recalculation; ResetWertChanged clears this
                    ' flag for every detail.
                    CType(parNode.Tag, cKoBKBNetDetail).WertChanged = True

                    '

                End If


                ' Recalculates the parent from its children in turn; at the root, Parent is
                ' Nothing and the first check ends the walk. Each ancestor on the path is
                ' re-summed and, depending on parSaveChangedOnly, written.
                Call NewCalcByTreeRekursiv(parNode.Parent, parSpalteToCalc, conn, parSaveChangedOnly)
                '
            End If


        End If
        ' 
    End Sub
    ' NewCalcAll()
    '
    Private Sub NewCalc4ChangeMwstAll(ByVal parNode As TreeNode, ByVal IsBrutto As Boolean, ByVal WantBrutto As Boolean)

        Dim tmpGPBudget As Decimal = 0
        Dim tmpGPSchaetz As Decimal = 0

        Dim tmpIsSchaetzungNachELEMENTE As Boolean = False

        If parNode IsNot Nothing Then

            ' The estimate mode of the owning net decides which collector fills the hashtable: all
            ' positions, or only those relevant to estimation by elements for the GPSchaetz
            ' column.
            tmpIsSchaetzungNachELEMENTE = CType(parNode.Tag, cKoBKBNetDetail).KoBKBNetParent.IsSchaetzungNachELEMENTE

            ' Für die Element("HIERARCHIE") ALLE Positionsknoten updaten!
            If parNode.Nodes.Count > 0 AndAlso IsBrutto <> WantBrutto Then
                '
                Dim AllBKBNetDetailCol As New Hashtable()
                '
                If Not tmpIsSchaetzungNachELEMENTE Then
                    ' Schätzungsart "Sichere Schätzung" -> ALLE Positionen berechnen
                    Call getAllBKBNetDetail_ErrechnetFalse_WertNotNull(AllBKBNetDetailCol)
                Else
                    ' Schätzungsart "Elemente" -> alle Positionen berechnen
                    Call getAllBKBNetDetail_ErrechnetFalse_WertNotNull_ELEPOS("GPSchaetz", AllBKBNetDetailCol)
                End If
                '
                If AllBKBNetDetailCol IsNot Nothing Then
                    '
                    Dim MyEnumerator As System.Collections.IDictionaryEnumerator = AllBKBNetDetailCol.GetEnumerator()
                    ' The hashtable gives no fixed order; each item is converted and saved on its
                    ' own, so the order does not affect the results.
                    Do While MyEnumerator.MoveNext()
                        Dim i As DictionaryEntry = MyEnumerator.Current
                        '
                        With CType(i.Value, cKoBKBNetDetail)
                            ' Items whose estimate is computed from children are skipped; their
                            ' totals are rebuilt by the NewCalcAll calls below.
                            If Not .GPSchaetzErrechnet Then
                                tmpGPBudget = .GPBudget
                                tmpGPSchaetz = .GPSchaetz
                                ' Only items with a non-zero VAT rate and at least one non-zero
                                ' amount (budget, estimate or unit price) are converted and saved.
                                If Not .MWSt = 0 And _
                                    (tmpGPBudget <> 0 Or tmpGPSchaetz <> 0 Or .EP <> 0) Then
                                    ' Gross to net: Betrag - Betrag / (100 + MWSt) * MWSt equals
                                    ' Betrag * 100 / (100 + MWSt). Example at 19 %: 119 - 119 /
                                    ' 119 * 19 = 100.
                                    If IsBrutto And Not WantBrutto Then
                                        ' ==> MWSt rausrechnen (Betrag / (100 + MWSt) * MWST)
                                        tmpGPBudget = tmpGPBudget - tmpGPBudget / (100 + .MWSt) * .MWSt
                                        tmpGPSchaetz = tmpGPSchaetz - tmpGPSchaetz / (100 + .MWSt) * .MWSt
                                        If .EP <> 0 Then
                                            ' The unit price is converted the same way. The
                                            ' surcharge is recomputed as EP * EPFaktor only when
                                            ' the factor is non-zero, and ELEPreis is converted
                                            ' only inside this EP <> 0 branch.
                                            .EP = .EP - .EP / (100 + .MWSt) * .MWSt
                                            If .EPFaktor <> 0 Then .EPZuschlag = .EP * .EPFaktor
                                            If .ELEPreis <> 0 Then .ELEPreis = .ELEPreis - .ELEPreis / (100 + .MWSt) * .MWSt
                                        End If
                                    ElseIf WantBrutto And Not IsBrutto Then
                                        ' ==> MWSt reinrechnen (Betrag + Betrag / 100 * MWSt)
                                        tmpGPBudget = tmpGPBudget + tmpGPBudget / 100 * .MWSt
                                        ' Net to gross: Betrag + Betrag / 100 * MWSt. Example at
                                        ' 19 %: 100 + 100 / 100 * 19 = 119. Unit price, surcharge
                                        ' and ELEPreis follow the same rules as in the
                                        ' gross-to-net branch.
                                        tmpGPSchaetz = tmpGPSchaetz + tmpGPSchaetz / 100 * .MWSt
                                        If .EP <> 0 Then
                                            .EP = .EP + .EP / 100 * .MWSt
                                            If .EPFaktor <> 0 Then .EPZuschlag = .EP * .EPFaktor
                                            If .ELEPreis <> 0 Then .ELEPreis = .ELEPreis + .ELEPreis / 100 * .MWSt
                                        End If
                                    End If
                                    ' The converted totals are stored back on the item before
                                    ' Speichern persists it.
                                    .GPBudget = tmpGPBudget
                                    .GPSchaetz = tmpGPSchaetz
                                    ' DB gleich schreiben und ggbf. nur diesen Zweig neu aufsummieren...
                                    .Speichern()
                                End If
                            End If
                        End With
                        '
                    Loop
                    '
                End If
                '
            End If
            ' RekursivAufsummieren für ALLE knoten
            ' ------------------------------------
            Call NewCalcAll("GPBudget", False)
            ' Both columns are re-summed for the whole tree whenever a root node exists, including
            ' when IsBrutto equals WantBrutto and nothing was converted.
            Call NewCalcAll("GPSchaetz", False)
            '
        End If
    End Sub

    ''' <summary>
    ''' Clears the WertChanged flag that NewCalcByTreeRekursiv sets, for every detail in
    ''' KoBKBNetDetailCol.
    ''' </summary>
    Private Sub ResetWertChanged()
        For Each item As DictionaryEntry In KoBKBNetDetailCol
            With DirectCast(item.Value, cKoBKBNetDetail)
                .WertChanged = False
            End With
        Next
    End Sub

#End Region

#Region " Dimension "
    ' WhatIsDimension()
    ' Welche Dimension hat der Wert in der DB?
    ' PARAMETER:
    ' =========
    ' parDimParameterProz = akuteller Wert in der DB
    ' RETURN_WERTE:
    ' ============
    ' -1 ==> <Werte löschen>, die Dimension wird gelöscht (Menge/GP etc => Null, EP => 0
    ' 0 ==> ungültiger/neuer Mengeneinheit
    ' 1 ==> EP wird anhand der Dimension (parDimParameterProz) berechnet/gesetzt
    ' 2 ==> EP wird prozentual berechnet anhand des ges. Bezuggrößeenwertes
    ' 3 ==> alle restlichen Werte werden gelöscht bei Wahl der Dimension
    Public Function WhatIsDimension(ByRef parDimParameterProz As String) As Integer
        '
        Dim tmpgetDimParameterProz As String = ""
        '
        If parDimParameterProz Is Nothing Then
            ' Nothing is treated like an empty dimension and so returns 3.
            tmpgetDimParameterProz = ""
        Else
            ' Trimmed and upper-cased so that the comparisons below ignore case and surrounding
            ' blanks.
            tmpgetDimParameterProz = parDimParameterProz.Trim.ToUpper
        End If

        '.Dimension Abarbeitung -
        Select Case tmpgetDimParameterProz
            Case ""
                ' Dimension kann keine gültige Bauparameterkennung sein 
                ' ==> keine Prozentwert
                WhatIsDimension = 3
            Case "%"
                WhatIsDimension = 2
            ' Parameter abbreviations are compared case-insensitively. On a match, the ByRef
            ' argument is overwritten with the stored spelling. Example: " art " matches the
            ' abbreviation "Art", the caller's string becomes "Art", and the result is 1.
            Case Else
                ' tmpgetDimParameterProz ist gültige Bauparameterkennung
                ' ==> Prozentwert / akuteller EP holen und die Menge von Bauparameter....
                For Each KoBKBNetParameter As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
                    '
                    If tmpgetDimParameterProz = KoBKBNetParameter.KoKenngroessenKuerzel.ToUpper Then
                        ' Dimension ist Bauparameterkennung ==> Prozentwert    
                        ' Neues Dim in DB-Wert eintragen (kann z.B. anders geschrieben sein
                        '                               : Art <=> ART 
                        parDimParameterProz = KoBKBNetParameter.KoKenngroessenKuerzel
                        WhatIsDimension = 1
                        Exit Function
                    End If
                Next
                '
                If tmpgetDimParameterProz = "<WERTE LÖSCHEN>" Then
                    ' "<WERTE LÖSCHEN>" is only tested after the parameters, so a parameter with
                    ' that abbreviation would return 1 instead. Any other text returns 0.
                    WhatIsDimension = -1
                Else
                    WhatIsDimension = 0
                End If
        End Select
        '
        Return WhatIsDimension
        '
    End Function


    ''' <summary>
    ''' The comparison is case-sensitive, unlike WhatIsDimension, so callers should pass the
    ''' spelling that WhatIsDimension wrote back. The first match wins, and 0 is returned when no
    ''' parameter matches.
    ''' </summary>
    Public Function GetMengeOfBauParameter(ByVal parKuerzel As String) As Double
        GetMengeOfBauParameter = 0
        For Each KoBKBNetParameter As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
            If parKuerzel = KoBKBNetParameter.KoKenngroessenKuerzel Then
                GetMengeOfBauParameter = KoBKBNetParameter.Menge
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Same case-sensitive lookup as GetMengeOfBauParameter, but returns the parameter's dimension,
    ''' or an empty string when none matches.
    ''' </summary>
    Public Function GetDimOfBauParameter(ByVal parKuerzel As String) As String
        GetDimOfBauParameter = ""
        For Each KoBKBNetParameter As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
            If parKuerzel = KoBKBNetParameter.KoKenngroessenKuerzel Then
                GetDimOfBauParameter = KoBKBNetParameter.Dimension
                Exit Function
            End If
        Next
    End Function
#End Region


    ''' <summary>
    ''' HoleElement
    ''' ballert Nachbar vorige Geschwister
    ''' </summary>
    Public Function GetNachbarPrevious(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        ' 
        Dim n As TreeNode = CType(Me.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), System.Windows.Forms.TreeNode).PrevNode
        ' The detail must be in TvDetailTreeNodeCache under "D" followed by its ID. The first
        ' sibling has no PrevNode, so Nothing is returned.
        If n IsNot Nothing Then ret = CType(n.Tag, cKoBKBNetDetail)
        '
        Return ret
        '

    End Function
    ''' <summary>
    ''' Next sibling in tree order through the node cache; returns Nothing for the last sibling.
    ''' </summary>
    Public Function GetNachbarNext(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        '
        Dim n As TreeNode = CType(Me.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), System.Windows.Forms.TreeNode).NextNode
        If n IsNot Nothing Then ret = CType(n.Tag, cKoBKBNetDetail)
        '
        Return ret
    End Function
    ''' <summary>
    ''' Parent detail from the tree; top-level nodes have no Parent and return Nothing.
    ''' </summary>
    Public Function GetParent(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        Dim akt As TreeNode = Nothing
        '
        akt = CType(Me.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), System.Windows.Forms.TreeNode)
        If IsDesignNET() Then

        End If
        Dim n As TreeNode = akt.Parent
        If n IsNot Nothing Then
            ret = CType(n.Tag, cKoBKBNetDetail)
        End If
        '
        Return ret
    End Function
    ''' <summary>
    ''' Searches the detail collection instead of the tree and returns the first item found whose
    ''' ParentID matches. Which child that is depends on the iteration order of Values, not on tree
    ''' order; returns Nothing when there is no child.
    ''' </summary>
    Public Function GetOneChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        '
        For Each kd As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            If kd.ParentID = parKoBKBNetDetail.ID Then
                ret = kd
                Exit For
            End If
        Next
        '
        Return ret
    End Function
    ''' <summary>
    ''' First child in tree order, or Nothing when the node has no children.
    ''' </summary>
    Public Function GetFirstChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        '
        Dim n As TreeNode = CType(Me.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), System.Windows.Forms.TreeNode)
        If n.Nodes.Count > 0 Then
            ret = CType(n.FirstNode.Tag, cKoBKBNetDetail)
        End If
        '
        Return ret
    End Function
    ''' <summary>
    ''' Last child in tree order, or Nothing when the node has no children.
    ''' </summary>
    Public Function GetLastChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        '
        Dim ret As cKoBKBNetDetail = Nothing
        '
        Dim n As TreeNode = CType(Me.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID), System.Windows.Forms.TreeNode)
        If n.Nodes.Count > 0 Then
            ret = CType(n.LastNode.Tag, cKoBKBNetDetail)
        End If
        '
        Return ret
    End Function
    ''' <summary>
    ''' Locks and saves the budget. If the root budget is non-zero and differs from the project's
    ''' GesSchaetzSumme, the user is asked, and on Yes the root budget is copied into the project,
    ''' which is then saved. Needs at least one node in TvDetailTree.
    ''' </summary>
    Public Sub MakeGesGeschaetztFix()
        '
        Me.GPBudgetGesperrt = True
        Me.Speichern()
        Dim Wurzel As cKoBKBNetDetail = CType(Me.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        If Wurzel.GPBudget <> 0 AndAlso _
           Wurzel.GPBudget <> Me.KoProjektParent.GesSchaetzSumme Then
            If MsgBox(Trt("Aktuelles Budget in Projekt übernehmen?"), MsgBoxStyle.Question Or MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, Trt("Budget -> Projekt")) = MsgBoxResult.Yes Then
                Me.KoProjektParent.GesSchaetzSumme = Wurzel.GPBudget

                Me.KoProjektParent.Speichern()
            End If

        End If
        '
    End Sub
    ''' <summary>
    ''' Only unlocks the budget and saves the net; the project total is left unchanged.
    ''' </summary>
    Public Sub MakeGesGeschaetztOpen()
        '
        Me.GPBudgetGesperrt = False
        Me.Speichern()
    End Sub
    ''' <summary>
    ''' Within the same project and the same NachLBoderDIN, a non-zero phase belongs to at most one
    ''' net. This net takes parPhase, and any other net that already had that phase drops to 0.
    ''' Phase 0 can be shared. Example: A has 1 and B has 2; setting B to 1 saves B = 1 and A = 0.
    ''' Nets that are not touched are not saved.
    ''' </summary>
    Public Sub SetPhase(ByVal parPhase As Integer)
        '
        If Me.KoProjektParent Is Nothing Then Exit Sub
        If Me.Phase <> parPhase Then
            For Each tmpKoBKBNet As cKoBKBNet In Me.KoProjektParent.KoBKBNetCol
                Dim tmpSpeichern As Boolean = True
                If tmpKoBKBNet.NachLBoderDIN = Me.NachLBoderDIN Then
                    If tmpKoBKBNet.ID = Me.ID Then
                        tmpKoBKBNet.Phase = parPhase
                    ElseIf tmpKoBKBNet.Phase = parPhase And parPhase <> 0 Then
                        tmpKoBKBNet.Phase = 0
                    Else
                        tmpSpeichern = False
                    End If
                    If tmpSpeichern Then
                        tmpKoBKBNet.Speichern()
                    End If
                End If
            Next
        End If
        '
    End Sub

    ' GetMaxDINHierarchie()
    ' DIN-Hierarchie ermitteln für die DIN-Berechnung der DIN-Positionen
    '
    Public Function GetMaxDINHierarchie() As Integer
        ' Returns 0 when no "DINNR" details exist; otherwise the largest depth over all of them.
        GetMaxDINHierarchie = 0
        Dim tmpDinDetailCol As Hashtable
        tmpDinDetailCol = Me.getBKBDetailColOfKennung("DINNR", Nothing)
        ' DIN-Hierarchie entspricht der Anzahl "DINNR"-Knoten + 1
        Dim DINRegex As New System.Text.RegularExpressions.Regex("DINNR__")
        Dim Hierarchie As Integer
        For Each DinDetail As cKoBKBNetDetail In tmpDinDetailCol.Values
            ' The depth is the number of "DINNR__" occurrences in the path plus 1. Example: a path
            ' containing "DINNR__" twice gives 3.
            Hierarchie = DINRegex.Matches(DinDetail.Pfad).Count + 1
            GetMaxDINHierarchie = Math.Max(GetMaxDINHierarchie, Hierarchie)
        Next
        '
    End Function

End Class
'
Public Class NodeSorter
    Implements System.Collections.IComparer
    ''' <summary>
    ''' Orders two tree nodes by their cKoBKBNetDetail tags: first the hierarchy rule, then LfdNr,
    ''' then Kennung-specific rules, and finally the number text Nr.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim tx As TreeNode = CType(x, TreeNode)
        Dim ty As TreeNode = CType(y, TreeNode)
        '
        Dim tmpxDetail As cKoBKBNetDetail = CType(tx.Tag, cKoBKBNetDetail)
        Dim tmpyDetail As cKoBKBNetDetail = CType(ty.Tag, cKoBKBNetDetail)
        '
        ' Gleich Pf-Nummer (LfdNr), dann
        ' Objectkennung
        ' Nr
        ' ----------------------------------
        ' Wenn LfdNr verschieden / ungleich "0" 
        ' Prüfen ob eines Hierarchie ist 
        If tmpxDetail.LfdNr <> 0 AndAlso tmpyDetail.LfdNr <> 0 Then
            ' When both LfdNr values are non-zero and exactly one node is a hierarchy, that
            ' hierarchy sorts after the other node, whatever the LfdNr values are.
            If (tmpxDetail.DetailIsHIERARCHIE AndAlso Not tmpyDetail.DetailIsHIERARCHIE) OrElse _
               (Not tmpxDetail.DetailIsHIERARCHIE AndAlso tmpyDetail.DetailIsHIERARCHIE) Then
                If tmpxDetail.DetailIsHIERARCHIE Then Return 1 Else Return -1
            End If
        End If

        If tmpxDetail.LfdNr <> tmpyDetail.LfdNr Then
            ' Here exactly one LfdNr is 0. A KG/LB or free KG/LB node sorts last, then a root
            ' element; two positions are ordered by Nr. In every other case the 0 sorts before the
            ' non-zero value through the line below.
            If tmpxDetail.LfdNr = 0 OrElse tmpyDetail.LfdNr = 0 Then
                ' hier ist eines=0 und das andere nicht
                ' Der Knoten 'KG555)' ist immer der letzte
                If tmpxDetail.DetailIsKGorLB OrElse tmpxDetail.DetailIsFREIEKGorLB Then Return 1
                If tmpyDetail.DetailIsKGorLB OrElse tmpyDetail.DetailIsFREIEKGorLB Then Return -1
                If tmpxDetail.DetailIsROOTELEMENT Then Return 1
                If tmpyDetail.DetailIsROOTELEMENT Then Return -1
                ' Wenn beide Positionen, sortieren nach Nr
                If tmpxDetail.DetailIsPOSITION AndAlso tmpyDetail.DetailIsPOSITION Then Return String.Compare(tmpxDetail.Nr, tmpyDetail.Nr)
            End If
            ' A larger LfdNr sorts later. Example: LfdNr 5 against 3 gives a positive difference
            ' and returns 1.
            If tmpxDetail.LfdNr - tmpyDetail.LfdNr > 0 Then Return 1 Else Return -1
        Else
            ' With equal LfdNr and different Kennung, a KG/LB node sorts after a root element.
            ' With equal Nr, a free KG/LB sorts after a plain KG/LB. Everything else falls through
            ' to the comparison of Nr.
            If tmpxDetail.Kennung <> tmpyDetail.Kennung Then
                'wenn Kennung ungleich dann immer zuerst Hierarchien, dann KG7, dann Positionen /nr(Kopieren beachten)
                If tmpxDetail.DetailIsKGorLB OrElse tmpxDetail.DetailIsFREIEKGorLB Then
                    If tmpyDetail.DetailIsROOTELEMENT Then Return 1
                End If
                If tmpyDetail.DetailIsKGorLB OrElse tmpyDetail.DetailIsFREIEKGorLB Then
                    If tmpxDetail.DetailIsROOTELEMENT Then Return -1
                End If
                ' die KG100 Daten sind jetzt extra in einem neuen Knoten 26.2.2009
                If tmpxDetail.Nr = tmpyDetail.Nr Then
                    If tmpxDetail.DetailIsFREIEKGorLB AndAlso tmpyDetail.DetailIsKGorLB Then Return 1
                    If tmpxDetail.DetailIsKGorLB AndAlso tmpyDetail.DetailIsFREIEKGorLB Then Return -1
                End If
            End If
            ' Culture-sensitive string comparison of Nr; two nodes with the same Nr (for example
            ' after copying) compare as 0.
            Return String.Compare(tmpxDetail.Nr, tmpyDetail.Nr) ' Kopieren results in 2 items gleicher Nummer
        End If
    End Function
End Class

''' <summary>
''' Wraps one cBaseKPLPhase (Nothing for the default phase) together with the two ribbon button
''' images chosen for it in the constructor.
''' </summary>
Public Class cKoKPLPhase

#Region " Properties "
    ''' <summary>
    ''' InstanceBaseKPLPhase
    ''' </summary>
    Private mvarInstanceBaseKPLPhase As cBaseKPLPhase = Nothing '9/2001

    ''' <summary>
    ''' eingelesener cBaseKPLPhase, der die Details eines cKoKPLPhase enthält. Wert = null für die Defaultphase
    ''' </summary>
    Public Property InstanceBaseKPLPhase() As cBaseKPLPhase '9/2001
        Get
            InstanceBaseKPLPhase = mvarInstanceBaseKPLPhase '9/2001
        End Get
        Set(ByVal Value As cBaseKPLPhase) '9/2001
            mvarInstanceBaseKPLPhase = Value '9/2001
        End Set
    End Property

    ''' <summary>
    ''' Button Images der Buttons in der RibbonToolBar, siehe RebuildPhases
    ''' </summary>
    Private mvarSmallImage As Drawing.Image = Nothing '9/2001
    Private mvarSmallPressedImage As Drawing.Image = Nothing '9/2001
    Public Property SmallImage() As Drawing.Image '9/2001
        Get
            SmallImage = mvarSmallImage '9/2001
        End Get
        Set(ByVal Value As Drawing.Image) '9/2001
            mvarSmallImage = Value '9/2001
        End Set
    End Property
    Public Property SmallPressedImage() As Drawing.Image '9/2001
        Get
            SmallPressedImage = mvarSmallPressedImage '9/2001
        End Get
        Set(ByVal Value As Drawing.Image) '9/2001
            mvarSmallPressedImage = Value '9/2001
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Only phases 1 to 3 get images. The row index is Phase - 1, the own small image sits in
    ''' column 0, and the shared active image in column 1. Example: phase 2 uses row 1. A Nothing
    ''' base phase or any other phase number leaves both images as Nothing.
    ''' </summary>
    Public Sub New(ByVal parInstanceBaseKPLPhase As cBaseKPLPhase)
        InstanceBaseKPLPhase = parInstanceBaseKPLPhase '9/2001
        If mvarInstanceBaseKPLPhase IsNot Nothing Then
            ' für die neue Phasenart (neue Kopfdatei MDI) im RibbonToggleButtonPhase.. änder-/erweiterbar
            Dim RibbonToggleButtonPhase(3, 2) As System.Drawing.Image
            ' Buttons "RibbonToggleButtonPhase ..." 3 pro Phase
            RibbonToggleButtonPhase(0, 0) = My.Resources.RibbonToggleButtonPhase1_SmallImage
            RibbonToggleButtonPhase(0, 1) = My.Resources.RibbonToggleButtonPhase123active
            RibbonToggleButtonPhase(1, 0) = My.Resources.RibbonToggleButtonPhase2_SmallImage
            RibbonToggleButtonPhase(1, 1) = My.Resources.RibbonToggleButtonPhase123active
            RibbonToggleButtonPhase(2, 0) = My.Resources.RibbonToggleButtonPhase3_SmallImage
            RibbonToggleButtonPhase(2, 1) = My.Resources.RibbonToggleButtonPhase123active
            Select Case mvarInstanceBaseKPLPhase.Phase
                Case 1 To 3
                    SmallImage = RibbonToggleButtonPhase(mvarInstanceBaseKPLPhase.Phase - 1, 0)
                    SmallPressedImage = RibbonToggleButtonPhase(mvarInstanceBaseKPLPhase.Phase - 1, 1)
            End Select
        End If
    End Sub


End Class
