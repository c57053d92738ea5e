' Declares a text item holding a plain string, extending IBPSBOTextPartItem for COM.
Imports System.Runtime.InteropServices

<Guid("B1571004-8883-4511-A463-83B30DDA404C")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOSpan
    Inherits IBPSBOTextPartItem
    Property Text As String
End Interface
