Imports System.Runtime.InteropServices

''' <summary>
''' A text part that refers to a property of its group by id and index.
''' </summary>
<Guid("ce833097-c3c1-4f85-b3b6-6ddb989502b6")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOTextPart
    Inherits IBPSBOTextPartBase
    Property PropertyId As Integer
    Property PropertyIndex As Integer
End Interface

''' <summary>
''' A piece of a text part: a span of text (IBPSBOSpan) or a line break.
''' </summary>
<Guid("53e60a3e-9564-4d9d-ae7a-a4e92f33df19")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOTextPartItem
    Function ToString() As String
End Interface

<Guid("31c80100-9f4a-4ed9-b278-5d8b4431c9f3")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPricePartEquipment
    Property Value As Double
End Interface

<Guid("bdb06e67-59ec-4e88-9e73-476b39299f62")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPricePartMaterial
    Property Value As Double
End Interface

<Guid("93898aee-7c66-402e-a81f-aedd50d5fb7b")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPricePartOther
    Property Value As Double
End Interface

<Guid("41f4c117-2060-4d41-8a80-3b187781712f")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPricePartWage
    Property Value As Double
End Interface
