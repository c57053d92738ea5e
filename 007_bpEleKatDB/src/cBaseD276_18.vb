Imports Qualevia.Allgemein.DB


''' <summary>
''' Same fields and database file as cBaseD276_06; only the table name differs.
''' </summary>
<IsSingleDBObj()> Public Class cBaseD276_18
    Inherits cBaseD276_06

    Const tabName As String = "D276_18"

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property


End Class
