' COM-visible enum with the same members in the same order as SBOComplementPropertyType, so bidder
' is 0 and planner is 1 in both.
Imports System.Runtime.InteropServices

<Guid("396F0B24-6A49-31A1-9870-B7E37181FD0F")>
Public Enum TBPSBOComplementPropertyType
    bidder
    planner
End Enum
