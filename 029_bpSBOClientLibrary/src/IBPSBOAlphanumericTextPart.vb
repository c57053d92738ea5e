' Declares the COM dual interface for an alphanumeric text part: a value id plus a list of text
' items with clear, add and count members.
Imports System.Runtime.InteropServices

<Guid("31DA803D-5D99-41E5-8AF2-01716EBEC3D1")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOAlphanumericTextPart
    Inherits IBPSBOTextPart
    Property ValueID As Integer
    Property Text As IBPSBOTextPartItem()
    Sub ClearTexts()
    Function AddTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property TextsCount As Integer
End Interface
