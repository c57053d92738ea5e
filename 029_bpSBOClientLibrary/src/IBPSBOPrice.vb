' Declares the COM dual interface for a price: region, region kind, a Double time value and a
' read-only unit price.
Imports System.Runtime.InteropServices

<Guid("999E6323-9C33-4481-8FC7-B2DC502AFEFF")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOPrice
    Property Region As String
    Property RegionKind As String
    Property TimeValue As Double
    ReadOnly Property UnitPrice As IBPSBOUnitPrice
End Interface
