' Declares a dispatch-only COM interface with one DataAvailable member, which takes an Integer and
' is reached through dispatch id 1.
Imports System.Runtime.InteropServices

<ComVisible(True)>
<Guid("8C3216AF-EE1F-4396-B141-E914C1ADCD4D")>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface ISetDataGuiDataEvents
    <DispId(1)>
    Sub DataAvailable(ByVal AAvailable As Integer)
End Interface
