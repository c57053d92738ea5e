' Declares the COM dual interface for a price part, with ToString as its only member.
Imports System.Runtime.InteropServices

<Guid("089A6FBB-203B-46B4-8DE8-03F5F337FC67")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPricePart
    Function ToString() As String
End Interface
