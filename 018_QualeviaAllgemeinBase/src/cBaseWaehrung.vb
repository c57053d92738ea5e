' Maps one row of the Waehrung table in the DPOOL.BP3DB database file, located through the SYSTEM
' directory, onto typed properties for the SingleDBObj base class. The shared constructor resolves
' the directory once. Each instance constructor appends the file name to that directory, and the
' setter can later redirect a single object. Each row has an auto-increment ID primary key and a
' required three-character secondary key.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseWaehrung
    Inherits SingleDBObj

#Region " constructor "

    Private Const databaseName As String = "DPOOL.BP3DB"

    Private Const tabName As String = "Waehrung"

    Shared _WinPfad As String
    Shared Sub New()
        ' Runs once per type before first use, so every instance reuses this one value.
        _WinPfad = WinPfad("SYSTEM", False)
    End Sub


    Public Sub New()
        ' Concatenation adds no separator, so the directory value must end with one.
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    ''' <summary>
    ''' Declared before its backing field, which VB allows because member order inside a class has
    ''' no effect.
    ''' </summary>
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' An empty string is not stored over a Nothing field, since VB treats the two as equal
            ' here.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    'local variable to hold property value
    Private mvarFullDatabaseName As String

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

#End Region

    'local variable to hold property value
    Private mvarWaehrung As String
    ''' <summary>
    ''' Required secondary key, limited to 3 characters.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=3)>
    Public Property Waehrung() As String
        Get
            Waehrung = mvarWaehrung
        End Get
        Set(value As String)
            mvarWaehrung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarWaehrungsbezeichnung As String
    <IsDBField(LenText:=30)>
    Public Property Waehrungsbezeichnung() As String
        Get
            Waehrungsbezeichnung = mvarWaehrungsbezeichnung
        End Get
        Set(value As String)
            mvarWaehrungsbezeichnung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarID As Integer
    <IsDBField(IsPrimeryKey:=True, IsRequired:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(value As Integer)
            mvarID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarEuroFaktor As Double
    ''' <summary>
    ''' Defaults to 0 until a value is assigned.
    ''' </summary>
    <IsDBField()>
    Public Property EuroFaktor() As Double
        Get
            EuroFaktor = mvarEuroFaktor
        End Get
        Set(value As Double)
            mvarEuroFaktor = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarAktualisierung As Date
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(value As Date)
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
        Set(value As Integer)
            mvarLastUser = value
        End Set
    End Property

End Class
