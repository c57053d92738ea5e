''' <summary>
''' Wraps one title string for binding. ToString returns it unchanged, so list controls show the
''' bare title. Setting titel raises no change notification.
''' </summary>
Public Class cTitel
    Inherits BindingObjectBase

    Private _titel As String

    Public Sub New(ByVal parTitel As String)
        MyBase.New()
        _titel = parTitel
    End Sub

    Public Property titel As String
        Get
            Return Me._titel
        End Get
        Set(ByVal value As String)
            _titel = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me._titel
    End Function
End Class
