''' <summary>
''' Enhält debug-relevanzen Funktionalität
''' </summary>
''' <remarks></remarks>
Public Module modDebug

    ''' <summary>
    ''' Gibt bei True!!! zurück an welchem Platz,läuft dieser Code.
    ''' </summary>
    Public Function IsDesignNET() As Boolean
        ' True only while a debugger is attached; this lets parse errors surface during
        ' debugging.
        Return Debugger.IsAttached
    End Function

End Module
