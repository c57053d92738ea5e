' Declares the COM dual interface for a taxonomy entry: a string value, a read-only taxonomy type
' and ToString.
Imports System.Runtime.InteropServices

<Guid("039702A5-B540-427C-BEDC-D48F2C80D2BF")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOTaxonomy
    Property Value As String
    ReadOnly Property Type As TBPSBOTaxonomyType
    Function ToString() As String
End Interface
