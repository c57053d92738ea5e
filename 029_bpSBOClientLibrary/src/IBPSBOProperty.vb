' Declares the base COM dual interface for properties, with ToString as its only member.
Imports System.Runtime.InteropServices

<InterfaceType(ComInterfaceType.InterfaceIsDual)>
<Guid("a70f7fef-4635-4fe0-8e6c-061a2269b9e4")>
Public Interface IBPSBOProperty
    Function ToString() As String
End Interface
