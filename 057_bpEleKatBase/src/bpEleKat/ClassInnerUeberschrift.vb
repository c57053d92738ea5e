' Heading node of the element tree that sets its type to Ueberschrift and reports the heading
' code.
Namespace bpEleKat
<Serializable()> _
Public Class ClassInnerUeberschrift : Inherits ClassInnerItem

    Public Overrides ReadOnly Property GarlevikKz() As String
        Get
            Return ClassGarlevikKz.Ueberschrift
        End Get
    End Property

    Public Sub New()
        Typ = ClassElementTyp.Ueberschrift
    End Sub

End Class
End Namespace
