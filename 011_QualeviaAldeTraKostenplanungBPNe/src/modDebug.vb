''' <summary>
''' IsDesignNET returns True while a debugger is attached to the process.
''' </summary>
Public Module modDebug
    ''11.05.2001
    Function IsDesignNET() As Boolean

        IsDesignNET = Debugger.IsAttached

    End Function

End Module
