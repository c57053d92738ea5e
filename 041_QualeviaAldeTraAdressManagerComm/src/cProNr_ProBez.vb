''' <summary>
'''     Beschreibt einen Eintrag aus dem ProjektStamm!
''' </summary>
Public Class cProNr_ProBez
    Inherits BindingObjectBase

    ''' <summary>
    '''     Eine Beschreibung von _ProjektNummer.
    ''' </summary>
    Private _ProjektNummer As String

    ''' <summary>
    '''     Eine Beschreibung von _ProjektBezeichnung.
    ''' </summary>
    Private _ProjektBezeichnung As String

    ''' <summary>
    '''     Eine Beschreibung von _ProjektID.
    ''' </summary>
    Private _ProjektID As String

    ''' <summary>
    '''     Eine Beschreibung von ProjektNummer.
    ''' </summary>
    Public Property ProjektNummer() As String
        Get
            Return _ProjektNummer
        End Get
        Set(ByVal value As String)
            ' Plain assignment with no change notification, unlike cZusAddress, so bound views are
            ' not told of the change.
            _ProjektNummer = value
        End Set
    End Property

    ''' <summary>
    '''     Eine Beschreibung von ProjektBezeichnung.
    ''' </summary>
    Public Property ProjektBezeichnung() As String
        Get
            Return _ProjektBezeichnung
        End Get
        Set(ByVal value As String)
            _ProjektBezeichnung = value
        End Set
    End Property

    ''' <summary>
    '''     Eine Beschreibung von ProjektID
    ''' </summary>
    Public Property ProjektID() As String
        Get
            Return _ProjektID
        End Get
        Set(ByVal value As String)
            _ProjektID = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Writes the fields directly, so building an entry raises no change events. ProjektID is kept
    ''' as text, not as a number.
    ''' </summary>
    Public Sub New(ByVal par_ProjektNummer As String, ByVal par_ProjektBezeichnung As String, ByVal par_ProjektID As String)
        _ProjektNummer = par_ProjektNummer
        _ProjektBezeichnung = par_ProjektBezeichnung
        _ProjektID = par_ProjektID
    End Sub

    ''' <summary>
    ''' List display text is the number, three spaces, then the description, e.g. "4711" and
    ''' "Rohbau" give "4711   Rohbau".
    ''' </summary>
    Overrides Function ToString() As String
        Return _ProjektNummer & "   " & _ProjektBezeichnung
    End Function
End Class
