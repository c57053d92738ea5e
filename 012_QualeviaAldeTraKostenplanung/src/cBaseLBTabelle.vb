Imports Qualevia.Allgemein.DB
''' <summary>
''' Record for one row of LBTabelle, which lists the specification databases.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseLBTabelle
    Inherits SingleDBObj

    ''' <summary>
    ''' Reads the LB directory instead of SYSTEM, so LBINHALT.BP3DB can sit apart from the other
    ''' record files.
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("LB", False)             'wird aus dem WIN.INI geholt
    Const databaseName As String = "LBINHALT.BP3DB"            'Name des Datenbankfiles
    Const tabName As String = "LBTabelle"                  'Name des Tabelle in der Datenbank
    ''' <summary>
    ''' No separator is added between the directory and the file name.
    ''' </summary>
    Dim mvarFullDatabaseName As String = _WinPfad & databaseName  'volles Datenbankfile (mit Pfad) 

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
                ' Falls der Verbindungsstring woanders als in der INI-Datei angegeben werden soll,
                ' kann einfach eine neue Verbindung erstellt werden, wenn der DB Name gesetzt wird.
            End If
        End Set
    End Property

#Region "Properties Tabelle:LBTabelle"
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    ''' <summary>
    ''' The number is held as text of up to 3 characters, so values compare as strings. For example,
    ''' "10" sorts before "9".
    ''' </summary>
    <IsDBField(LenText:=3)>
    Public Property LBNummer As String                    '2,3-stellige Zahl zur Identifikation

    <IsDBField(LenText:=60)>
    Public Property Bezeichnung As String                 'Name der Leistungsbeschreibung

    <IsDBField(LenText:=3)>
    Public Property TextQuelle As String                  'wird nicht mehr benötigt

    ''' <summary>
    ''' DBName is the required lookup key and holds at most 8 characters.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=8)>
    Public Property DBName As String                      'Name der .mdb Datenbank

    <IsDBField(LenText:=10)>
    Public Property Dummy1 As String                      'not in use

    <IsDBField(LenText:=10)>
    Public Property Dummy2 As String                      'not in use

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID As Integer                         'Zähler

    <IsDBField(LenText:=4)>
    Public Property LbWaehrung As String                  'Währung der Datenbank (€/DM)

    <IsDBField()>
    Public Property bImportiert As Boolean                'importiert-KZ (momentan nicht in Verwendung)

    <IsDBField()>
    Public Property Aktualisierung As Date                'Datum der letzten Änderung

    <IsDBField()>
    Public Property LastUser As Integer                   's.o.  

    <IsDBField(LenText:=10)>
    Public Property DBVersion As String                   'Datenbankversion: 2k (std) oder _300


#End Region 'Properties Tabelle:LBTabelle
End Class 'Tabelle:LBTabelle
