''' <summary>
''' The structure kind of a cost group line (its KoStrukt) that the overviews by LB and DIN tell
''' apart: tlg a part of a cost group, KGTLs the parts of a cost group taken together.
''' </summary>
Public Enum eumStrukt
    tlg
    KGTLs
End Enum
