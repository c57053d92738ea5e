' Reports whether a debugger is attached, so callers can keep errors visible while debugging.
Option Explicit On
Option Strict On

Public Module modDebug
    Function IsDesignNET() As Boolean
        Dim retVal As Boolean = System.Diagnostics.Debugger.IsAttached
        Return retVal
    End Function
End Module
