''' <summary>
''' Holds the application name in a public, project-wide writable field.
''' </summary>
Module modEleStarter
    Public GlobalAppName As String = "bpEleStarter"

End Module
