Imports System.Runtime.InteropServices

''' <summary>
''' A part of a work item's price (wage, material, equipment or other): its name and amount.
''' </summary>
<Guid("678bc4ca-7fa8-48fd-8c91-c49dd76be217")>
Public Interface IBPBIMPricePart
    ReadOnly Property Name As String
    Property Value As Decimal
End Interface

<Guid("51546b15-0cfe-49a5-85ee-c10366617b89")>
Public Interface IBPBIMPricePartWage
    ReadOnly Property Name As String
    Property Value As Decimal
End Interface

<Guid("6380eff9-6eeb-47d5-afd9-366585bbeb75")>
Public Interface IBPBIMPricePartMaterial
    ReadOnly Property Name As String
    Property Value As Decimal
End Interface

<Guid("70c44d04-a688-469f-8780-fe9d5a1a8eb4")>
Public Interface IBPBIMPricePartEquipment
    ReadOnly Property Name As String
    Property Value As Decimal
End Interface

<Guid("f91667c1-4f7a-4bef-ba85-60b91d827936")>
Public Interface IBPBIMPricePartOther
    ReadOnly Property Name As String
    Property Value As Decimal
End Interface

''' <summary>
''' A property of an STLB group: its catalogue id and its index among equal ids.
''' </summary>
<Guid("2af6567e-cee6-4945-947d-e1a618009f9f")>
Public Interface IBPSTLBProperty
    Property Id As Integer
    Property Idx As Integer
End Interface

''' <summary>
''' A piece of an editable STLB text: a span of text (IBPSTLBSpan) or a line break (IBPSTLBBreak).
''' </summary>
<Guid("0cd8b411-1abb-471d-9ac4-a9356f9fe400")>
Public Interface IBPSTLBTextPartItem
End Interface

<Guid("2988f150-44f3-46e2-b6ff-145035f9d242")>
Public Interface IBPSTLBBreak
    Inherits IBPSTLBTextPartItem
End Interface

<Guid("39b6f6b7-f7ef-4236-a9dc-663c21a2f975")>
Public Interface IBPDINSPECFeatureValueIdentification
    Property FeatureId As Guid
End Interface
