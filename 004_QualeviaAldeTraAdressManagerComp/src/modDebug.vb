''' <summary>
''' True while a debugger is attached, taken here as design mode.
''' </summary>
Public Module modDebug
    Function IsDesignNET() As Boolean
        Return System.Diagnostics.Debugger.IsAttached
    End Function
End Module
