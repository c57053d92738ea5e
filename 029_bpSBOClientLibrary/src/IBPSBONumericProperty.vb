' Declares the COM dual interface for a property holding one Double value.
Imports System.Runtime.InteropServices

<Guid("3B048F29-A654-4D80-8DBC-1D76D6D06EC7")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBONumericProperty
    Inherits IBPSBOProperty
    Property NumericValue As Double
End Interface
