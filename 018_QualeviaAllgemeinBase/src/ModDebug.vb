''' <summary>
''' Reports whether a debugger is attached to the running process.
''' </summary>
Public Module modDebug
    Public Function IsDesignNET() As Boolean
        IsDesignNET = System.Diagnostics.Debugger.IsAttached
    End Function
End Module
