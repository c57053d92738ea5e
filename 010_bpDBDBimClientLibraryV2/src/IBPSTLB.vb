' Interfaces for STLB groups and their typed properties. A group holds a catalog name, a group id
' and an array of properties with a count. Complement, domain and numeric properties all extend
' IBPSTLBProperty. A span is a text part item that carries text, and complement properties hold
' their editable text as such items.
Imports System.Runtime.InteropServices
<Guid("02923B9B-C044-4E8A-82E7-546DB0340AB8")>
Public Interface IBPSTLBComplementProperty
    Inherits IBPSTLBProperty
    Property Type As TBPSTLBComplementPropertyType
    ReadOnly Property EditableText As IBPSTLBTextPartItem()
    ReadOnly Property EditableTextItemCount As Integer
End Interface

<Guid("C596D694-FBDF-47DF-9955-02D3B6988E09")>
Public Interface IBPSTLBDomainProperty
    Inherits IBPSTLBProperty
    Property ValueId As Integer
End Interface

<Guid("ACEC9B39-9D0C-43FA-B160-253AEA2A1679")>
Public Interface IBPSTLBGroup
    Property CatalogName As String
    Property GroupID As Integer
    ReadOnly Property Properties As IBPSTLBProperty()
    ReadOnly Property PropertiesCount As Integer
End Interface

<Guid("A189E661-9493-46DA-92D9-1E5811D77F4A")>
Public Interface IBPSTLBNumericProperty
    Inherits IBPSTLBProperty
    Property NumericValue As Decimal
End Interface

<Guid("F8E65743-4B8A-4516-ACE1-C1ACE2E836DD")>
Public Interface IBPSTLBSpan
    Inherits IBPSTLBTextPartItem
    Property Text As String
End Interface

''' <summary>
''' Unlike the other enum, this one carries its own Guid, which gives it a fixed COM identity.
''' </summary>
<Guid("69721447-7940-4F04-B479-5D44D941DB86")>
Public Enum TBPSTLBComplementPropertyType As Integer
    bidder = 0
    planner = 1
End Enum
