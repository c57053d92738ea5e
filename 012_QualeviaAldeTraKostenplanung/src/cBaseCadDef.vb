' Maps one row of the CadDef table in CADCODE.BP3DB to an object, with each column's rules given
' by the attributes on its properties. The folder comes from ModBpIniNET.WinPfad for the SYSTEM
' section. It is read once into a shared field when the class is first used, then joined to the
' file name for every new instance. Setting FullDatabaseName afterwards changes the path only for
' that instance.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()>
Public Class cBaseCadDef
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' A shared initializer runs once per application domain, before the first instance is created,
    ''' so instances made later keep using the first value read.
    ''' </summary>
    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
    Private Const databaseName As String = "CADCODE.BP3DB"
    Private Const tabName As String = "CadDef"

    ''' <summary>
    ''' The folder and file name are joined with no separator, so the path is only well-formed if
    ''' the folder value already ends with one.
    ''' </summary>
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

    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)> Public Property Programm As String
    <IsDBFieldAttribute(LenText:=50)> Public Property Hersteller As String
    <IsDBFieldAttribute(LenText:=255)> Public Property CadVerzeichnis As String
    <IsDBFieldAttribute(LenText:=12)> Public Property Massendatei As String
    <IsDBFieldAttribute(LenText:=50)> Public Property WandelProgramm As String
    <IsDBFieldAttribute()> Public Property KeyStart As Short
    <IsDBFieldAttribute()> Public Property KeyLen As Short
    <IsDBFieldAttribute()> Public Property MasStart As Short
    <IsDBFieldAttribute()> Public Property MasLen As Short
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer
    <IsDBFieldAttribute()> Public Property IstSystem As Short
    <IsDBFieldAttribute()> Public Property MitTabTrennung As Short
    <IsDBFieldAttribute()> Public Property Aktualisierung As DateTime
    <IsDBFieldAttribute()> Public Property LastUser As Integer

End Class
