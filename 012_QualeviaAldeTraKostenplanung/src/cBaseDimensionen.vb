' Maps one row of the Dimensionen table in DPOOL.BP3DB. As with the CAD definitions, the SYSTEM
' folder is read once into a shared field and joined to the file name for each instance.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()>
Public Class cBaseDimensionen
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
    Private Const databaseName As String = "DPOOL.BP3DB"
    Private Const tabName As String = "Dimensionen"

    Private mvarFullDatabaseName As String = _WinPfad & databaseName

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

    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID As Long
    ''' <summary>
    ''' Required secondary key. Its limit of 6 characters matches the Dimension column of the BKBNet
    ''' key figures.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=6)> Public Property Dimension As String
    <IsDBFieldAttribute(LenText:=15)> Public Property DimBez As String
    ''' <summary>
    ''' The default is the text "3", not a number, because the column is a string of at most 5
    ''' characters.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=5, DefaultValue:="3")> Public Property Rundung As String
    <IsDBFieldAttribute()> Public Property Aktualisierung As DateTime
    <IsDBFieldAttribute()> Public Property LastUser As Long
    <IsDBFieldAttribute()> Public Property ShowInKo As Boolean

End Class
