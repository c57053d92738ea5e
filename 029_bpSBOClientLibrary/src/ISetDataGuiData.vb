' Declares a dispatch-only COM interface that holds a group description and an Edit flag under the
' fixed dispatch ids 2 and 3.
Imports System.Runtime.InteropServices

<ComVisible(True)>
<Guid("f890a1a2-7576-4cda-b022-d639a58046c4")>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface ISetDataGuiData
    <DispId(2)>
    Property GroupDescription As TBPSBOGroupDescription
    <DispId(3)>
    Property Edit As Boolean
End Interface
