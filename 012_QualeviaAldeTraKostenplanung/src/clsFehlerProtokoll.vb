Namespace FehlerProtokollierungNET

    ''' <summary>
    ''' The error log that copying all estimates of a project keeps for its chapters; the copy
    ''' creates it and writes nothing into it.
    ''' </summary>
    Public Class clsFehlerProtokoll
    End Class

End Namespace
