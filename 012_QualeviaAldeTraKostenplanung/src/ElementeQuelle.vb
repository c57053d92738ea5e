''' <summary>
''' Numbers the possible element sources; zero marks that no source is set.
''' </summary>
Public Enum ElementeQuelle
    eqNOELESOURCE = 0
    eqELEKAT = 1
    eqSIRADOS = 2
    eqDBD = 3
    eqDBDBIM = 4
End Enum
