' Maps one row of the "KostenGrpHead" table in DPOOL.BP3DB onto typed properties for the
' SingleDBObj base. It uses the same once-per-type "SYSTEM" folder default as
' cBaseKostenGrpDetail, and callers may override the path per instance. Every column is an
' auto-property except Separator, which is backed by mvarSeparator so that reads turn a missing
' value into an empty string.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB
Namespace Global.Qualevia.AldeTra.Allgemein.BPKoGrpCrea

<IsSingleDBObj()> _
Public Class cBaseKostenGrpHead
    Inherits SingleDBObj

    Private Const databaseName = "DPOOL.BP3DB"
    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)

    Private Const tabName = "KostenGrpHead"

    ' Daten für die Datenbank
    Private mvarFullDatabaseName As String = _WinPfad & databaseName

    ''' <summary>
    ''' Backing field for Separator. It stays Nothing until the property is first read or set.
    ''' </summary>
    Private mvarSeparator As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer
    ''' <summary>
    ''' Name is the only field flagged as secondary key and is limited to 20 characters.
    ''' </summary>
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=20)> Public Property Name() As String
    <IsDBField(LenText:=255)> Public Property Bezeichnung() As String
    <IsDBField()> Public Property StrukTiefe() As Integer
    <IsDBField()> Public Property VonKunde() As Boolean
    <IsDBField()> Public Property Aktualisierung() As Date
    <IsDBField()> Public Property LastUser() As Integer
    <IsDBField(LenText:=20)> Public Property ProjektSpezialKG() As String
    <IsDBField(LenText:=3)> Public Property KostenGrpHead_Coop As String
    ''' <summary>
    ''' LenText:=1 declares a single character, but neither the getter nor the setter enforces that
    ''' length.
    ''' </summary>
    <IsDBField(LenText:=1)> Public Property Separator As String
        Get
            ' Nothing is replaced by "" and stored, so callers never get Nothing back. For
            ' example, after Separator = Nothing, the next read returns "" and leaves the field
            ' set to it.
            If mvarSeparator Is Nothing Then
                mvarSeparator = ""
            End If
            Separator = mvarSeparator
        End Get
        Set(ByVal value As String)
            mvarSeparator = value
        End Set
    End Property
End Class
End Namespace
