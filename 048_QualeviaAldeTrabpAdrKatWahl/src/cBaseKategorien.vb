Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps one row of the category catalogue, table Kategorien in AdrVorgabe.BP3DB in the "SYSTEM"
''' folder: a main category with an empty UnterKat, or one of its sub categories. HauptKat and
''' UnterKat together are the secondary key, so saving a pair that is already there finds that row.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseKategorien
    Inherits SingleDBObj

#Region " constructor "

    Private Const databaseName As String = "AdrVorgabe.BP3DB"

    Private Const tabName As String = "Kategorien"

    Shared _WinPfad As String

    Shared Sub New()
        _WinPfad = WinPfad("SYSTEM", False)
    End Sub

    Public Sub New()
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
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
    Private mvarHauptKat As String
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
    Public Property HauptKat() As String
        Get
            HauptKat = mvarHauptKat
        End Get
        Set(value As String)
            mvarHauptKat = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUnterKat As String
    <IsDBField(IsSecondaryKey:=True, LenText:=50)>
    Public Property UnterKat() As String
        Get
            UnterKat = mvarUnterKat
        End Get
        Set(value As String)
            mvarUnterKat = value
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

End Class
