Imports Qualevia.Allgemein.DB

''' <summary>
''' The address table ADR of the address manager's ADRESSEN.BP3DB (ADRESSEN folder of AldeTra.INI);
''' the editor reads only where it lies.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseADR
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("ADRESSEN", False)
    Const databaseName As String = "ADRESSEN.BP3DB"
    Const tabName As String = "ADR"
    Dim mvarFullDatabaseName As String = _WinPfad & databaseName

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property
End Class
