' Declares the COM dual interface for a group as clients see it: descriptive strings, and a detail
' description held as a list of text parts with clear, add and count members and two string
' renderings. It also has four Boolean status flags, a taxonomy list with an indexed accessor and
' a read-only price. It extends IBPSBOGroupDescription, so the group also carries that interface's
' property list. Explicit dispatch ids keep the member ids fixed for late-bound callers.
Imports System.Runtime.InteropServices

<Guid("D84451FF-5B8E-49F6-B991-BC6B7E8711B2")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOGroup
    Inherits IBPSBOGroupDescription
    <DispId(1610743814)>
    Property Unit As String
    <DispId(1610743816)>
    Property Identifier As String
    <DispId(1610743818)>
    Property BriefDescription As String
    <DispId(1610743820)>
    Property DetailDescription As IBPSBOTextPartBase()
    <DispId(1610743822)>
    Sub ClearDetailDescriptions()
    <DispId(1610743823)>
    Function AddDetailDescriptionItem(ByVal AItem As IBPSBOTextPartBase) As Integer
    <DispId(1610743825)>
    ReadOnly Property DetailDescriptionsCount As Integer
    <DispId(1610743826)>
    Function DetailDescriptionToString() As String
    <DispId(1610743827)>
    Function DetailDescriptionToRtfString() As String
    <DispId(1610743828)>
    Property IsValid As Boolean
    <DispId(1610743830)>
    Property IsComplete As Boolean
    <DispId(1610743832)>
    Property IsLicensed As Boolean
    <DispId(1610743834)>
    Property IsRemark As Boolean
    <DispId(1610743836)>
    Property Taxonomies As IBPSBOTaxonomy()
    <DispId(1610743838)>
    Sub ClearTaxonomies()
    <DispId(1610743839)>
    Function AddTaxonomyItem(ByVal AItem As IBPSBOTaxonomy) As Integer
    ReadOnly Property TaxonomyItem(ByVal Index As Integer) As IBPSBOTaxonomy
    <DispId(1610743841)>
    ReadOnly Property TaxonomiesCount As Integer
    <DispId(1610743842)>
    ReadOnly Property Price As IBPSBOPrice
End Interface
