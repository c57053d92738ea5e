' Keeps a tree of cost-planning detail entries in KoBKBNetDetailCol under keys of the form "D"
' plus ID, with matching TreeNodes in TvDetailTreeNodeCache. It recalculates element unit prices
' from the bottom up, deletes entries of several kinds and then updates the parent's totals,
' zeroes a subtree, and inserts free entries, positions and headings. Deletions either re-hang a
' sole child's children under its parent or remove the whole subtree with DelBKBNetDetail, then
' run GPBudget and GPSchaetz through NewCalcByColl or NewCalc. Inserts check the parent's kind and
' the Kennung of its existing children, build a new cKoBKBNetDetail and register it with
' AddBKBNetDetail. Positions and headings get a fractional LfdNr between their neighbours, so
' existing rows never need renumbering.
Imports System.Windows.Forms
Imports BPCoreLib
Imports C1.Win.C1FlexGrid
Imports BPControlsNet
Imports Qualevia.AldeTra.BPStrukturIdReturn
Partial Public Class cKoBKBNet
	Inherits cBaseBKBNet

    ''' <summary>
    ''' Hier Elementpreise und Zuschlag und Faktor neuberechnen
    ''' </summary>
    ''' <param name="parKoBKBNetDetailELENR"></param>
    ''' <returns></returns>
    Public Overloads Function NewCalcELE_EP(ByVal parKoBKBNetDetailELENR As cKoBKBNetDetail) As Decimal
        ' Recursive: the entry's ELEPreis becomes the sum of what its direct children return, and
        ' its EP becomes ELEFaktor times ELEPreis. The function returns that EP, so a parent adds
        ' up its children's factored prices, not their raw ELEPreis.
        Dim oDetailEPSum As Decimal
        oDetailEPSum = 0
        ' The return value starts at 0, so any entry that is not ELENR adds nothing to its
        ' parent's sum, including non-element children met during recursion.
        NewCalcELE_EP = oDetailEPSum
        If parKoBKBNetDetailELENR.Kennung <> "ELENR" Then Exit Function
        Dim oColl As Microsoft.VisualBasic.Collection
        oColl = getAllDirectChildsBKBNetDetail(parKoBKBNetDetailELENR)

        For Each oKo As cKoBKBNetDetail In oColl
            Dim mybOhneGP As Boolean = False
            Dim mystrPosTyp As String = ""
            ' A missing PosTyp is treated as an empty string so the dictionary lookup never gets
            ' Nothing; a type not in clsKoPosTypen.Liste counts as priced (OhneGP False).
            If IsNothing(oKo.PosTyp) = False Then
                mystrPosTyp = oKo.PosTyp
            End If
            If clsKoPosTypen.Liste.ContainsKey(mystrPosTyp) Then
                mybOhneGP = clsKoPosTypen.Liste(mystrPosTyp).OhneGP
            End If
            ' Children whose position type is flagged OhneGP are left out of the sum entirely and
            ' are not recalculated in this pass.
            If mybOhneGP = False Then
                oDetailEPSum = oDetailEPSum + NewCalcELE_EP(oKo)
            End If
        Next

        'wenn Childs vorhanden, dann ELE_EP='EPBerechneter ELENR
        If oColl.Count > 0 Then
            ' If there are children, ELEPreis is always overwritten with the computed sum, even
            ' when that sum is 0 because every child was excluded.
            parKoBKBNetDetailELENR.ELEPreis = oDetailEPSum
        Else
            ' A childless element of type POSITION keeps its own entered ELEPreis; any other
            ' childless element is reset to 0, the still-empty sum.
            If parKoBKBNetDetailELENR.ELENRTyp <> "POSITION" Then
                parKoBKBNetDetailELENR.ELEPreis = oDetailEPSum
            End If
        End If


        'EP, EPZuschlag berechnen 
        Dim iRoundDig As Integer
        iRoundDig = modKoFunc.MYDigitsEP

        Dim myEP As Decimal
        ' The product is computed in Double and then converted to Decimal. Example: ELEFaktor 1.5,
        ' ELEPreis 12.345 and MYDigitsEP 2 give 18.5175, which rounds away from zero to 18.52.
        myEP = CDec(parKoBKBNetDetailELENR.ELEFaktor * System.Convert.ToDouble(parKoBKBNetDetailELENR.ELEPreis))
        myEP = System.Math.Round(myEP, iRoundDig, MidpointRounding.AwayFromZero)

        ' Only a changed EP marks the entry dirty, recomputes EPZuschlag and saves it; an
        ' unchanged entry causes no database write. Example: EP 18.52 with EPFaktor 1.1 gives
        ' 20.372, which is stored as 20.37.
        If myEP <> parKoBKBNetDetailELENR.EP Then
            parKoBKBNetDetailELENR.WertChanged = True
            parKoBKBNetDetailELENR.EP = System.Math.Round(myEP, iRoundDig, MidpointRounding.AwayFromZero)
            parKoBKBNetDetailELENR.EPZuschlag = CDec(parKoBKBNetDetailELENR.EP * parKoBKBNetDetailELENR.EPFaktor)
            parKoBKBNetDetailELENR.EPZuschlag = System.Math.Round(parKoBKBNetDetailELENR.EPZuschlag, iRoundDig, MidpointRounding.AwayFromZero)

            parKoBKBNetDetailELENR.Speichern()
        End If
        ' Returns the stored EP rather than myEP, so the caller receives the entry's current value
        ' whether or not it was updated.
        oDetailEPSum = parKoBKBNetDetailELENR.EP

        NewCalcELE_EP = oDetailEPSum

    End Function

    Public Sub delLos(ByVal parLosBKBNetDetailID As Long)
        ' Only existing LOSNR entries are handled; an unknown ID or any other Kennung returns
        ' silently.
        If KoBKBNetDetailCol.ContainsKey("D" & parLosBKBNetDetailID) Then
            Dim bOK As Boolean
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim oParentKoBKBNetDetail As cKoBKBNetDetail
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parLosBKBNetDetailID)
            If oKoBKBNetDetail.Kennung = "LOSNR" Then bOK = True
            If bOK = True Then
                Dim bLastKindVonParent As Boolean
                bLastKindVonParent = False
                ' The parent is read from the cache without a check, so every Los is expected to
                ' have its parent loaded.
                oParentKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & oKoBKBNetDetail.ParentID)
                ' If the Los is its parent's only child, the Los is dissolved: its children move
                ' up to the parent and stay. Otherwise the Los and its whole subtree are deleted.
                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 1 Then
                    bLastKindVonParent = True
                End If
                If bLastKindVonParent = True Then
                    Dim oHashTableDetail As Hashtable
                    ' The Los's child table is taken before the Los is deleted, then reused both
                    ' to re-parent those children and to recalculate them.
                    oHashTableDetail = getBKBDetailColOf(oKoBKBNetDetail.ID)
                    giveNewParent(oHashTableDetail, oParentKoBKBNetDetail)
                    DelBKBNetDetail(oKoBKBNetDetail)
                    NewCalcByColl(oHashTableDetail, "GPBudget", False)
                    NewCalcByColl(oHashTableDetail, "GPSchaetz", False)
                Else
                    Dim oTvNode As System.Windows.Forms.TreeNode
                    ' Descendants are collected through the tree node cache, so the entry needs a
                    ' TreeNode registered under the same "D" plus ID key.
                    oTvNode = TvDetailTreeNodeCache.Item("D" & oKoBKBNetDetail.ID)

                    Dim oTmpDetailHashTable As Hashtable
                    oTmpDetailHashTable = New Hashtable
                    getAllChildsBKBNetDetailRekursiv(oTvNode, oTmpDetailHashTable)
                    ' Descendants are deleted before the Los itself; DoEvents lets pending window
                    ' messages run between the single deletions.
                    For Each oChildDetail As cKoBKBNetDetail In oTmpDetailHashTable.Values
                        System.Windows.Forms.Application.DoEvents()
                        DelBKBNetDetail(oChildDetail)
                    Next
                    DelBKBNetDetail(oKoBKBNetDetail)
                    Dim oDetailHash As Hashtable = New Hashtable
                    ' The remaining siblings are passed to NewCalcByColl once for GPBudget and
                    ' once for GPSchaetz, so both totals are updated after the removal.
                    oDetailHash = getBKBDetailColOf(oParentKoBKBNetDetail.ID)
                    NewCalcByColl(oDetailHash, "GPBudget", False)
                    NewCalcByColl(oDetailHash, "GPSchaetz", False)
                End If

                ' The parent is recalculated on its own only when it is left with no children, for
                ' example when a sole Los had no children to hand up.
                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 0 Then
                    oParentKoBKBNetDetail.Speichern()
                    NewCalc(oParentKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(oParentKoBKBNetDetail, "GPSchaetz", Nothing, False)
                End If
            End If
        End If
    End Sub
    Public Sub delBauteilAstFast(ByVal parBauteilBKBNetDetailID As Long)
        ' Same flow as delLos, but for BAUNR entries. The subtree is removed through delAst, and
        ' computed totals of an emptied parent are also reset.
        If KoBKBNetDetailCol.ContainsKey("D" & parBauteilBKBNetDetailID) Then
            Dim bOK As Boolean
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim oParentKoBKBNetDetail As cKoBKBNetDetail
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parBauteilBKBNetDetailID)
            If oKoBKBNetDetail.Kennung = "BAUNR" Then bOK = True
            If bOK = True Then
                Dim bLastKindVonParent As Boolean
                bLastKindVonParent = False
                oParentKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & oKoBKBNetDetail.ParentID)
                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 1 Then
                    bLastKindVonParent = True
                End If
                If bLastKindVonParent = True Then
                    Dim oHashTableDetail As Hashtable
                    oHashTableDetail = getBKBDetailColOf(oKoBKBNetDetail.ID)
                    giveNewParent(oHashTableDetail, oParentKoBKBNetDetail)
                    DelBKBNetDetail(oKoBKBNetDetail)
                    NewCalcByColl(oHashTableDetail, "GPBudget", False)
                    NewCalcByColl(oHashTableDetail, "GPSchaetz", False)
                Else
                    Dim oTvNode As System.Windows.Forms.TreeNode
                    oTvNode = TvDetailTreeNodeCache.Item("D" & oKoBKBNetDetail.ID)
                    ' delAst receives the Bauteil's TreeNode and takes care of the whole branch
                    ' below it.
                    Call delAst(oTvNode)
                    Dim oDetailHash As Hashtable = New Hashtable
                    oDetailHash = getBKBDetailColOf(oParentKoBKBNetDetail.ID)
                    NewCalcByColl(oDetailHash, "GPBudget", False)
                    NewCalcByColl(oDetailHash, "GPSchaetz", False)
                End If

                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 0 Then
                    ' Once the parent is empty, each total whose Errechnet flag is set is zeroed
                    ' and its flag cleared before saving. A total derived from children therefore
                    ' does not remain; totals with the flag False are kept.
                    If oParentKoBKBNetDetail.GPBudgetErrechnet = True Then
                        oParentKoBKBNetDetail.GPBudgetErrechnet = False
                        oParentKoBKBNetDetail.GPBudget = 0
                    End If
                    If oParentKoBKBNetDetail.GPSchaetzErrechnet = True Then
                        oParentKoBKBNetDetail.GPSchaetzErrechnet = False
                        oParentKoBKBNetDetail.GPSchaetz = 0
                    End If

                    oParentKoBKBNetDetail.Speichern()
                    NewCalc(oParentKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(oParentKoBKBNetDetail, "GPSchaetz", Nothing, False)
                End If

            End If
        End If
    End Sub
    Public Sub delBauteil(ByVal parBauteilBKBNetDetailID As Long)
        ' Same as delBauteilAstFast except that descendants are deleted one by one as in delLos,
        ' and an emptied parent's computed totals are not reset before saving.
        If KoBKBNetDetailCol.ContainsKey("D" & parBauteilBKBNetDetailID) Then
            Dim bOK As Boolean
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim oParentKoBKBNetDetail As cKoBKBNetDetail
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parBauteilBKBNetDetailID)
            If oKoBKBNetDetail.Kennung = "BAUNR" Then bOK = True
            If bOK = True Then
                Dim bLastKindVonParent As Boolean
                bLastKindVonParent = False
                oParentKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & oKoBKBNetDetail.ParentID)
                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 1 Then
                    bLastKindVonParent = True
                End If
                If bLastKindVonParent = True Then
                    Dim oHashTableDetail As Hashtable
                    oHashTableDetail = getBKBDetailColOf(oKoBKBNetDetail.ID)
                    giveNewParent(oHashTableDetail, oParentKoBKBNetDetail)
                    DelBKBNetDetail(oKoBKBNetDetail)
                    NewCalcByColl(oHashTableDetail, "GPBudget", False)
                    NewCalcByColl(oHashTableDetail, "GPSchaetz", False)
                Else

                    Dim oTvNode As System.Windows.Forms.TreeNode
                    oTvNode = TvDetailTreeNodeCache.Item("D" & oKoBKBNetDetail.ID)

                    Dim myTmpHash As Hashtable
                    myTmpHash = New Hashtable
                    ' Descendants gathered from the TreeNode are deleted before the Bauteil
                    ' itself.
                    getAllChildsBKBNetDetailRekursiv(oTvNode, myTmpHash)
                    For Each myBKBNetDetail As cKoBKBNetDetail In myTmpHash.Values
                        System.Windows.Forms.Application.DoEvents()
                        DelBKBNetDetail(myBKBNetDetail)
                    Next
                    DelBKBNetDetail(oKoBKBNetDetail)
                    Dim oDetailHash As Hashtable = New Hashtable
                    oDetailHash = getBKBDetailColOf(oParentKoBKBNetDetail.ID)
                    NewCalcByColl(oDetailHash, "GPBudget", False)
                    NewCalcByColl(oDetailHash, "GPSchaetz", False)
                End If

                If getBKBDetailColOf(oParentKoBKBNetDetail.ID).Count = 0 Then
                    oParentKoBKBNetDetail.Speichern()
                    NewCalc(oParentKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(oParentKoBKBNetDetail, "GPSchaetz", Nothing, False)
                End If

            End If
        End If
    End Sub
    Public Sub delFreierEintrag(ByVal parFreierEintragBKBNetDetailID As Long)
        ' Only FRENR entries are handled. Unlike the Los and Bauteil deletions, the entry is never
        ' dissolved; its whole subtree is always removed.
        If KoBKBNetDetailCol.ContainsKey("D" & parFreierEintragBKBNetDetailID) Then
            Dim bOK As Boolean
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parFreierEintragBKBNetDetailID)
            If oKoBKBNetDetail.Kennung = "FRENR" Then bOK = True
            If bOK = True Then

                Dim oParentKoBKBNetDetail As cKoBKBNetDetail
                ' The parent is fetched before the deletion so it can be updated afterwards.
                oParentKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & oKoBKBNetDetail.ParentID)


                Dim oTvNode As System.Windows.Forms.TreeNode
                oTvNode = TvDetailTreeNodeCache.Item("D" & oKoBKBNetDetail.ID)

                Dim myTmpHash As Hashtable
                myTmpHash = New Hashtable
                getAllChildsBKBNetDetailRekursiv(oTvNode, myTmpHash)
                ' Descendants first, then the entry itself; DoEvents runs between the single
                ' deletions.
                For Each myBKBNetDetail As cKoBKBNetDetail In myTmpHash.Values
                    System.Windows.Forms.Application.DoEvents()
                    DelBKBNetDetail(myBKBNetDetail)
                Next
                DelBKBNetDetail(oKoBKBNetDetail)

                Dim oDetailHash As Hashtable = New Hashtable
                oDetailHash = getBKBDetailColOf(oParentKoBKBNetDetail.ID)
                ' If the parent has no children left, its computed totals are zeroed, the flags
                ' are cleared, and the parent is saved and recalculated.
                If oDetailHash.Count = 0 Then
                    If oParentKoBKBNetDetail.GPBudgetErrechnet = True Then
                        oParentKoBKBNetDetail.GPBudgetErrechnet = False
                        oParentKoBKBNetDetail.GPBudget = 0
                    End If
                    If oParentKoBKBNetDetail.GPSchaetzErrechnet = True Then
                        oParentKoBKBNetDetail.GPSchaetzErrechnet = False
                        oParentKoBKBNetDetail.GPSchaetz = 0
                    End If

                    oParentKoBKBNetDetail.Speichern()
                    NewCalc(oParentKoBKBNetDetail, "GPBudget", Nothing, False)
                    NewCalc(oParentKoBKBNetDetail, "GPSchaetz", Nothing, False)

                Else
                    ' Otherwise only the first remaining sibling is passed to NewCalc, once for
                    ' each total whose Errechnet flag is set on the parent. Both Exit For
                    ' statements end the loop after that first child.
                    For Each oKoBKBNetDetailChild As cKoBKBNetDetail In oDetailHash.Values
                        If oParentKoBKBNetDetail.GPBudgetErrechnet = True Then
                            NewCalc(oKoBKBNetDetailChild, "GPBudget", Nothing, False)
                        End If
                        If oParentKoBKBNetDetail.GPSchaetzErrechnet = True Then
                            NewCalc(oKoBKBNetDetailChild, "GPSchaetz", Nothing, False)
                            Exit For
                        End If
                        Exit For
                    Next
                End If

            End If
        End If
    End Sub
    'MS247 
    ''' <summary>
    ''' delPosition 
    ''' Soll die Position löschen
    ''' </summary>
    ''' <param name="parPositionBKBNetDetailID"></param>
    ''' <remarks></remarks>
    Public Sub delPosition(ByVal parPositionBKBNetDetailID As Long)
        ' Positions are stored as FRENR entries with FRENRTyp "POSITION", so the FRENR deletion
        ' and its checks apply unchanged.
        delFreierEintrag(parPositionBKBNetDetailID)
    End Sub
    Public Sub delIrgendeinEintrag(ByVal parIrgendeinEintragDetailID As Long)
        ' Dispatches on Kennung. PRONR and any unlisted Kennung do nothing, so a PRONR entry
        ' cannot be deleted through this method. LOSNR, BAUNR and DINNR use the AstFast variants.
        If KoBKBNetDetailCol.ContainsKey("D" & parIrgendeinEintragDetailID) Then
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parIrgendeinEintragDetailID)
            Select Case oKoBKBNetDetail.Kennung
                Case "PRONR"

                Case "LOSNR"
                    delLosAstFast(parIrgendeinEintragDetailID)
                Case "BAUNR"
                    delBauteilAstFast(parIrgendeinEintragDetailID)
                Case "DINNR"
                    delKostengruppenAstFast(parIrgendeinEintragDetailID)
                Case "FRENR"
                    delFreierEintrag(parIrgendeinEintragDetailID)
                Case "ELENR"
                    delElement(parIrgendeinEintragDetailID)
            End Select
        End If
    End Sub
    'MS375
    ''' <summary>
    ''' setBKBNetDetailNull 
    ''' Soll den Eintrag und seine Childs auf 0 setzen (EP=0, fr Faktor = 0)
    ''' </summary>
    ''' <param name="parBKBNetDetailID"></param>
    ''' <remarks></remarks>
    Public Sub setBKBNetDetailNull(ByVal parBKBNetDetailID As Long)
        ' An unknown ID is ignored. The entry must also have a TreeNode in TvDetailTreeNodeCache,
        ' which is read without a check.
        If KoBKBNetDetailCol.ContainsKey("D" & parBKBNetDetailID) Then
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parBKBNetDetailID)
            Dim oTvNode As System.Windows.Forms.TreeNode
            oTvNode = TvDetailTreeNodeCache.Item("D" & oKoBKBNetDetail.ID)

            Dim myTmpHash As Hashtable
            myTmpHash = New Hashtable
            getAllChildsBKBNetDetailRekursiv(oTvNode, myTmpHash)
            ' All descendants are set to null before the entry itself, so the final NewCalc starts
            ' from values that are already zeroed.
            For Each myBKBNetDetail As cKoBKBNetDetail In myTmpHash.Values
                System.Windows.Forms.Application.DoEvents()
                myBKBNetDetail.SetNull()
            Next
            oKoBKBNetDetail.SetNull()

            ' Only the entry itself is recalculated, for both GPBudget and GPSchaetz.
            Call NewCalc(oKoBKBNetDetail, "GPBudget", Nothing, False)
            Call NewCalc(oKoBKBNetDetail, "GPSchaetz", Nothing, False)

        End If
    End Sub
    'MS100
    ''' <summary>
    ''' returns new freien eintrag oKoBKBNetDetail or Nothing
    ''' </summary>
    ''' <param name="parParentBKBNetDetailID"></param>
    ''' <param name="parFreierEintragNr"></param>
    ''' <param name="parFreierEintragBez"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function insFreierEintrag(ByVal parParentBKBNetDetailID As Integer, ByVal parFreierEintragNr As String, ByVal parFreierEintragBez As String) As cKoBKBNetDetail
        ' Returns Nothing when the parent ID is unknown or the parent may not take a free entry.
        insFreierEintrag = Nothing
        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim bOK As Boolean
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID)

            'MS150
            'MS153
            If bHasChildren(oKoBKBNetDetail) = False Then
                ' A childless parent accepts a free entry unless the parent is itself a FRENR
                ' position.
                If oKoBKBNetDetail.Kennung = "FRENR" And oKoBKBNetDetail.FRENRTyp = "POSITION" Then
                    bOK = False
                Else
                    bOK = True
                End If

            ElseIf bHasChildrenOfKennung(oKoBKBNetDetail, "DINNR") = True Or bHasChildrenOfKennung(oKoBKBNetDetail, "FRENR") = True Then
                ' A parent that already has children accepts a free entry only if it has DINNR or
                ' FRENR children among them. This keeps free entries out of branches that hold
                ' other kinds, such as ELENR.
                bOK = True
            End If
            If bOK = True Then
                Dim oNewKoBKBNetDetail As cKoBKBNetDetail
                oNewKoBKBNetDetail = New cKoBKBNetDetail
                oNewKoBKBNetDetail.FullDatabaseName = DBNameOfDetail
                oNewKoBKBNetDetail.KoID = ID
                oNewKoBKBNetDetail.KoBKBNetParent = Me
                oNewKoBKBNetDetail.Kennung = "FRENR"
                oNewKoBKBNetDetail.ParentID = parParentBKBNetDetailID
                ' The new entry sits one hierarchy level below its parent and inherits the detail
                ' database and Ko ID of this object.
                oNewKoBKBNetDetail.HierStufe = oKoBKBNetDetail.HierStufe + 1
                oNewKoBKBNetDetail.Nr = parFreierEintragNr
                oNewKoBKBNetDetail.Bezeichnung = parFreierEintragBez
                oNewKoBKBNetDetail.MWSt = MWStLosBauFre
                ' A neutral factor of 1 is set; EP and EPZuschlag are left at their defaults.
                oNewKoBKBNetDetail.EPFaktor = 1

                ' If Exist returns a positive value, Laden fills in the record's ID and the object
                ' already cached under that ID replaces the new one. AddBKBNetDetail is still
                ' called with that object.
                If oNewKoBKBNetDetail.Exist > 0 Then
                    oNewKoBKBNetDetail.Laden()
                    oNewKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & oNewKoBKBNetDetail.ID)
                End If
                Call AddBKBNetDetail(oNewKoBKBNetDetail)
                insFreierEintrag = oNewKoBKBNetDetail
            End If
        End If
    End Function

    'MS150
    ''' <summary>
    ''' returns new oKoBKBNetDetail, if BKBND exists or on Dublikat Doing Nothing
    '''   Following Table FRENR
    '''   LOSNR_UAR
    '''   BAUNR_UAR
    '''   DINNR_UAR
    '''   FRENR_UAR
    '''  InFRENR
    ''' </summary>
    ''' <param name="parParentBKBNetDetailID"></param>
    ''' <param name="parFreierEintragNr"></param>
    ''' <param name="parFreierEintragBez"></param>
    ''' <param name="parPositionLangtext"></param>
    ''' <param name="parPositionLBNr"></param>
    ''' <param name="parPositionTextQuelle"></param>
    ''' <param name="parPositionDIN81Nr"></param>
    ''' <param name="parPositionDIN93Nr"></param>
    ''' <param name="parPositionDIN06Nr"></param>
    ''' <param name="parPositionDIN18Nr"></param>
    ''' <param name="parPositionAKSNr"></param>
    ''' <param name="parPositionDINFREINr"></param>
    ''' <param name="parPreis"></param>
    ''' <param name="parDimension"></param>
    ''' <param name="parMenge"></param>
    ''' <param name="parPosTyp"></param>
    ''' <param name="parCollOfTextQuellen"></param>
    ''' <param name="parEPFaktor"></param>
    ''' <param name="parLfdNr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function insPosition(ByVal parParentBKBNetDetailID As Integer,
                                 ByVal parPrecessorBKBNetDetailID As Long,
                                 ByVal parSuccessorBKBNetDetailID As Long,
                                 ByVal parPositionNr As String,
                                ByVal parPositionBez As String,
                                ByVal parPositionLangtext() As Byte,
                                ByVal parPositionLBNr As String,
                                ByVal parPositionTextQuelle As String,
                                ByVal parPositionDIN81Nr As String,
                                ByVal parPositionDIN93Nr As String,
                                ByVal parPositionDIN06Nr As String,
                                ByVal parPositionDIN18Nr As String,
                                ByVal parPositionAKSNr As String,
                                ByVal parPositionDINFREINr As String,
                                ByVal parPreis As Decimal,
                                ByVal parDimension As String,
                                ByVal parMenge As Double,
                                ByVal parPosTyp As String,
                                ByVal parCollOfTextQuellen As Collection,
                                ByVal parEPFaktor As Double,
                                Optional ByVal parLfdNr As Double = 0) As cKoBKBNetDetail
        ' Returns Nothing for an unknown parent. A parent that refuses the insert is returned
        ' itself, so callers must compare the result with the parent to detect a refusal.
        insPosition = Nothing
        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim bOK As Boolean
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID)

            'MS150
            'MS153
            If oKoBKBNetDetail.DetailIsPOSITION = False And oKoBKBNetDetail.DetailIsUEBERSCHRIFT = False Then
                ' The parent must be neither a position nor a heading. A childless parent accepts;
                ' a parent with children accepts only if it has DINNR, FRENR or ELENR children.
                If bHasChildren(oKoBKBNetDetail) = False Then
                    bOK = True
                ElseIf bHasChildrenOfKennung(oKoBKBNetDetail, "DINNR") = True Or bHasChildrenOfKennung(oKoBKBNetDetail, "FRENR") = True Or bHasChildrenOfKennung(oKoBKBNetDetail, "ELENR") = True Then
                    bOK = True
                End If
            End If


            If bOK = True Then
                Dim myLfdNr As Double
                myLfdNr = parLfdNr
                Dim oPreKoBKBND As cKoBKBNetDetail
                oPreKoBKBND = Nothing
                ' A predecessor or successor ID of 0 or less means there is no neighbour on that
                ' side; a positive ID must be present in the cache.
                If parPrecessorBKBNetDetailID > 0 Then
                    oPreKoBKBND = KoBKBNetDetailCol.Item("D" & parPrecessorBKBNetDetailID)
                End If
                Dim oSucKoBKBND As cKoBKBNetDetail
                oSucKoBKBND = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    oSucKoBKBND = KoBKBNetDetailCol.Item("D" & parSuccessorBKBNetDetailID)
                End If
                ' With no neighbours, the caller's parLfdNr is used unchanged, which is 0 when
                ' omitted.
                If oPreKoBKBND Is Nothing And oSucKoBKBND Is Nothing Then
                    myLfdNr = parLfdNr
                ElseIf oPreKoBKBND IsNot Nothing And oSucKoBKBND Is Nothing Then
                    ' With only a predecessor, the new LfdNr is one more than its LfdNr, for
                    ' example 3 gives 4. If the predecessor's LfdNr is 0, the fallback is half of
                    ' GetMINDetailLfdNrOfParentNot0, or 1 when that returns 0.
                    If oPreKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        myLfdNr = oPreKoBKBND.LfdNr + 1
                    End If
                ElseIf oPreKoBKBND Is Nothing And oSucKoBKBND IsNot Nothing Then
                    ' With only a successor, the new LfdNr is half of its LfdNr, for example 4
                    ' gives 2, so the new row sorts before it. A successor LfdNr of 0 uses the
                    ' same fallback as above.
                    If oSucKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        myLfdNr = oSucKoBKBND.LfdNr / 2
                    End If
                ElseIf oPreKoBKBND IsNot Nothing And oSucKoBKBND IsNot Nothing Then
                    ' If the successor reports DetailIsKGorLB or DetailIsFREIEKGorLB, it is not
                    ' used for bisecting, and the new row goes directly after the predecessor at
                    ' predecessor plus 1.
                    If oSucKoBKBND.DetailIsKGorLB = True Or oSucKoBKBND.DetailIsFREIEKGorLB = True Then
                        myLfdNr = oPreKoBKBND.LfdNr + 1
                    ElseIf oPreKoBKBND.LfdNr = 0 Or oSucKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        ' Midpoint insertion: 3 and 4 give 3.5, and a second insert between 3 and
                        ' 3.5 gives 3.25. Each insert at the same spot halves the gap again.
                        myLfdNr = (oPreKoBKBND.LfdNr + oSucKoBKBND.LfdNr) / 2
                    End If
                End If

                Dim myDetailNr As String
                myDetailNr = parPositionNr.Trim
                If myDetailNr Is Nothing OrElse myDetailNr = "" Then
                    ' A blank number triggers auto-numbering. It starts at "0001" and rises to one
                    ' more than the highest four-digit, all-numeric number among the direct child
                    ' positions, padded with zeros. Example: "0003", "0010" and "A1" give "0011";
                    ' numbers that are not numeric or not four characters long are ignored.
                    myDetailNr = "0001"
                    'MS218
                    Dim oCol As Collection = Nothing
                    oCol = getAllDirectChildsBKBNetDetail(oKoBKBNetDetail)
                    For Each oChildBKBND As cKoBKBNetDetail In oCol
                        If oChildBKBND.Kennung = "FRENR" And oChildBKBND.FRENRTyp = "POSITION" Then
                            Dim iPosNr As Integer
                            Dim myOK As Boolean
                            myOK = True
                            If oChildBKBND.Nr.Length = 4 Then
                                For Each myCC In oChildBKBND.Nr.ToCharArray
                                    If Char.IsDigit(myCC) = False Then
                                        myOK = False
                                        Exit For
                                    End If
                                Next
                                If myOK = True Then
                                    iPosNr = System.Int32.Parse(oChildBKBND.Nr)
                                    iPosNr = iPosNr + 1
                                    If iPosNr > System.Int32.Parse(myDetailNr) Then
                                        myDetailNr = iPosNr.ToString.PadLeft(4, "0"c)
                                    End If
                                End If
                            Else
                                myOK = False
                            End If
                        End If
                    Next
                Else
                    ' A given number that a direct child position already uses gets a suffix "_1",
                    ' "_2" and so on until it is unique. The suffix is always built from the
                    ' original number. Example: with "0005" and "0005_1" present, the result is
                    ' "0005_2".
                    Dim myDetailNrCopy As String = myDetailNr
                    Dim mb As Boolean = False
                    Dim i As Integer = 0
                    Dim myCol As Collection = Nothing
                    myCol = getAllDirectChildsBKBNetDetail(oKoBKBNetDetail)
                    Do Until mb = True
                        i = i + 1
                        mb = True
                        For Each oChildBKBND As cKoBKBNetDetail In myCol
                            If oChildBKBND.DetailIsPOSITION = True Then
                                If oChildBKBND.Nr = myDetailNrCopy Then
                                    myDetailNrCopy = myDetailNr & "_" & i.ToString
                                    mb = False
                                End If
                            End If
                        Next
                    Loop
                    myDetailNr = myDetailNrCopy
                End If

                Dim oNewKoBKBNetDetail As cKoBKBNetDetail
                oNewKoBKBNetDetail = New cKoBKBNetDetail
                oNewKoBKBNetDetail.FullDatabaseName = DBNameOfDetail
                oNewKoBKBNetDetail.KoID = ID
                oNewKoBKBNetDetail.KoBKBNetParent = Me
                oNewKoBKBNetDetail.Kennung = "FRENR"
                oNewKoBKBNetDetail.ParentID = parParentBKBNetDetailID
                oNewKoBKBNetDetail.HierStufe = oKoBKBNetDetail.HierStufe + 1
                oNewKoBKBNetDetail.Nr = myDetailNr
                oNewKoBKBNetDetail.Bezeichnung = parPositionBez
                oNewKoBKBNetDetail.MWSt = MWStLosBauFre
                oNewKoBKBNetDetail.FRENRTyp = "POSITION"
                oNewKoBKBNetDetail.Langtext = parPositionLangtext
                oNewKoBKBNetDetail.LBNr = parPositionLBNr
                oNewKoBKBNetDetail.AKSNr = parPositionAKSNr
                oNewKoBKBNetDetail.DIN81Nr = parPositionDIN81Nr
                oNewKoBKBNetDetail.DIN93Nr = parPositionDIN93Nr
                oNewKoBKBNetDetail.DIN06Nr = parPositionDIN06Nr
                oNewKoBKBNetDetail.DIN18Nr = parPositionDIN18Nr
                oNewKoBKBNetDetail.DINFreiNr = parPositionDINFREINr
                Dim iRoundDig As Integer
                iRoundDig = modKoFunc.MYDigitsEP
                ' EP is rounded away from zero to MYDigitsEP places; EPZuschlag is then EP times
                ' parEPFaktor, rounded the same way.
                oNewKoBKBNetDetail.EP = Math.Round(parPreis, iRoundDig, MidpointRounding.AwayFromZero)

                oNewKoBKBNetDetail.EPFaktor = parEPFaktor
                oNewKoBKBNetDetail.EPZuschlag = Math.Round(CDec(oNewKoBKBNetDetail.EP * oNewKoBKBNetDetail.EPFaktor), iRoundDig, MidpointRounding.AwayFromZero)

                oNewKoBKBNetDetail.TextQuelle = parPositionTextQuelle
                oNewKoBKBNetDetail.LfdNr = myLfdNr
                oNewKoBKBNetDetail.Dimension = parDimension
                oNewKoBKBNetDetail.Menge = parMenge

                ' GPSchaetz is set only when both Menge and EPZuschlag are non-zero. The second
                ' assignment decides the value: Menge times EPZuschlag, rounded to 2 places in
                ' Math.Round's default to-even mode. Example: Menge 3 and EPZuschlag 20.37 give
                ' 61.11.
                If oNewKoBKBNetDetail.Menge <> 0 And oNewKoBKBNetDetail.EPZuschlag <> 0 Then
                    oNewKoBKBNetDetail.GPSchaetz = CDec(oNewKoBKBNetDetail.Menge * oNewKoBKBNetDetail.EPZuschlag)
                    oNewKoBKBNetDetail.GPSchaetz = Math.Round(CDec(oNewKoBKBNetDetail.Menge * Math.Round(oNewKoBKBNetDetail.EPZuschlag, modKoFunc.MYDigitsEP)), 2)
                End If

                ' A PosTyp of Nothing is stored as an empty string, the same key NewCalcELE_EP
                ' uses for an entry without a position type.
                If Not parPosTyp Is Nothing Then
                    oNewKoBKBNetDetail.PosTyp = parPosTyp
                Else
                    oNewKoBKBNetDetail.PosTyp = ""
                End If
                Dim myTextQuelleHistoryXML As String
                myTextQuelleHistoryXML = ""
                If parCollOfTextQuellen IsNot Nothing Then
                    ' The text source history is stored as an XML string built from the
                    ' collection; it stays empty when no collection is given.
                    myTextQuelleHistoryXML = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                oNewKoBKBNetDetail.TextQuelleHistory = myTextQuelleHistoryXML

                Call AddBKBNetDetail(oNewKoBKBNetDetail)
                insPosition = oNewKoBKBNetDetail
            Else
                ' A refused insert returns the parent, not Nothing.
                insPosition = oKoBKBNetDetail
            End If
        End If
    End Function
    'MS153
    Public Function insUeberschrift(ByVal parParentBKBNetDetailID As Integer,
                                 ByVal parPrecessorBKBNetDetailID As Long,
                                 ByVal parSuccessorBKBNetDetailID As Long,
                                 ByVal parUeberschriftBez As String,
                                 ByVal parCollOfTextQuellen As Collection) As cKoBKBNetDetail
        ' Same parent checks and LfdNr placement as insPosition. Differences: with no neighbours
        ' the LfdNr is 1, the number comes from getHighestUeberschriftNrOfParent, and no duplicate
        ' suffixing is done.
        insUeberschrift = Nothing
        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim oKoBKBNetDetail As cKoBKBNetDetail
            Dim bOK As Boolean
            bOK = False
            oKoBKBNetDetail = KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID)

            'MS150
            'MS153
            If oKoBKBNetDetail.DetailIsPOSITION = False And oKoBKBNetDetail.DetailIsUEBERSCHRIFT = False Then
                If bHasChildren(oKoBKBNetDetail) = False Then
                    bOK = True
                ElseIf bHasChildrenOfKennung(oKoBKBNetDetail, "DINNR") = True Or bHasChildrenOfKennung(oKoBKBNetDetail, "FRENR") = True Or bHasChildrenOfKennung(oKoBKBNetDetail, "ELENR") = True Then
                    bOK = True
                End If
            End If


            ' The LfdNr rules match insPosition: predecessor plus 1, successor halved, or the
            ' midpoint of both, with the GetMINDetailLfdNrOfParentNot0 fallback when a neighbour's
            ' LfdNr is 0.
            If bOK = True Then
                Dim myLfdNr As Double
                myLfdNr = 0
                Dim oPreKoBKBND As cKoBKBNetDetail
                oPreKoBKBND = Nothing
                If parPrecessorBKBNetDetailID > 0 Then
                    oPreKoBKBND = KoBKBNetDetailCol.Item("D" & parPrecessorBKBNetDetailID)
                End If
                Dim oSucKoBKBND As cKoBKBNetDetail
                oSucKoBKBND = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    oSucKoBKBND = KoBKBNetDetailCol.Item("D" & parSuccessorBKBNetDetailID)
                End If
                If oPreKoBKBND Is Nothing And oSucKoBKBND Is Nothing Then
                    ' Unlike insPosition, an insert with no neighbours on either side always gets
                    ' LfdNr 1, because this method takes no caller-supplied value.
                    myLfdNr = 1
                ElseIf oPreKoBKBND IsNot Nothing And oSucKoBKBND Is Nothing Then
                    If oPreKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        myLfdNr = oPreKoBKBND.LfdNr + 1
                    End If
                ElseIf oPreKoBKBND Is Nothing And oSucKoBKBND IsNot Nothing Then
                    If oSucKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        myLfdNr = oSucKoBKBND.LfdNr / 2
                    End If
                ElseIf oPreKoBKBND IsNot Nothing And oSucKoBKBND IsNot Nothing Then
                    ' A successor reporting DetailIsKGorLB or DetailIsFREIEKGorLB is skipped for
                    ' bisecting, and the heading follows the predecessor at predecessor plus 1.
                    If oSucKoBKBND.DetailIsKGorLB = True Or oSucKoBKBND.DetailIsFREIEKGorLB = True Then
                        myLfdNr = oPreKoBKBND.LfdNr + 1
                    ElseIf oPreKoBKBND.LfdNr = 0 Or oSucKoBKBND.LfdNr = 0 Then
                        Dim mydetailLFDNR As Double
                        mydetailLFDNR = GetMINDetailLfdNrOfParentNot0(oKoBKBNetDetail)
                        If mydetailLFDNR = 0 Then
                            myLfdNr = 1
                        Else
                            myLfdNr = mydetailLFDNR / 2
                        End If
                    Else
                        myLfdNr = (oPreKoBKBND.LfdNr + oSucKoBKBND.LfdNr) / 2
                    End If
                End If

                Dim myDetailNr As String
                ' The heading's number is taken directly from getHighestUeberschriftNrOfParent for
                ' this parent.
                myDetailNr = getHighestUeberschriftNrOfParent(oKoBKBNetDetail) 'auf oKoBKBNetDetail positionieren 
                Dim oNewKoBKBNetDetail As cKoBKBNetDetail
                oNewKoBKBNetDetail = New cKoBKBNetDetail
                oNewKoBKBNetDetail.FullDatabaseName = DBNameOfDetail
                oNewKoBKBNetDetail.KoID = ID
                oNewKoBKBNetDetail.KoBKBNetParent = Me
                oNewKoBKBNetDetail.Kennung = "FRENR"
                oNewKoBKBNetDetail.ParentID = parParentBKBNetDetailID
                oNewKoBKBNetDetail.HierStufe = oKoBKBNetDetail.HierStufe + 1
                oNewKoBKBNetDetail.Nr = myDetailNr
                oNewKoBKBNetDetail.Bezeichnung = parUeberschriftBez
                oNewKoBKBNetDetail.MWSt = MWStLosBauFre
                oNewKoBKBNetDetail.FRENRTyp = "UEBERSCHRIFT"
                ' A heading carries no price: EP and EPZuschlag are 0 with a neutral factor of 1,
                ' and neither Menge nor GPSchaetz is set.
                oNewKoBKBNetDetail.EP = 0
                oNewKoBKBNetDetail.EPFaktor = 1
                oNewKoBKBNetDetail.EPZuschlag = 0
                oNewKoBKBNetDetail.LfdNr = myLfdNr
                Dim myTextQuelleHistoryXML As String
                myTextQuelleHistoryXML = ""
                If parCollOfTextQuellen IsNot Nothing Then
                    myTextQuelleHistoryXML = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                oNewKoBKBNetDetail.TextQuelleHistory = myTextQuelleHistoryXML

                Call AddBKBNetDetail(oNewKoBKBNetDetail)

                insUeberschrift = oNewKoBKBNetDetail
            Else
                ' A refused insert returns the parent itself, as in insPosition.
                insUeberschrift = oKoBKBNetDetail
            End If
        End If
    End Function
End Class
