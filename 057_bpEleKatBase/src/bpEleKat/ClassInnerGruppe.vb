' Group node of the element tree that sets its type to Gruppe, reports the group code, and marks
' itself dirty only when its price date actually changes.
Namespace bpEleKat
<Serializable()> _
Public Class ClassInnerGruppe : Inherits ClassInnerItem
    Public Sub New()
        Typ = ClassElementTyp.Gruppe
    End Sub

    Private _PreisDatum As Date

    Public Overrides Property PreisDatum() As Date
        Get
            Return _PreisDatum
        End Get
        Set(value As Date)
            If _PreisDatum <> value Then
                _PreisDatum = value
                MarkDirty()
            End If
        End Set
    End Property


    Public Overrides ReadOnly Property GarlevikKz() As String
        Get
            Return ClassGarlevikKz.Gruppe
        End Get
    End Property

End Class
End Namespace
