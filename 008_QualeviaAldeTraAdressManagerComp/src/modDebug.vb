' Reports whether a debugger is attached, letting callers switch error handling.
Imports System.Diagnostics

Public Module modDebug
    Public Function IsDesignNET() As Boolean
        Return Debugger.IsAttached
    End Function
End Module
