' Maps the FLEXUSERPROFILES table onto a SingleDBObj subclass, with one IsDBField-marked property
' per column. Besides the auto-increment ID, it holds FLEXNAME and USERNAME, both flagged as
' secondary key, and a PROFILENAME that carries only a 255-character length. No BLOB column is
' declared, unlike the FLEXCONFIG and FLEXPROFILES mappings.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseFLEXUSERPROFILES
    Inherits SingleDBObj
    '  vordefinierte interne Variablen für den Verweis auf den Tabellenname
    Private Const tabName As String = "FLEXUSERPROFILES"
    '  vordefinierte interne Variable für die Datenbank
    Private mvarFullDatabaseName As String

    '  Property-Methoden zum Verwalten vn FullDatbasName und TabellenName
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB compares Nothing and "" as equal, so switching from Nothing to an empty name does
            ' not assign.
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
    ''' <summary>
    ''' ID is 0 until it is set; the attribute flags it with IsPrimeryKey, IsAutoIncrement and
    ''' IsRequired.
    ''' </summary>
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
    ' USERNAME
    Private mvarUSERNAME As String
    <IsDBField(IsSecondaryKey:=True, LenText:=255)>
    Public Property USERNAME() As String
        Get
            Return mvarUSERNAME
        End Get
        Set(value As String)
            mvarUSERNAME = value
        End Set
    End Property
    ' PROFILENAME
    Private mvarPROFILENAME As String
    ''' <summary>
    ''' Unlike in FLEXPROFILES, PROFILENAME here has no IsSecondaryKey flag.
    ''' </summary>
    <IsDBField(LenText:=255)>
    Public Property PROFILENAME() As String
        Get
            Return mvarPROFILENAME
        End Get
        Set(value As String)
            mvarPROFILENAME = value
        End Set
    End Property

End Class
