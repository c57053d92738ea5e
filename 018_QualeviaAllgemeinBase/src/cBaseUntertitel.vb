' Maps one row of the Untertitel table in the LBINHALT.BP3DB database file onto typed properties,
' with one attributed property per column, for the SingleDBObj base class. Unlike the SYSTEM-based
' files, its directory comes from WinPfad called with "LB". That directory is resolved once in the
' shared constructor and combined with the file name in each instance's constructor. Rows carry an
' auto-increment primary key, Id_Ut_C, plus two columns flagged as secondary keys, UgUt and LB_ID.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseUntertitel
    Inherits SingleDBObj

#Region " constructor "


    Private Const databaseName As String = "LBINHALT.BP3DB"

    Private Const tabName As String = "Untertitel"


    Shared _WinPfad As String
    ''' <summary>
    ''' Runs once before the first use of the type, so all instances share one directory value.
    ''' </summary>
    Shared Sub New()
        _WinPfad = WinPfad("LB", False)
    End Sub


    Public Sub New()
        ' No separator is inserted, so the directory value must already end with one.
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    'local variable to hold property value
    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Because VB compares Nothing equal to "", assigning "" to a fresh instance whose path
            ' is Nothing changes nothing.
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

#End Region


#Region " Spaltendeklaration "

    'local variable to hold property value
    Private mvarUntergewerk As String
    <IsDBField(LenText:=4)>
    Public Property Untergewerk() As String
        Get
            Return mvarUntergewerk
        End Get
        Set(value As String)
            mvarUntergewerk = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUTNr As String
    <IsDBField(LenText:=4)>
    Public Property UTNr() As String
        Get
            Return mvarUTNr
        End Get
        Set(value As String)
            mvarUTNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUTBez As String
    <IsDBField(LenText:=50)>
    Public Property UTBez() As String
        Get
            Return mvarUTBez
        End Get
        Set(value As String)
            mvarUTBez = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarId_Ut_C As Integer
    ''' <summary>
    ''' Only this column is the auto-increment primary key, and its name differs from the ID used by
    ''' the other tables.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property Id_Ut_C() As Integer
        Get
            Return mvarId_Ut_C
        End Get
        Set(value As Integer)
            mvarId_Ut_C = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUgUt As String
    ''' <summary>
    ''' One of two required secondary-key columns, along with LB_ID, and limited to 8 characters.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=8)>
    Public Property UgUt() As String
        Get
            Return mvarUgUt
        End Get
        Set(value As String)
            mvarUgUt = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLB_ID As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property LB_ID() As Integer
        Get
            Return mvarLB_ID
        End Get
        Set(value As Integer)
            mvarLB_ID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLB_SortNr As Double
    ''' <summary>
    ''' Stored as Double but not flagged as a key, so it only carries an order value and does not
    ''' identify the row.
    ''' </summary>
    <IsDBField()>
    Public Property LB_SortNr() As Double
        Get
            Return mvarLB_SortNr
        End Get
        Set(value As Double)
            mvarLB_SortNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarAktualisierung As Date
    ''' <summary>
    ''' Until set, this holds the Date default of 1 January of year 1.
    ''' </summary>
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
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
            Return mvarLastUser
        End Get
        Set(value As Integer)
            mvarLastUser = value
        End Set
    End Property

#End Region


End Class
