' Maps rows of the ElementKatalog_Cache table to typed objects for the SingleDBObj base class. The
' table is kept in its own ELKAT_Net_Cache.BP3DB file instead of ELKAT.BP3DB. Each row holds an
' integer ID, a byte-array payload and a date.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseElkat_Cache
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    '           ========== Datenbankbezogende Programmteile

    '           Datenbankbezogene Konstanten
    Private Shared _WinPfad As String = WinPfad("ELEMENTE", False)

    Private Const databaseName As String = "ELKAT_Net_Cache.BP3DB"
    Private Const tabName As String = "ElementKatalog_Cache"

    '           Datenbankbezogene Variablen
    Private mvarFullDatabaseName As String

    '           Konstruktor der Klasse
    '           ----------------------
    Public Sub New()
        ' Same construction as the other tables: the shared prefix plus the file name, with no
        ' separator added between them.
        mvarFullDatabaseName = _WinPfad + databaseName
    End Sub


    '           Abstrakte Eigenschaften, die implementiert werden müssen!
    '           ---------------------------------------------------------
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    '           Eigenschaften
    '           =============
    <IsDBField(IsPrimeryKey:=True, IsSecondaryKey:=True, IsRequired:=True)> _
    Public Property ID() As Integer

    ''' <summary>
    ''' Stored as a BLOB; the auto-property holds the bytes as given and does no conversion of its
    ''' own.
    ''' </summary>
    <IsDBField(IsBLOB:=True)> _
    Public Property Cache() As Byte()

    <IsDBField()> _
    Public Property Aktualisierung() As Date
End Class
