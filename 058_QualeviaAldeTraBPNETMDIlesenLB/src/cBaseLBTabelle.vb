' Maps one row of the LBTabelle table as a SingleDBObj record, where each public property wraps a
' private field and carries an IsDBField attribute with its key flags and text length. The
' database file path is set when the object is built, from a shared directory prefix plus the
' constant file name. FullDatabaseName lets a caller point the object at another file afterwards.
' TabellenName always returns the constant table name.
Imports BPCoreNET
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseLBTabelle
    Inherits SingleDBObj

    ''' <summary>
    ''' Shared, so WinPfad is called once for the type and every instance reuses the same prefix,
    ''' always requested with False as the second argument.
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("LB", False)

    Const databaseName = "LBINHALT.BP3DB"
    Const tabName = "LBTabelle"

    Private mvarFullDatabaseName As String
    Public Sub New()
        ' Prefix and file name are joined as they stand, with no separator added, so the full path
        ' is well formed only if the prefix already ends in one.
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning an
            ' empty string while the field is Nothing leaves it Nothing; any other differing value
            ' replaces it.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    Private mvarLBNummer As String
    <IsDBField(LenText:=3)>
    Public Property LBNummer() As String
        Get
            Return mvarLBNummer
        End Get
        Set(value As String)
            mvarLBNummer = value
        End Set
    End Property
    Private mvarBezeichnung As String
    <IsDBField(LenText:=60)>
    Public Property Bezeichnung() As String
        Get
            Return mvarBezeichnung
        End Get
        Set(value As String)
            mvarBezeichnung = value
        End Set
    End Property
    Private mvarTextQuelle As String
    <IsDBField(LenText:=3)>
    Public Property TextQuelle() As String
        Get
            Return mvarTextQuelle
        End Get
        Set(value As String)
            mvarTextQuelle = value
        End Set
    End Property
    Private mvarDBName As String
    ''' <summary>
    ''' DBName is the only field here flagged as a secondary key, and it is also required and
    ''' limited to 8 characters.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=8)>
    Public Property DBName() As String
        Get
            Return mvarDBName
        End Get
        Set(value As String)
            mvarDBName = value
        End Set
    End Property
    Private mvarDummy1 As String
    <IsDBField(LenText:=10)>
    Public Property Dummy1() As String
        Get
            Return mvarDummy1
        End Get
        Set(value As String)
            mvarDummy1 = value
        End Set
    End Property
    Private mvarDummy2 As String
    <IsDBField(LenText:=10)>
    Public Property Dummy2() As String
        Get
            Return mvarDummy2
        End Get
        Set(value As String)
            mvarDummy2 = value
        End Set
    End Property
    Private mvarID As Integer
    ''' <summary>
    ''' ID is the only primary key in this record, flagged auto-increment and required, and unlike
    ''' the text fields it carries no LenText.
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
    Private mvarLbWaehrung As String
    <IsDBField(LenText:=4)>
    Public Property LbWaehrung() As String
        Get
            Return mvarLbWaehrung
        End Get
        Set(value As String)
            mvarLbWaehrung = value
        End Set
    End Property
    Private mvarbImportiert As Boolean
    ''' <summary>
    ''' The Boolean, Date and LastUser fields use IsDBField without arguments, so they carry no
    ''' length, key or required flag.
    ''' </summary>
    <IsDBField>
    Public Property bImportiert() As Boolean
        Get
            Return mvarbImportiert
        End Get
        Set(value As Boolean)
            mvarbImportiert = value
        End Set
    End Property
    Private mvarAktualisierung As Date
    <IsDBField>
    Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
        End Get
        Set(value As Date)
            mvarAktualisierung = value
        End Set
    End Property
    Private mvarLastUser As Integer
    <IsDBField>
    Public Property LastUser() As Integer
        Get
            Return mvarLastUser
        End Get
        Set(value As Integer)
            mvarLastUser = value
        End Set
    End Property
    Private mvarDBVersion As String
    <IsDBField(LenText:=10)>
    Public Property DBVersion() As String
        Get
            Return mvarDBVersion
        End Get
        Set(value As String)
            mvarDBVersion = value
        End Set
    End Property
End Class
