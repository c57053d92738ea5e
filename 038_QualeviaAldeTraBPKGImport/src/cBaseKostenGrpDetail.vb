' Maps one row of the "KostenGrpDetail" table onto typed properties for the SingleDBObj base. The
' default database is DPOOL.BP3DB in the folder that ModBpIniNET.WinPfad returns for "SYSTEM".
' That folder is resolved once per type and copied into each new instance. The same file is also
' the default for cBaseKostenGrpHead in this namespace.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB
Namespace Global.Qualevia.AldeTra.Allgemein.BPKoGrpCrea

<IsSingleDBObj()> _
Public Class cBaseKostenGrpDetail
    Inherits SingleDBObj

    Private Const databaseName = "DPOOL.BP3DB"
    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)

    Private Const tabName = "KostenGrpDetail"

    ' Daten für die Datenbank
    Private mvarFullDatabaseName As String = _WinPfad & databaseName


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
    ''' HeadID is required and flagged as secondary key together with DINNummer. Its attribute
    ''' declares no foreign-key target.
    ''' </summary>
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True)> Public Property HeadID As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=50)> Public Property DINNummer() As String
    <IsDBField(LenText:=255)> Public Property Bezeichnung() As String
    <IsDBField()> Public Property MWSt() As Double
    <IsDBField()> Public Property Aktualisierung() As Date
    <IsDBField()> Public Property LastUser() As Integer
    <IsDBField()> Public Property Stufe() As Short
    <IsDBField(LenText:=255)> Public Property Hinweis() As String
    ''' <summary>
    ''' ParentDINNummer has the same 50-character limit as DINNummer, so any stored DINNummer value
    ''' also fits here.
    ''' </summary>
    <IsDBField(LenText:=50)> Public Property ParentDINNummer() As String
    <IsDBField(LenText:=40)> Public Property KostenGrpDetail_GUID As String
End Class
End Namespace
