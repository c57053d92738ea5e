''' <summary>
''' True while a debugger is attached; LoadSettingStringToForm then lets errors surface.
''' </summary>
Public Module modDebug

    Function IsDesignNET() As Boolean
        IsDesignNET = System.Diagnostics.Debugger.IsAttached
    End Function

End Module
