' Declares the COM dual interface that pairs a Name string with a TBPSBOTaxonomyType value, plus
' ToString.
Imports System.Runtime.InteropServices

<Guid("749CECA2-39C3-4AF9-A25A-10BF414F9CD6")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOTaxonomyTypeHelper
    Property Name As String
    Property [Enum] As TBPSBOTaxonomyType
    Function ToString() As String
End Interface
