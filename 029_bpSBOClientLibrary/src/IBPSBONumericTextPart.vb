' Declares the COM dual interface for a numeric text part made of head items, one editable text
' item and tail items. Head and tail each have clear, add and count members, and only tail has an
' indexed item accessor.
Imports System.Runtime.InteropServices

<Guid("27DDC953-6119-4258-BDB9-558D840CCFD9")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBONumericTextPart
    Inherits IBPSBOTextPart
    Property Head As IBPSBOTextPartItem()
    Sub ClearHeads()
    Function AddHeadItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property HeadsCount As Integer
    Property EditableText As IBPSBOTextPartItem
    Property Tail As IBPSBOTextPartItem()
    Sub ClearTails()
    Function AddTailItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property TailItem(ByVal Index As Integer) As IBPSBOTextPartItem
    ReadOnly Property TailsCount As Integer
End Interface
