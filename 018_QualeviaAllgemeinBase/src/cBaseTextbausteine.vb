' Maps one row of the Textbausteine table in the AVAPRESET.BP3DB database file onto typed
' properties, with one attributed property per column, for use through the SingleDBObj base class.
' A shared constructor resolves a directory once for the type through WinPfad. Each new instance
' joins that directory with the file name to build FullDatabaseName. A caller can then use the
' setter to point a single instance at another file without affecting other instances.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseTextbausteine
    Inherits SingleDBObj


    Private Const databaseName As String = "AVAPRESET.BP3DB"

    Private Const tabName As String = "Textbausteine"


    ''' <summary>
    ''' Filled once, the first time the type is used, and shared by every instance, so each object
    ''' starts from the same directory value.
    ''' </summary>
    Shared _WinPfad As String
    Shared Sub New()
        _WinPfad = WinPfad("SYSTEM", False)
    End Sub


    Public Sub New()
        ' Path and file name are concatenated with no separator in between, so the directory value
        ' must already end with one.
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    'local variable to hold property value
    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" while the field
            ' is still Nothing leaves it Nothing.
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

#Region " Spaltendeklarationen "

    'local variable to hold property value
    Private mvarID As Integer
    ''' <summary>
    ''' ID is the only column here flagged as primary key and auto-increment.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsRequired:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal value As Integer)
            mvarID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKurztext As String
    <IsDBField(LenText:=255)>
    Public Property Kurztext() As String
        Get
            Kurztext = mvarKurztext
        End Get
        Set(ByVal value As String)
            mvarKurztext = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLangtext() As Byte
    ''' <summary>
    ''' Held as raw bytes and flagged as a BLOB, with no LenText given, unlike the string columns.
    ''' </summary>
    <IsDBField(IsBLOB:=True)>
    Public Property Langtext() As Byte()
        Get
            Langtext = mvarLangtext
        End Get
        Set(ByVal value() As Byte)
            mvarLangtext = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarAktualisierung As Date
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(ByVal value As Date)
            mvarAktualisierung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLastUser As Integer
    <IsDBField()>
    Public Property LastUser() As Integer
        Get
            LastUser = mvarLastUser
        End Get
        Set(ByVal value As Integer)
            mvarLastUser = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarModulart As Short
    <IsDBField()>
    Public Property Modulart() As Short
        Get
            Modulart = mvarModulart
        End Get
        Set(ByVal value As Short)
            mvarModulart = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKurzkennung As String
    ''' <summary>
    ''' Kurzkennung and Tastenkennung both allow at most 10 characters.
    ''' </summary>
    <IsDBField(LenText:=10)>
    Public Property Kurzkennung() As String
        Get
            Kurzkennung = mvarKurzkennung
        End Get
        Set(ByVal value As String)
            mvarKurzkennung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarTastenkennung As String
    <IsDBField(LenText:=10)>
    Public Property Tastenkennung() As String
        Get
            Tastenkennung = mvarTastenkennung
        End Get
        Set(ByVal value As String)
            mvarTastenkennung = value
        End Set
    End Property

#End Region

End Class
