' Maps rows of the Elkat_Header table in ELKAT.BP3DB to typed objects for the SingleDBObj base
' class. It follows the same path and table-name pattern as the element and contents classes that
' use that file. Its columns hold an integer KopfTextID, a Short lock flag, a 20-character
' VersionsNr, a 3-character EleWaehrung, and the Aktualisierung, LastUser and VID columns shared
' with those tables.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseElkat_Header
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    '           ========== Datenbankbezogende Programmteile

    '           Datenbankbezogene Konstanten
    Private Shared _WinPfad As String = WinPfad("ELEMENTE", False)

    Private Const databaseName As String = "ELKAT.BP3DB"
    Private Const tabName As String = "Elkat_Header"

    '           Datenbankbezogene Variablen
    Private mvarFullDatabaseName As String

    '           Konstruktor der Klasse
    '           ----------------------
    Public Sub New()
        ' Shared prefix plus file name, joined with no separator; the prefix is fixed once for the
        ' type.
        mvarFullDatabaseName = _WinPfad + databaseName
    End Sub


    '           Abstrakte Eigenschaften, die implementiert werden müssen!
    '           ---------------------------------------------------------
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' A changed path applies to this instance only.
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
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> _
    Public Property ID() As Integer

    <IsDBField()> _
    Public Property KopfTextID() As Integer

    ''' <summary>
    ''' Short here, as in Elkat_Elemente.
    ''' </summary>
    <IsDBField()> _
    Public Property SatzLockKZ() As Short

    <IsDBField(LenText:=20)> _
    Public Property VersionsNr() As String

    <IsDBField(LenText:=3)> _
    Public Property EleWaehrung() As String

    <IsDBField()> _
    Public Property Aktualisierung() As Date

    <IsDBField()> _
    Public Property LastUser() As Integer

    <IsDBField()> _
    Public Property VID() As Integer
End Class
