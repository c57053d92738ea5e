' Maps one row of the Kalkulation table in PROJEKT.BP3DB. The folder comes from the PROJEKT
' section through ModBpIniNET.WinPfad and is read once into a shared field. It is then joined to
' the file name for each instance.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()>
Public Class cBaseKalkulation
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("PROJEKT", False)
    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "Kalkulation"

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

    ''' <summary>
    ''' ProjektId and KalkNummer are both secondary keys, but unlike the keys in the other classes,
    ''' neither is marked as required.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True)> Public Property ProjektId As Integer
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property Id As Integer
    <IsDBFieldAttribute(LenText:=100)> Public Property Bezeichnung As String
    ''' <summary>
    ''' Datum is text of up to 15 characters, kept apart from the Date value in Aktualisierung.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=15)> Public Property Datum As String
    <IsDBFieldAttribute(IsSecondaryKey:=True, LenText:=30)> Public Property KalkNummer As String
    <IsDBFieldAttribute()> Public Property Aktualisierung As Date
    <IsDBFieldAttribute()> Public Property LastUser As Integer
    <IsDBFieldAttribute()> Public Property Mwst As Double

End Class
