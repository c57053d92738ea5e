' Maps one row of the GAEB table in DPOOL.BP3DB, the same file used for dimensions. The classes
' above cache the folder in a shared field, but this initializer calls ModBpIniNET.WinPfad for the
' SYSTEM section again for each new instance.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseGAEB
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const databaseName As String = "DPOOL.BP3DB"

    Private Const tabName As String = "GAEB"

    Private mvarFullDatabaseName As String = ModBpIniNET.WinPfad("SYSTEM", False) & databaseName

    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)

            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value

            End If

        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer
    ''' <summary>
    ''' Required secondary key, limited to 3 characters.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=3)> Public Property Posart As String
    <IsDBFieldAttribute(LenText:=120)> Public Property Bezeichnung As String
    ''' <summary>
    ''' Stored as Short with a default of 0, not as Boolean.
    ''' </summary>
    <IsDBFieldAttribute(DefaultValue:=0)> Public Property ohneGP As Short
    <IsDBFieldAttribute(LenText:=50)> Public Property DruckBez As String
    <IsDBFieldAttribute()> Public Property Aktualisierung As DateTime
    <IsDBFieldAttribute()> Public Property LastUser As Integer

End Class
