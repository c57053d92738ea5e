Imports System.Runtime.InteropServices

''' <summary>
''' Typen des Preises
''' </summary>
<ComVisible(True)>
Public Enum TBPBIMPriceTyp
    ''' <summary>
    ''' Lohn
    ''' </summary>
    Wage

    ''' <summary>
    ''' Stoffe
    ''' </summary>
    Material

    ''' <summary>
    ''' Geräte
    ''' </summary>
    Equipment

    ''' <summary>
    ''' Sonstiges
    ''' </summary>
    Other

End Enum
