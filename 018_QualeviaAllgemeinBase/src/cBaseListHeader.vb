Imports Qualevia.Allgemein.DB
''' <summary>
''' Record for one print list type in ListHeader, stored in DATDRUCK.BP3DB.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseListHeader
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)             'wird aus dem WIN.INI geholt
    Const databaseName As String = "DATDRUCK.BP3DB"            'Name des Datenbankfiles
    Const tabName As String = "ListHeader"                  'Name des Tabelle in der Datenbank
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

#Region "Properties Tabelle:ListHeader"
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)>
    Public Property ListTyp As String                     'Name des Drucklisten-Types

    <IsDBField(LenText:=50)>
    Public Property Beschreibung As String                'Beschreibung des Drucklisten-Types

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID As Integer                         'Identifikationsnummer

    ''' <summary>
    ''' This flag is a Short, not a Boolean. VB converts True to -1, so test for nonzero rather than
    ''' for 1.
    ''' </summary>
    <IsDBField()>
    Public Property AnzeigenbeiAuswahl As Short           'zeigt, ob Type in DruckTypSelect angeführt wird (std: True)

    ''' <summary>
    ''' Single keeps only about 7 significant digits. For example, 12345678.9 is stored as 12345679.
    ''' </summary>
    <IsDBField()>
    Public Property Version As Single                     'Versionsnummer mit letztem Änderungsdatum

#End Region 'Properties Tabelle:ListHeader

End Class 'Tabelle:ListHeader
