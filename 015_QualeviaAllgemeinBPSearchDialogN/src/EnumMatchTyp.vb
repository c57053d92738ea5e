''' <summary>
''' Art der Suche: partial, exact or start-term
''' </summary>
Public Enum EnumMatchTyp
    ''' <summary>
    ''' Values are numbered 0, 1, 2 in declaration order, so reordering changes them.
    ''' </summary>
    mtTeil
    Whole
    mtAnfang
End Enum
