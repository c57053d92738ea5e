''' <summary>
''' Versionenstring enthaltende Konstanten. Objekt private, um keine Instanzbildung zu ermöglichen, dafür aber
''' auch Statementvervollständigung bei Auswahl von Konstanten zur Verfügung zu haben.
''' </summary>
Public NotInheritable Class AdeApiVersion
    ''' <summary>
    ''' Const values are compiled into calling code, so a change to V2 only takes effect in
    ''' callers once they are rebuilt.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' AdeApi-Version 2
    ''' </summary>
    Public Const V2 As String = "v2"

End Class
