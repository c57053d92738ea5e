Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' A group (position) of the STLB-Bau catalogue as GetData and BatchCompute deliver it: its
''' properties (from TBPSBOGroupDescription), unit, short and long text, flags, taxonomies and
''' price.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ComDefaultInterface(GetType(IBPSBOGroup))>
<Guid("882910bd-e100-4a37-a2d0-c7efbc63d983")>
Public Class TBPSBOGroup
    Inherits TBPSBOGroupDescription
    Implements IBPSBOGroup

    ''' <summary>
    ''' May contain Nothing entries, because the constructor adds whatever ToBPSBOTextPartBase
    ''' returns. DetailDescriptionToString and DetailDescriptionToRtfString skip such entries.
    ''' </summary>
    Private ReadOnly _DetailDescriptions As New List(Of TBPSBOTextPartBase)
    Private ReadOnly _Taxonomies As New List(Of TBPSBOTaxonomy)
    ''' <summary>
    ''' Starts as an empty TBPSBOPrice and is replaced only when the service sends a price, so Price
    ''' returns an object rather than Nothing for a group without one.
    ''' </summary>
    Private _Price As New TBPSBOPrice

    ''' <summary>
    ''' The text parts get the group's property list, so each finds the property it refers to.
    ''' </summary>
    Friend Sub New(ByVal AData As SBOServiceDienst.SBOGroup)
        ' The base constructor runs first, so whatever PropertyList it prepares is in place before
        ' the text parts below are handed it.
        MyBase.New(AData)
        Identifier = AData.Identifier
        Unit = AData.Unit
        BriefDescription = AData.BriefDescription
        IsValid = AData.IsValid
        IsComplete = AData.IsComplete
        IsLicensed = AData.IsLicensed
        IsRemark = AData.IsRemark
        ' A missing array from the service counts as empty, and the parts keep the service's
        ' order.
        For Each LPart In If(AData.DetailDescription, {})
            Dim LItem As TBPSBOTextPartBase = TBPSBOTextPartBase.ToBPSBOTextPartBase(LPart)
            ' Nothing results are still added, so positions in the list match the service's array.
            If LItem IsNot Nothing Then LItem.Properties = PropertyList
            _DetailDescriptions.Add(LItem)
        Next
        For Each LTaxonomy In If(AData.Taxonomies, {})
            _Taxonomies.Add(New TBPSBOTaxonomy(LTaxonomy))
        Next
        If AData.Price IsNot Nothing Then _Price = New TBPSBOPrice(AData.Price)
    End Sub

    Public Property Unit As String Implements IBPSBOGroup.Unit
    Public Property Identifier As String Implements IBPSBOGroup.Identifier
    Public Property BriefDescription As String Implements IBPSBOGroup.BriefDescription
    Public Property IsValid As Boolean Implements IBPSBOGroup.IsValid
    Public Property IsComplete As Boolean Implements IBPSBOGroup.IsComplete
    Public Property IsLicensed As Boolean Implements IBPSBOGroup.IsLicensed
    Public Property IsRemark As Boolean Implements IBPSBOGroup.IsRemark

    ''' <summary>
    ''' The getter returns a new array, so changing its elements' slots does not change the group.
    ''' The setter clears first and then casts each item, so a Nothing array or an item of another
    ''' implementing class throws after the list is already cleared.
    ''' </summary>
    Public Property DetailDescription As IBPSBOTextPartBase() Implements IBPSBOGroup.DetailDescription
        Get
            Return _DetailDescriptions.ToArray()
        End Get
        Set(value As IBPSBOTextPartBase())
            _DetailDescriptions.Clear()
            _DetailDescriptions.AddRange(value.Cast(Of TBPSBOTextPartBase))
        End Set
    End Property

    Public Sub ClearDetailDescriptions() Implements IBPSBOGroup.ClearDetailDescriptions
        _DetailDescriptions.Clear()
    End Sub

    ''' <summary>
    ''' Returns the new count, which is the added item's index plus one. Adding to an empty list
    ''' returns 1. An item of another class fails the CType with InvalidCastException.
    ''' </summary>
    Public Function AddDetailDescriptionItem(ByVal AItem As IBPSBOTextPartBase) As Integer Implements IBPSBOGroup.AddDetailDescriptionItem
        _DetailDescriptions.Add(CType(AItem, TBPSBOTextPartBase))
        Return _DetailDescriptions.Count
    End Function

    Public ReadOnly Property DetailDescriptionsCount As Integer Implements IBPSBOGroup.DetailDescriptionsCount
        Get
            Return _DetailDescriptions.Count
        End Get
    End Property

    ''' <summary>
    ''' The long text: the text parts in order, each as its text.
    ''' </summary>
    Public Function DetailDescriptionToString() As String Implements IBPSBOGroup.DetailDescriptionToString
        Dim LText As New StringBuilder
        For Each LPart In _DetailDescriptions
            If LPart IsNot Nothing Then LText.Append(LPart.ToString())
        Next
        Return LText.ToString()
    End Function

    ''' <summary>
    ''' The long text as an RTF document built from each part's ToRtf.
    ''' </summary>
    Public Function DetailDescriptionToRtfString() As String Implements IBPSBOGroup.DetailDescriptionToRtfString
        ' The RichTextBox is created and disposed on each call and serves only to produce the Rtf
        ' string.
        Using LRtf As New RichTextBox
            For Each LPart In _DetailDescriptions
                If LPart IsNot Nothing Then LRtf.AppendText(LPart.ToRtf())
            Next
            Return LRtf.Rtf
        End Using
    End Function

    ''' <summary>
    ''' Same copy-on-get and clear-then-cast-on-set behaviour as DetailDescription.
    ''' </summary>
    Public Property Taxonomies As IBPSBOTaxonomy() Implements IBPSBOGroup.Taxonomies
        Get
            Return _Taxonomies.ToArray()
        End Get
        Set(value As IBPSBOTaxonomy())
            _Taxonomies.Clear()
            _Taxonomies.AddRange(value.Cast(Of TBPSBOTaxonomy))
        End Set
    End Property

    Public Sub ClearTaxonomies() Implements IBPSBOGroup.ClearTaxonomies
        _Taxonomies.Clear()
    End Sub

    Public Function AddTaxonomyItem(ByVal AItem As IBPSBOTaxonomy) As Integer Implements IBPSBOGroup.AddTaxonomyItem
        _Taxonomies.Add(CType(AItem, TBPSBOTaxonomy))
        Return _Taxonomies.Count
    End Function

    ''' <summary>
    ''' Index is zero-based, and a value outside 0 to TaxonomiesCount - 1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property TaxonomyItem(ByVal Index As Integer) As IBPSBOTaxonomy Implements IBPSBOGroup.TaxonomyItem
        Get
            Return _Taxonomies(Index)
        End Get
    End Property

    Public ReadOnly Property TaxonomiesCount As Integer Implements IBPSBOGroup.TaxonomiesCount
        Get
            Return _Taxonomies.Count
        End Get
    End Property

    ''' <summary>
    ''' There is no setter, so the price can be set only through the constructor.
    ''' </summary>
    Public ReadOnly Property Price As IBPSBOPrice Implements IBPSBOGroup.Price
        Get
            Return _Price
        End Get
    End Property

End Class
