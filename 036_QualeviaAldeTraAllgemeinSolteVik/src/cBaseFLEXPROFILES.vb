' Maps the FLEXPROFILES table onto a SingleDBObj subclass whose IsDBField-marked properties stand
' for its columns. Next to FLEXNAME and the XMLDATA BLOB, it adds PROFILENAME, also a
' 255-character secondary key, and the Boolean ISTALLGEMEIN. FullDatabaseName is set from outside.
' TabellenName always returns the constant, so every instance points at the same table.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseFLEXPROFILES
    Inherits SingleDBObj
    '  vordefinierte interne Variablen für den Verweis auf den Tabellenname
    Private Const tabName As String = "FLEXPROFILES"
    '  vordefinierte interne Variable für die Datenbank
    Private mvarFullDatabaseName As String

    '  Property-Methoden zum Verwalten vn FullDatbasName und TabellenName
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Because Nothing and "" compare equal here, setting an empty name over Nothing keeps
            ' the field Nothing.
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
    ' PROFILENAME
    Private mvarPROFILENAME As String
    <IsDBField(IsSecondaryKey:=True, LenText:=255)>
    Public Property PROFILENAME() As String
        Get
            Return mvarPROFILENAME
        End Get
        Set(value As String)
            mvarPROFILENAME = value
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
    ' ISTALLGEMEIN
    Private mvarISTALLGEMEIN As Boolean
    ''' <summary>
    ''' This field stays False, the Boolean default, until a value is assigned.
    ''' </summary>
    <IsDBField>
    Public Property ISTALLGEMEIN() As Boolean
        Get
            Return mvarISTALLGEMEIN
        End Get
        Set(value As Boolean)
            mvarISTALLGEMEIN = value
        End Set
    End Property
    ' XMLDATA
    Private mvarXMLDATA As Byte()
    <IsDBField(IsBLOB:=True)>
    Public Property XMLDATA() As Byte()
        Get
            ' Returns the stored array itself, not a copy, so changing its bytes changes this
            ' object's XMLDATA.
            Return mvarXMLDATA
        End Get
        Set(value As Byte())
            mvarXMLDATA = value
        End Set
    End Property

End Class
