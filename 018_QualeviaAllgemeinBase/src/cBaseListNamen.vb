Imports Qualevia.Allgemein.DB
''' <summary>
''' Record for one print list in ListNamen. It shares DATDRUCK.BP3DB with ListHeader.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseListNamen
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)             'wird aus dem WIN.INI geholt
    Const databaseName As String = "DATDRUCK.BP3DB"            'Name des Datenbankfiles
    Const tabName As String = "ListNamen"                  'Name des Tabelle in der Datenbank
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

#Region "Properties Tabelle:ListNamen"
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=60)>
    Public Property ListName As String                    'Name der Drucklisten

    <IsDBField(LenText:=255)>
    Public Property Beschreibung As String                'Beschreibung der Drucklisten

    ''' <summary>
    ''' IstVorlage, locked and IstSystem are all Short flags. VB converts True to -1, so test for
    ''' nonzero rather than for 1.
    ''' </summary>
    <IsDBField()>
    Public Property IstVorlage As Short                   'Drucklistenvorlage- Wenn True, schreibgeschützt

    ''' <summary>
    ''' ListName and ListId are both marked as secondary key, and both are required.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property ListId As Integer                     'Identifikationsnummer des Drucklisten-Types

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property Id As Integer                         'Identifikationsnummer

    <IsDBField()>
    Public Property locked As Short                       'Wenn True, verriegelt, keine Veränderung möglich

    <IsDBField()>
    Public Property IstSystem As Short                    'Systemdruckliste (Veränderung noch möglich)

    ''' <summary>
    ''' Unlike every other text field in this class, this one has no LenText.
    ''' </summary>
    <IsDBField()>
    Public Property SQLString As String                   'SQLString für Druckliste

#End Region 'Properties Tabelle:ListNamen

End Class 'Tabelle:ListNamen
