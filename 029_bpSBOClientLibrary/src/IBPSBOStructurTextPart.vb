' Declares the COM dual interface for a structure text part: a list of text items with clear, add
' and count members, extending IBPSBOTextPartBase.
Imports System.Runtime.InteropServices

<Guid("6099158D-F546-46B0-8C2B-136FDDA2C758")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOStructurTextPart
    Inherits IBPSBOTextPartBase
    Property Text As IBPSBOTextPartItem()
    Sub ClearTexts()
    Function AddTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property TextsCount As Integer
End Interface
