' Exposes four single-letter codes as shared read-only properties; the letters E and G also appear
' in ClassPosstatus with other meanings, so the two sets must not be mixed.
Namespace bpEleKat
Public Class ClassGarlevikKz
    Public Shared ReadOnly Property Element As String
        Get
            Return "E"
        End Get

    End Property

    Public Shared ReadOnly Property Position As String
        Get
            Return "P"
        End Get

    End Property

    Public Shared ReadOnly Property Ueberschrift As String
        Get
            Return "U"
        End Get

    End Property

    Public Shared ReadOnly Property Gruppe As String
        Get
            Return "G"
        End Get

    End Property
End Class
End Namespace
