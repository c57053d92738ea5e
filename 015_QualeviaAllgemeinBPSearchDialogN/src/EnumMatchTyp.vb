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
    ''' <summary>
    ''' The names the callers use for the same three kinds: a part of the field, the whole field.
    ''' </summary>
    TeilDesFeldes = mtTeil
    Enthaelt = mtTeil
    freierText = mtTeil
    equal = Whole
End Enum
