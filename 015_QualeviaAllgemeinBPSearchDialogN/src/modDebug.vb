''' <summary>
''' Returns True only while a debugger is attached to the process.
''' </summary>
Public Module modDebug

    Public Function IsDesignNET() As Boolean
        If Debugger.IsAttached Then Return True

        Return False
    End Function

End Module
