Imports Qualevia.Allgemein.DB

''' <summary>
''' One node of the project structure ("Projektorganisation"): a row of the Projektverwaltung table in
''' PROJEKT.BP3DB. ParentKey is the ID of the node above (0 for the root), LFDNR the order among the
''' nodes of one parent, StrukturTiefe the level. A name is unique under its parent, so StrukturBez
''' and ParentKey are the key that Exist looks for on a new node.
''' </summary>
<IsSingleDBObj()> Public Class cBaseProjektverwaltung
    Inherits SingleDBObj

    Private Shared _WinPfad As String
    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "Projektverwaltung"

    Private mvarFullDatabaseName As String

    Shared Sub New()
        _WinPfad = ModBpIniNET.WinPfad("PROJEKT", False)
    End Sub

    Public Sub New()
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=100)> Public Property StrukturBez As String
    <IsDBField(IsSecondaryKey:=True)> Public Property ParentKey As Integer
    <IsDBField()> Public Property LFDNR As Double
    <IsDBField()> Public Property StrukturTiefe As Short
    <IsDBField()> Public Property ProjektVorhanden As Boolean
    <IsDBField()> Public Property Aktualisierung As Date
    <IsDBField()> Public Property LastUser As Integer

End Class
