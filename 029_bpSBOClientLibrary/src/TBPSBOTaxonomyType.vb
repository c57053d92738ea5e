' Taxonomy types for COM. Because none is -1, the following members count up from DIN276_81 = 0.
Imports System.Runtime.InteropServices

<Guid("64A6D010-16EF-3A21-89C4-6906FFF9FC1C")>
Public Enum TBPSBOTaxonomyType
    none = -1
    DIN276_81
    DIN276_93
    DIN276_06
    DIN276_08
    WC
    DIN276_18
End Enum
