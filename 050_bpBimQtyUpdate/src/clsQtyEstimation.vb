Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports bp_CalcEngine
Public Class clsQtyEstimation
    Public Delegate Function GetFilteredTabMassenRecordsDelegate(ByVal AItem As Object) As List(Of SingleDBObj)
    Private _GetFilteredTabMassenRecordsDelegate As GetFilteredTabMassenRecordsDelegate = Nothing
    Private _UnfilteredTabMassenRecords As List(Of SingleDBObj)
    Private _UnfilteredTabMasHeadRecords As List(Of SingleDBObj)
    Private _RefID As Integer
    Private _QtyReferences As List(Of clsQtyReference)
    Private _CurrentReferences As List(Of clsQtyReference)
    Private _CalcEngine As clsEvaluationEngine
    Private _FilteredTabMassenRecords As List(Of SingleDBObj)
    Private _TabMasHeadRecord As Base.cBaseTabMasHead
    Private _RefIds As List(Of Integer)
    Private _Constants As clsConstants

    Public Sub New(ATabMassenRecords As List(Of SingleDBObj), ATabMasHeadRecords As List(Of SingleDBObj), ARefID As Integer)
        _UnfilteredTabMassenRecords = ATabMassenRecords
        _UnfilteredTabMasHeadRecords = ATabMasHeadRecords
        _RefID = ARefID

        _GetFilteredTabMassenRecordsDelegate = AddressOf GetFilteredTabMassenRecords1
    End Sub
    Public Sub New(ATabMassenRecords As List(Of SingleDBObj), ATabMasHeadRecords As List(Of SingleDBObj), AReferences As List(Of clsQtyReference))
        _UnfilteredTabMassenRecords = ATabMassenRecords
        _UnfilteredTabMasHeadRecords = ATabMasHeadRecords
        _QtyReferences = AReferences

        _GetFilteredTabMassenRecordsDelegate = AddressOf GetFilteredTabMassenRecords2
    End Sub

    ''' <summary>
    ''' calculates the total qty
    ''' </summary>
    ''' <param name="AQty">result: the calculated qty</param>
    ''' <param name="AModifiedRef"></param>
    ''' <returns>true for success</returns>
    ''' <remarks>every 'Z' element gets the sum of the plain items since the last 'Z' element,
    ''' every 'A' element gets the sum of the 'H' header amounts since the last 'A' element,
    ''' every 'P' element gets the running sum of all plain items.
    ''' The running sum, multiplied by the header's factor and rounded, is the total qty.
    ''' </remarks>
    Public Function GetTotalQty(ByRef AQty As Double, AModifiedRef As List(Of clsQtyReference)) As Boolean
        Dim LGetTotalQty As Boolean = True

        Try
            ' Z, A and P lines changed before an exception stay saved and listed in AModifiedRef.
            ' AQty is only assigned when the calculation succeeds.
            LGetTotalQty = DoQtyCalculate(AQty, AModifiedRef)

        Catch ex As Exception
            LGetTotalQty = False
        End Try

        Return LGetTotalQty
    End Function

    ''' <summary>
    ''' update alle tabMassenRecords which depend on the current ref with a changed master address
    ''' </summary>
    ''' <param name="AIds"></param>
    ''' <returns></returns>
    Public Function RefreshAllEstimationItemsWithReferencedAdr(AIds As List(Of Integer)) As Boolean
        Dim LResult As Boolean = True
        Try
            LResult = DoRefreshForReferencedAdr(AIds)

        Catch ex As Exception
            LResult = False
        End Try

        Return LResult
    End Function
    Public Function TabMassenRecords(Optional AParam As Object = Nothing) As List(Of SingleDBObj)

        ' The filtered list is cached. AParam is used only when the cache is empty, so callers
        ' with a new item must first set _FilteredTabMassenRecords to Nothing.
        If (IsNothing(_FilteredTabMassenRecords)) Then
            If Not IsNothing(_GetFilteredTabMassenRecordsDelegate) Then
                Dim LItem As Object = AParam
                If IsNothing(LItem) Then
                    LItem = _RefID
                End If
                _FilteredTabMassenRecords = _GetFilteredTabMassenRecordsDelegate.Invoke(LItem)
            End If
        End If

        If (IsNothing(_FilteredTabMassenRecords)) Then
            Throw New NoNullAllowedException
        End If
        Return _FilteredTabMassenRecords
    End Function

    ''' <summary>
    ''' der zur refid gehörige datensatz aus TabMassenHead
    ''' </summary>
    Public ReadOnly Property TabMasHeadRecord() As Base.cBaseTabMasHead
        Get

            If (IsNothing(_TabMasHeadRecord)) Then
                Dim LQuery = (From cBaseTabHeadMassen In _UnfilteredTabMasHeadRecords
                    Where DirectCast(cBaseTabHeadMassen, Base.cBaseTabMasHead).IdVon = _RefID Select cBaseTabHeadMassen)

                ' Zero or several matching headers leave the cache empty, and the property then
                ' throws.
                If (LQuery.Count = 1) Then
                    _TabMasHeadRecord = LQuery(0)
                End If

            End If

            If (IsNothing(_TabMasHeadRecord)) Then
                Throw New NoNullAllowedException
            End If
            Return _TabMasHeadRecord
        End Get
    End Property
    Public Property Constants() As clsConstants
        Get
            Return _Constants
        End Get
        Set(ByVal Value As clsConstants)
            _Constants = Value
        End Set
    End Property
    ''' <summary>
    ''' default instance for a evaluationEngine
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Don't forget to assign an OnGetExternalObject Delegate to this instance.
    ''' For a cloned instance (in case if you need to evaluate other formulas at the same time) ensure that
    ''' the delegate is kept also, if necessary.</remarks>
    Protected ReadOnly Property EvalEngine() As clsEvaluationEngine
        Get
            If (IsNothing(_CalcEngine)) Then
                _CalcEngine = New clsEvaluationEngine
                ' Without this delegate the engine cannot resolve § or @ addresses.
                _CalcEngine.OnGetExternalObject = AddressOf DoOnGetExternalObject
            End If
            Return _CalcEngine
        End Get
    End Property

    Public Function GetFilteredTabMassenRecords1(ByVal AItem As Object) As List(Of SingleDBObj)
        Dim result = From cBaseTabMassen As SingleDBObj In _UnfilteredTabMassenRecords
                     Let LItem = DirectCast(cBaseTabMassen, Base.cBaseTabMassen)
                     Where (LItem.IdVon = AItem)
                     Select cBaseTabMassen
        Return result.ToList
    End Function
    ''' <summary>
    ''' get alle tabMassen items, 
    ''' die rechenText zum übergebenen tabMassenDatensatz enthalten,
    ''' order by Id
    ''' </summary>
    ''' <param name="AItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFilteredTabMassenRecords2(ByVal AItem As Object) As List(Of SingleDBObj)

        ' This picks records whose formula refers to #A plus the item's address, leaving out the
        ' item itself. The result is ordered by IdMas.
        Dim LResult = From cBaseTabMassen As SingleDBObj In _UnfilteredTabMassenRecords
                     Let LItem = DirectCast(cBaseTabMassen, Base.cBaseTabMassen)
                     Where LItem.RechenText.Contains("#A" & Trim(AItem.MasAdr)) _
                     And LItem.MasAdr <> AItem.MasAdr
                     Select cBaseTabMassen

        Dim LOrderedResult = From SingleDBObj As SingleDBObj In LResult
                     Let LItem = DirectCast(SingleDBObj, Base.cBaseTabMassen)
                     Order By LItem.IdMas
                     Select SingleDBObj

        Dim LRetList = LOrderedResult.ToList

        Return LRetList
    End Function

    Private Function DoQtyCalculate(ByRef AQty As Double, AModifiedRef As List(Of clsQtyReference)) As Boolean
        Dim LResult As Boolean = False

        '*** get faktor and rundung from tabMassenHead
        Dim LFactor As Double = 1
        ' -99 means no rounding if the header supplies nothing usable.
        Dim LRounding As Integer = -99

        '*** sum all relevant parts
        ' LVar... Summen je Kategorie
        Dim LVarSumForZ As Double = 0
        Dim LVarSumForA As Double = 0
        Dim LVarSumForP As Double = 0

        Dim LQty As Double = 0

        ' TabMasHeadRecord throws unless exactly one header matches _RefID. The exception ends in
        ' GetTotalQty's catch rather than in this False branch.
        If (Not GetFactorsFromHeader(LFactor, LRounding)) Then
            Return LResult
        End If

        ' Records are summed in list order, so each Z, A or P line only sees the items before it.
        ' Example: 2, 3, Z, 4, P gives Z = 5, P = 9 and a total of 9 times the factor.
        For Each LItem As Base.cBaseTabMassen In TabMassenRecords()

            Select Case LItem.KZ
                Case "Z"
                    ' Both sides are rounded to 5 decimals as Decimal, so float noise does not
                    ' cause a save. A Double too large for Decimal throws here, and GetTotalQty
                    ' then returns False.
                    If (Math.Round(CDec(LItem.ZlSum), 5, MidpointRounding.AwayFromZero) <> Math.Round(CDec(LVarSumForZ), 5, MidpointRounding.AwayFromZero)) Then
                        '*** correct 'Z'-element
                        LItem.ZlSum = LVarSumForZ
                        AModifiedRef.Add(New clsQtyReference() With {.ID = LItem.IdMas, .MasAdr = LItem.MasAdr, .Value = LItem.ZlSum})

                        LItem.Speichern()
                    End If
                    ' Z starts a new block. The next Z only sums the plain items that follow it.
                    LVarSumForZ = 0
                    Continue For

                Case "A"
                    If (Math.Round(CDec(LItem.ZlSum), 5, MidpointRounding.AwayFromZero) <> Math.Round(CDec(LVarSumForA), 5, MidpointRounding.AwayFromZero)) Then
                        '*** correct 'A'-element value with the calculated summary
                        LItem.ZlSum = LVarSumForA
                        AModifiedRef.Add(New clsQtyReference() With {.ID = LItem.IdMas, .MasAdr = LItem.MasAdr, .Value = LItem.ZlSum})
                        LItem.Speichern()

                    End If
                    LVarSumForA = 0

                    Continue For

                ' P is never reset, so every P line gets the running sum of all plain items before
                ' it.
                Case "P"
                    If (Math.Round(CDec(LItem.ZlSum), 5, MidpointRounding.AwayFromZero) <> Math.Round(CDec(LVarSumForP), 5, MidpointRounding.AwayFromZero)) Then
                        '*** correct 'P'-element value with the calculated summary
                        LItem.ZlSum = LVarSumForP
                        AModifiedRef.Add(New clsQtyReference() With {.ID = LItem.IdMas, .MasAdr = LItem.MasAdr, .Value = LItem.ZlSum})
                        LItem.Speichern()
                    End If

                ' H amounts feed only the A sum. They are never part of Z, P or the returned
                ' total.
                Case "H"
                    'beachte: solche Headerblöcke sind nicht im Reference eingetragen
                    LVarSumForA += LItem.ZlSum

                ' Every KZ other than Z, A, P or H counts as a plain item. It adds to both the Z
                ' block sum and the running P sum.
                Case Else
                    '*** sum
                    LVarSumForZ += LItem.ZlSum

                    LVarSumForP += LItem.ZlSum

            End Select

        Next

        '*** calculate with total faktor
        LQty = LVarSumForP
        ' A factor of 0 is treated as no factor. Example: a sum of 9 with factor 0 stays 9, and
        ' with factor 1.5 becomes 13.5.
        If (LFactor <> 0) Then
            LQty = LQty * LFactor
        End If

        '*** and rounding
        If (LRounding >= 0) Then
            ' Rounding runs only when the header gives 0 or more decimals. Example: 2.25 with 1
            ' decimal becomes 2.3 (away from zero). Above 28 decimals Math.Round throws.
            LQty = CDbl(Math.Round(CDec(LQty), LRounding, MidpointRounding.AwayFromZero))
        End If

        '*** return value: total calculated qty
        AQty = LQty

        LResult = True

        Return LResult
    End Function
    Private Function GetFactorsFromHeader(ByRef AFactor As Double, ByRef ARounding As Integer) As Boolean
        Dim LResult As Boolean = False

        If Not IsNothing(TabMasHeadRecord) Then
            '*** get the total factor for this part
            AFactor = TabMasHeadRecord.Faktor

            '*** Rounding from header record
            ARounding = TabMasHeadRecord.Rundung

            LResult = True
        End If
        Return LResult
    End Function

    ''' <summary>
    ''' update ALL estimationItems which use one of the changed adresses
    ''' </summary>
    ''' <param name="AIds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DoRefreshForReferencedAdr(AIds As List(Of Integer)) As Boolean
        ' With the constructor that takes a RefID, no references exist, and this returns False
        ' without doing anything.
        Dim LResult = Not IsNothing(_QtyReferences)

        If (LResult) Then

#Region "prepare list of items to be updated. To avoid double actions items are unique by MasAdr"

            Dim LUniqueColl As New Microsoft.VisualBasic.Collection

            '** first level
            For Each ACRef In _QtyReferences
                ' Collection.Add throws on a duplicate key, so the first reference for each MasAdr
                ' is kept. Collection keys compare without regard to case.
                If (Not LUniqueColl.Contains(ACRef.MasAdr)) Then
                    LUniqueColl.Add(Item:=ACRef, Key:=ACRef.MasAdr)
                End If
            Next

            '** further level
            ' level: refAdr
            Dim LQtys(6) As List(Of clsQtyReference)

            ' first level: list of all items, which have to be updated
            LQtys(1) = New List(Of clsQtyReference)
            For Each LItem In LUniqueColl
                LQtys(1).Add(DirectCast(LItem, clsQtyReference))
            Next


#End Region

            ' This is the caller's own list. IdVon values of changed records are added to it
            ' without duplicates. When it is Nothing, nothing is collected.
            _RefIds = AIds

            ' Index 0 is unused. At most five levels are followed, and changes found on level 5 go
            ' into level 6, which is not processed.
            For i As Integer = 1 To 5
                LQtys(i + 1) = New List(Of clsQtyReference)
                ' While this level is processed, formula addresses resolve to this level's new
                ' values before the stored records.
                _CurrentReferences = LQtys(i)

                For Each LItem As clsQtyReference In LQtys(i)
                    ' An empty address would match every formula that contains #A.
                    If (LItem.MasAdr <> "") Then
                        ' get further refs with other adr
                        Dim nextLevelRefs As New List(Of clsQtyReference)
                        ActualQtyWithForeignAdr(LItem, nextLevelRefs)
                        '*** add to current level
                        For Each newRef In nextLevelRefs
                            LQtys(i + 1).Add(newRef)
                        Next

                    End If
                Next

                ' A level with no changed records ends the propagation early.
                If LQtys(i + 1).Count = 0 Then
                    Exit For
                End If
            Next
        End If

        Return LResult
    End Function
    Private Sub ActualQtyWithForeignAdr(AItem As clsQtyReference, LRefs As List(Of clsQtyReference))
        Dim LRechenText As String
        Dim LQty As Double

        ' This clears the cache so TabMassenRecords filters again for this item instead of
        ' returning the previous item's dependents.
        _FilteredTabMassenRecords = Nothing

        For Each LBaseTabMassen As Base.cBaseTabMassen In TabMassenRecords(AItem)

            ' This first turns every #A into §A, then puts this item's new value in as text.
            ' Example: "#A12*2" with MasAdr 12 and value 3.5 becomes "3.5*2". Other §A addresses
            ' are resolved through DoOnGetExternalObject.
            LRechenText = System.Text.RegularExpressions.Regex.Replace(LBaseTabMassen.RechenText.Replace("#A", "§A"), System.Text.RegularExpressions.Regex.Escape("§A" & AItem.MasAdr) & "(?!\w)", AItem.Value.ToString.Replace("$", "$$"))

            LQty = EvalEngine.Parse(LRechenText).Evaluate

            ' This saves and reports only changes visible at 5 decimals. Each change feeds the
            ' next level.
            If (Math.Round(LQty, 5, MidpointRounding.AwayFromZero) <> Math.Round(LBaseTabMassen.ZlSum, 5, MidpointRounding.AwayFromZero)) Then
                '*** recalculated value has changed 

                '*** store the new value
                LBaseTabMassen.ZlSum = LQty
                LBaseTabMassen.Speichern()

                LRefs.Add(New clsQtyReference() With {.ID = LBaseTabMassen.IdMas, .MasAdr = LBaseTabMassen.MasAdr, .Value = LBaseTabMassen.ZlSum})

                ' save id of the parent item
                Dim ALine As Integer = LBaseTabMassen.IdVon
                If (Not IsNothing(_RefIds)) AndAlso (Not _RefIds.Exists(Function(x) x = ALine)) Then
                    _RefIds.Add(LBaseTabMassen.IdVon)
                End If

            End If

        Next

    End Sub
    ''' <summary>
    ''' die evalengine fragt werte für adressen ab:
    ''' '§' aus den tabMassen-Datensätzen, '@' aus den Konstanten
    ''' </summary>
    ''' <param name="identifier"></param>
    ''' <returns></returns>
    Private Function DoOnGetExternalObject(ByVal identifier As String) As Object

        ' The first character picks the source, and Mid drops it, so "§A12" is looked up as "A12".
        ' An empty identifier throws here.
        Select Case Trim(identifier(0))
            Case "§"
                Return GetValueForAddress(Mid(identifier, 2), True)
            Case "@"
                Return GetValueForConst(Mid(identifier, 2))
            Case Else
                Return Nothing
        End Select

    End Function

    Private Function GetValueForAddress(ARefAdr As String, ADoCalculate As Boolean) As Object
        ' 1. Find RefAdr in current references
        ' 2. Find in relevant TabMassen Items

        Dim LResult As Object

        LResult = GetValueFromCurrentReferences(ARefAdr)

        If (IsNothing(LResult)) Then
            LResult = GetValueFromTabMassen(ARefAdr, ADoCalculate)
        End If

        Return LResult

    End Function
    Private Function GetValueFromCurrentReferences(ARefAdr As String) As Object
        Dim LResult As Object = Nothing

        Dim LAll = From clsQtyReference As clsQtyReference In _CurrentReferences
               Where "A" & clsQtyReference.MasAdr = ARefAdr

        ' Only a single match counts. None or several return Nothing, and the stored records are
        ' used instead.
        If (LAll.Count = 1) Then
            LResult = LAll(0).Value
        End If

        Return LResult

    End Function
    Private Function GetValueFromTabMassen(ARefAdr As String, ADoCalculate As Boolean) As Object

        Dim LResult As Object = Nothing

        Dim LAll = From cBaseTabMassen In _UnfilteredTabMassenRecords
                   Let LItem = DirectCast(cBaseTabMassen, Base.cBaseTabMassen)
               Where "A" & Trim(LItem.MasAdr) = Trim(ARefAdr)
               Select cBaseTabMassen

        ' An address must belong to exactly one record. Otherwise Nothing is returned to the
        ' engine.
        If (LAll.Count = 1) Then
            Dim LTabMassenRec = TryCast(LAll(0), Base.cBaseTabMassen)
            ' When calculating, the record's own formula is evaluated again, and nested addresses
            ' resolve through this callback. A clone is used because this runs during an
            ' evaluation of the shared engine.
            If (Not ADoCalculate) Then
                LResult = LTabMassenRec.ZlSum
            Else

                '*** treat #A
                Dim LText As String = LTabMassenRec.RechenText.Replace("#A", "§A")

                '*** calulate text
                LResult = EvalEngine.Clone.Parse(LText).Evaluate

                ' A recalculated referenced record is saved here, with its parent id collected,
                ' even though it is not on any level list.
                If (Math.Round(LResult, 5, MidpointRounding.AwayFromZero) <> Math.Round(LTabMassenRec.ZlSum, 5, MidpointRounding.AwayFromZero)) Then
                    LTabMassenRec.ZlSum = LResult
                    LTabMassenRec.Speichern()

                    ' save id of the parent item
                    Dim ALine As Integer = LTabMassenRec.IdVon
                    If (Not IsNothing(_RefIds)) AndAlso (Not _RefIds.Exists(Function(x) x = ALine)) Then
                        _RefIds.Add(LTabMassenRec.IdVon)
                    End If
                End If

            End If
        End If

        Return LResult

    End Function
    Private Function GetValueForConst(AConstName As String) As Object
        Dim LResult As Object = Nothing
        ' With no constants set, every @ name evaluates to Nothing.
        If (Not IsNothing(Constants)) Then
            LResult = Constants.GetValueForName(AConstName)
        End If

        Return LResult
    End Function

End Class
