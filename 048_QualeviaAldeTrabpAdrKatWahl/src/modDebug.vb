Public Module modDebug
    Public Function IsDesignNET() As Boolean
        'This will check when code is **running** not if running from IDE or not.  
        'It will give the same result whether running from bin or from IDE.

        If System.Diagnostics.Debugger.IsAttached Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
