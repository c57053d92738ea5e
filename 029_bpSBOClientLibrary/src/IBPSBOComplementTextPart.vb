' Declares the COM dual interface for a complement text part whose items sit in three lists: head,
' editable text and tail. Each list has an array property, a clear method, an add method returning
' an Integer and a count. Editable text and tail also have an indexed item accessor, and head has
' none.
Imports System.Runtime.InteropServices

<Guid("95512E4D-5754-428B-B9CF-DB80B76A3225")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOComplementTextPart
    Inherits IBPSBOTextPart
    Property Head As IBPSBOTextPartItem()
    Sub ClearHeads()
    Function AddHeadItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property HeadsCount As Integer
    Property EditableText As IBPSBOTextPartItem()
    Sub ClearEditableTexts()
    Function AddEditableTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property EditableTextItem(ByVal Index As Integer) As IBPSBOTextPartItem
    ReadOnly Property EditableTextsCount As Integer
    Property Tail As IBPSBOTextPartItem()
    Sub ClearTails()
    Function AddTailItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property TailItem(ByVal Index As Integer) As IBPSBOTextPartItem
    ReadOnly Property TailsCount As Integer
End Interface
