Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps one row of the postcode table PLZ_ORT in PLZ.BP3DB of the SYSTEM folder: a postcode and
''' its town.
''' </summary>
<IsSingleDBObj()>
Public Class cBasePLZ_ORT
    Inherits SingleDBObj

    Private Const databaseName As String = "PLZ.BP3DB"
    Private Const tabName As String = "PLZ_ORT"

    Private mvarFullDatabaseName As String = WinPfad("SYSTEM", False) & databaseName

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer
    <IsDBField(IsSecondaryKey:=True, LenText:=10)> Public Property PLZ() As String
    <IsDBField(LenText:=100)> Public Property Ort() As String
End Class
