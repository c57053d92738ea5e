' Wraps BIM service data in COM-exposed classes that present only their IBP interfaces to COM
' clients. Each constructor copies the scalar values from the service object and turns nested
' arrays into wrapper instances, recursing for child element descriptions. The array properties
' create their lists lazily and hand out fresh copies.
Imports bp_DBDBimClientLibraryV2
Imports System.Runtime.InteropServices
Imports bp_DBDBimClientLibraryV2.BIMServiceDienst


Namespace Global.bp_BELNOROBimClientLibraryV2


    ''' <summary>
    ''' ClassInterfaceType.None gives the class no COM class interface, so COM clients reach it only
    ''' through IBPBIMElementDescription.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.None)>
    <ComDefaultInterface(GetType(IBPBIMElementDescription))>
Public Class TBPBIMElementDescription
    Implements IBPBIMElementDescription

    ''' <summary>
    ''' Filled only by the constructor. The getters return copies, so callers cannot add to the
    ''' list.
    ''' </summary>
    Private _ElementDescriptions As List(Of IBPBIMElementDescription)
    Private _FeatureValues As List(Of IBPBIMFeatureValueDescription)

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' AData must not be Nothing, because reading its Caption would throw. Children are wrapped
    ''' recursively: a description with two children, each holding one child, builds four wrapper
    ''' objects below this one.
    ''' </summary>
    Public Sub New(ByVal AData As BIMElementDescription)
        Me.New
        Caption = AData.Caption
        ShortText = AData.ShortText

        'ElementDescriptions
        If Not IsNothing(Me.ElementDescriptions) AndAlso Not IsNothing(AData.ElementDescriptions) Then
            ' Reaching this loop means the ElementDescriptions getter in the condition above has
            ' already created _ElementDescriptions, so Add cannot hit Nothing. A Nothing
            ' AData.ElementDescriptions skips the loop and leaves the list empty.
            For Each LItem As BIMElementDescription In AData.ElementDescriptions
                Me._ElementDescriptions.Add(New TBPBIMElementDescription(LItem))
            Next
        End If

        'FeatureValues
        If Not IsNothing(Me.FeatureValues) AndAlso Not IsNothing(AData.FeatureValues) Then
            For Each LItem As BIMFeatureValueDescription In AData.FeatureValues
                ' Each service feature value becomes a TBPBIMFeatureValueDescription, kept in
                ' source order.
                Me._FeatureValues.Add(New TBPBIMFeatureValueDescription(LItem))
            Next
        End If

    End Sub

    Private _Caption As String
    Public Property Caption As String  Implements IBPBIMElementDescription.Caption
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
        End Set
    End Property

    Public ReadOnly Property ElementDescriptions As IBPBIMElementDescription() Implements IBPBIMElementDescription.ElementDescriptions
        Get
            If IsNothing(_ElementDescriptions) Then _ElementDescriptions = New List(Of IBPBIMElementDescription)
            ' ToArray copies the list, so changes to the returned array do not reach it. An
            ' unfilled list yields an empty array, never Nothing.
            Return _ElementDescriptions.ToArray
        End Get
    End Property

    Public ReadOnly Property FeatureValues As IBPBIMFeatureValueDescription() Implements IBPBIMElementDescription.FeatureValues
        Get
            If IsNothing(_FeatureValues) Then _FeatureValues = New List(Of IBPBIMFeatureValueDescription)
            Return _FeatureValues.ToArray
        End Get
    End Property

    Private _ShortText As String
    Public Property ShortText As String Implements IBPBIMElementDescription.ShortText
        Get
            Return _ShortText
        End Get
        Set(value As String)
            _ShortText = value
        End Set
    End Property


End Class

<ClassInterface(ClassInterfaceType.None)>
<ComDefaultInterface(GetType(IBPBIMElementDetailPricing))>
Public Class TBPBIMElementDetailPricing
    Implements IBPBIMElementDetailPricing

    Private _WorkItems As List(Of IBPBIMElementWorkItemPricing)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal AData As BIMElementDetailPricing)
        Me.New()
        QuantityUnit = AData.QuantityUnit

        'Items
        If Not IsNothing(Me.WorkItems) AndAlso Not IsNothing(AData.WorkItems) Then
            ' As above, the WorkItems getter in the condition creates _WorkItems before this loop
            ' adds to it. AData must not be Nothing, because QuantityUnit is read first.
            For Each LItem As BIMElementWorkItemPricing In AData.WorkItems
                Me._WorkItems.Add(New TBPBIMElementWorkItemPricing(LItem))
            Next
        End If
    End Sub

    Private _QuantityUnit As String
    Public Property QuantityUnit As String Implements IBPBIMElementDetailPricing.QuantityUnit
        Get
            Return _QuantityUnit
        End Get
        Set(value As String)
            _QuantityUnit = value
        End Set
    End Property

    Public ReadOnly Property WorkItems As IBPBIMElementWorkItemPricing() Implements IBPBIMElementDetailPricing.WorkItems
        Get
            If IsNothing(_WorkItems) Then _WorkItems = New List(Of IBPBIMElementWorkItemPricing)
            Return _WorkItems.ToArray()
        End Get
    End Property

    Public ReadOnly Property WorkItemsCount As Integer Implements IBPBIMElementDetailPricing.WorkItemsCount
        Get
            ' Builds a full array copy only to count it. It returns 0 when there are no work
            ' items.
            Return Me.WorkItems.Count()
        End Get
    End Property

    ''' <summary>
    ''' Implements no interface member, so with ClassInterfaceType.None it is visible to .NET
    ''' callers but not through the COM interface.
    ''' </summary>
    Public ReadOnly Property WorkItem(Index As Integer) As IBPBIMElementWorkItemPricing
        Get
            ' Out-of-range indexes return Nothing instead of throwing. With 3 items, index 2 gives
            ' the third item, and index 3 or -1 gives Nothing. Each lookup copies the list twice.
            If Index > -1 AndAlso Index < Me.WorkItems.Count() Then
                Return Me.WorkItems(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class




End Namespace
