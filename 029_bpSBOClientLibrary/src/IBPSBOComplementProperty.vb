' Declares the COM dual interface for a complement property, extending IBPSBOProperty with a
' bidder or planner type and a list of editable text items with clear, add and count members.
Imports System.Runtime.InteropServices

<Guid("9A03EEF2-0FF8-45B5-B9E1-579649F50641")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOComplementProperty
    Inherits IBPSBOProperty
    Property Type As TBPSBOComplementPropertyType
    Property EditableTexts As IBPSBOTextPartItem()
    Sub ClearEditableTexts()
    Function AddEditableTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer
    ReadOnly Property EditableTextsCount As Integer
End Interface
