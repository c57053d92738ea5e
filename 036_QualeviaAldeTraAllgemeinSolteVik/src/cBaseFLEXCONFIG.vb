' Maps the FLEXCONFIG table onto a SingleDBObj subclass, where each property marked with IsDBField
' stands for one column. The columns are an auto-increment ID, a FLEXNAME of up to 255 characters
' flagged as secondary key, and an XMLDATA byte array flagged as BLOB. The table name comes from a
' constant, and the database name is set from outside through FullDatabaseName.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseFLEXCONFIG
    Inherits SingleDBObj
    '  vordefinierte interne Variablen für den Verweis auf den Tabellenname
    Private Const tabName As String = "FLEXCONFIG"
    '  vordefinierte interne Variable für die Datenbank
    Private mvarFullDatabaseName As String

    '  Property-Methoden zum Verwalten vn FullDatbasName und TabellenName
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing like an empty string, so assigning "" while the
            ' field is still Nothing leaves it Nothing.
            If (mvarFullDatabaseName <> value) Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    ' ID
    Private mvarID As Integer
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID() As Integer
        Get
            Return mvarID
        End Get
        Set(value As Integer)
            mvarID = value
        End Set
    End Property
    ' FLEXNAME
    Private mvarFLEXNAME As String
    <IsDBField(IsSecondaryKey:=True, LenText:=255)>
    Public Property FLEXNAME() As String
        Get
            Return mvarFLEXNAME
        End Get
        Set(value As String)
            mvarFLEXNAME = value
        End Set
    End Property
    ' XMLDATA
    Private mvarXMLDATA As Byte()
    <IsDBField(IsBLOB:=True)>
    Public Property XMLDATA() As Byte()
        Get
            Return mvarXMLDATA
        End Get
        Set(value As Byte())
            mvarXMLDATA = value
        End Set
    End Property

End Class
