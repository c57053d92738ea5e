''' <summary>
''' Reports whether a debugger is attached to the process.
''' </summary>
Public Module modDebug
    Public Function IsDesignNET() As Boolean
        Return Diagnostics.Debugger.IsAttached
    End Function
End Module
