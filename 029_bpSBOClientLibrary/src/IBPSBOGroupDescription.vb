' Declares the COM dual interface for a property list: clear, add, access by position, a count,
' and lookup by integer id through GetPropertyItem.
Imports System.Runtime.InteropServices

<InterfaceType(ComInterfaceType.InterfaceIsDual)>
<Guid("9db7973f-4fa2-49de-89a2-89f27fa6dfd7")>
Public Interface IBPSBOGroupDescription
    Sub ClearProperties()
    Function AddPropertyItem(ByVal AItem As IBPSBOProperty) As Integer
    Function PropertyItem(ByVal Index As Integer) As IBPSBOProperty
    Function PropertyCount() As Integer
    Function GetPropertyItem(ByVal AID As Integer) As IBPSBOProperty
End Interface
