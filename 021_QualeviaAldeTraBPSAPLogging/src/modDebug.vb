''' <summary>
''' True while a debugger is attached to the running process.
''' </summary>
Public Module modDebug
    Public Function IsDesignNET() As Boolean
        Return System.Diagnostics.Debugger.IsAttached
    End Function
End Module
