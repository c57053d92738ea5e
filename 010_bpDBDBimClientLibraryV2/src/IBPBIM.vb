' COM-visible interfaces that describe BIM data: element descriptions, their feature values, and
' pricing detail down to single work items. Descriptions nest, because each one holds child
' descriptions of the same interface type. A work item links to an STLB group, taxonomy entries
' and price parts. Each Guid attribute fixes the COM identity of its interface, so a COM client
' that is already bound to one depends on it staying the same.
Imports System.Runtime.InteropServices
<Guid("21121960-6FF7-4381-B98F-D32AC31B15A9")>
Public Interface IBPBIMElementDescription
    Property Caption As String
    Property ShortText As String
    ''' <summary>
    ''' Returns the same interface type, so descriptions form a tree of any depth.
    ''' </summary>
    ReadOnly Property ElementDescriptions As IBPBIMElementDescription()
    ReadOnly Property FeatureValues As IBPBIMFeatureValueDescription()
End Interface

<Guid("DFBE30EF-7218-44F0-B53D-3EA7E581E9DD")>
Public Interface IBPBIMElementDetailPricing
    Property QuantityUnit As String
    ''' <summary>
    ''' WorkItemsCount is a separate member next to this array, so a COM client can get the size
    ''' without reading the array.
    ''' </summary>
    ReadOnly Property WorkItems As IBPBIMElementWorkItemPricing()
    ReadOnly Property WorkItemsCount As Integer
End Interface

<Guid("F8BE175A-ED31-4399-BA38-2AFA3625D6EA")>
Public Interface IBPBIMElementWorkItemPricing
    Property CaptionShort As String
    Property Quantity As Decimal
    Property QuantityUnit As String
    Property TimeValue As Decimal
    ReadOnly Property Price As Decimal
    ReadOnly Property Group As IBPSTLBGroup
    ReadOnly Property Taxonomies As IBPBIMTaxonomy()
    ReadOnly Property TaxonomiesCount As Integer
    ReadOnly Property PriceParts As IBPBIMPricePart()
    ReadOnly Property PricePartsCount As Integer
    ''' <summary>
    ''' Gives access to one price part by Index, as an alternative to the PriceParts array and
    ''' PricePartsCount.
    ''' </summary>
    ReadOnly Property PricePartItem(Index As Integer) As IBPBIMPricePart
End Interface

<Guid("77282163-CA57-495B-AFF3-E7BFC5ED30FC")>
Public Interface IBPBIMFeatureValueDescription
    Property FeatureCaption As String
    Property ValueCaption As String
End Interface

<Guid("7E1D5235-6A82-4291-8EB9-B5D9AE4B57B9")>
Public Interface IBPBIMTaxonomy
    ReadOnly Property Type As IBPBIMTaxonomyType
    Property Value As String
End Interface

<Guid("90DA374C-F74A-45F8-9192-9B0871D9B02B")>
Public Interface IBPBIMTaxonomyType
    Property Name As String
    Property [Enum] As TBPBIMTaxonomyTypeEnum
End Interface

''' <summary>
''' Clients see these members as Integer values, so the numbers carry the meaning; DIN276_2018 is
''' added as 8 and leaves the earlier values unchanged.
''' </summary>
Public Enum TBPBIMTaxonomyTypeEnum As Integer
    None = 0
    DIN276 = 1
    DIN277 = 2
    IFC = 3
    UniClass = 4
    OmniClass = 5
    BaseQuantities = 6
    WorkCategory = 7
    DIN276_2018 = 8
End Enum
