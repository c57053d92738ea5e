Imports Qualevia.Allgemein.DB
''' <summary>
''' Record for one row of KPLPhase, kept in the same DPOOL.BP3DB file as the cost group headers.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseKPLPhase
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)             'wird aus dem WIN.INI geholt
    Const databaseName As String = "DPOOL.BP3DB"            'Name des Datenbankfiles
    Const tabName As String = "KPLPhase"                  'Name des Tabelle in der Datenbank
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

#Region "Properties Tabelle:KPLPhase"
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID As Integer                         'ID

    ''' <summary>
    ''' The default of 0 equals the Integer default, so an unset phase cannot be told apart from
    ''' phase 0.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)>
    Public Property Phase As Integer                      'Kostenplanungsphase

    <IsDBField(LenText:=255)>
    Public Property PhasenameKunde As String              'KPL-Phasenname (Kunde)

    <IsDBField(LenText:=255)>
    Public Property PhasenameStandard As String           'KPL-Phasenname (Standard)

    ''' <summary>
    ''' Nothing in this class stamps the date. Unless it is assigned, it stays at the minimum Date
    ''' value.
    ''' </summary>
    <IsDBField()>
    Public Property Aktualisierung As Date                'Datum letzter Veränderung

    <IsDBField(DefaultValue:=0)>
    Public Property LastUser As Integer                   'letzer Bearbeiter

#End Region 'Properties Tabelle:KPLPhase

End Class 'Tabelle:KPLPhase
