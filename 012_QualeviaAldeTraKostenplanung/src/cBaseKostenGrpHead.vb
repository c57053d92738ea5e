Imports Qualevia.Allgemein.DB
''' <summary>
''' Record for one row of the KostenGrpHead table in DPOOL.BP3DB. Each IsDBField attribute carries
''' that column's key, length and required rules.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseKostenGrpHead
    Inherits SingleDBObj

    ''' <summary>
    ''' Shared, so the SYSTEM directory is read once, when the class is first used. Later INI edits
    ''' do not reach new instances.
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)             'wird aus dem WIN.INI geholt
    Const databaseName As String = "DPOOL.BP3DB"            'Name des Datenbankfiles
    Const tabName As String = "KostenGrpHead"                  'Name des Tabelle in der Datenbank
    ''' <summary>
    ''' Plain concatenation adds no separator, so the directory value must already end with one.
    ''' </summary>
    Dim mvarFullDatabaseName As String = _WinPfad & databaseName  'volles Datenbankfile (mit Pfad) 

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' Only this instance's path changes. The shared directory and other instances keep
            ' theirs.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
                ' Falls der Verbindungsstring woanders als in der INI-Datei angegeben werden soll,
                ' kann einfach eine neue Verbindung erstellt werden, wenn der DB Name gesetzt wird.
            End If
        End Set
    End Property

#Region "Properties Tabelle:KostenGrpHead"
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID As Integer                         'ID

    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)>
    Public Property Name As String                        'KGH-Name

    <IsDBField(LenText:=255)>
    Public Property Bezeichnung As String                 'KGH-Bezeichnung

    <IsDBField()>
    Public Property StrukTiefe As Integer                 'Struktiefe der Kostengruppe

    <IsDBField()>
    Public Property VonKunde As Boolean                   'True- von Kunde (ReadOnly)

    <IsDBField()>
    Public Property Aktualisierung As Date                'Datum letzter Veränderung

    <IsDBField()>
    Public Property LastUser As Integer                   'letzer Bearbeiter

    <IsDBField(LenText:=20)>
    Public Property ProjektSpezialKG As String            'True- Projektspezifische Kostengruppe(ReadWrite)

    <IsDBField(LenText:=3)>
    Public Property KostenGrpHead_Coop As String          'Kopplung an getrennte Texte (Kunde, Stadt,...)

    Private mvarSeparator As String

    <IsDBField(LenText:=1)>
    Public Property Separator As String
        Get
            ' Callers never get Nothing here. An unset separator reads as an empty string, which
            ' is then kept in the field.
            If mvarSeparator Is Nothing Then
                mvarSeparator = ""
            End If
            Return mvarSeparator
        End Get
        Set(ByVal value As String)
            mvarSeparator = value
        End Set
    End Property

#End Region 'Properties Tabelle:KostenGrpHead

End Class 'Tabelle:KostenGrpHead
