' Declares the COM dual interface for a property that carries an integer value id.
Imports System.Runtime.InteropServices

<Guid("635A76C8-68DB-4F98-8BF8-CC5FD2F15201")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBODomainProperty
    Inherits IBPSBOProperty
    Property ValueId As Integer
End Interface
