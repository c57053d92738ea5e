''' <summary>
''' Holds one position type: its code, an OhneGP flag, a display label and a print label.
''' clsKoPosTypen.Liste creates the instances and stores them keyed by PosTyp.
''' </summary>
Public Class clsPosTyp

    Private _PosTyp As String
    Private _OhneGP As Boolean
    Private _Bezeichnung As String
    Private _DruckBez As String

    ''' <summary>
    ''' Serves as the dictionary key in clsKoPosTypen; changing it after insertion does not move the
    ''' entry to a new key.
    ''' </summary>
    Public Property PosTyp() As String
        Get
            Return _PosTyp
        End Get
        Set(ByVal Value As String)
            _PosTyp = Value
        End Set
    End Property

    Public Property OhneGP() As Boolean
        Get
            Return _OhneGP
        End Get
        Set(ByVal Value As Boolean)
            _OhneGP = Value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(ByVal Value As String)
            _Bezeichnung = Value
        End Set
    End Property

    ''' <summary>
    ''' All four entries in clsKoPosTypen.Liste set this to an empty string.
    ''' </summary>
    Public Property DruckBez() As String
        Get
            Return _DruckBez
        End Get
        Set(ByVal Value As String)
            _DruckBez = Value
        End Set
    End Property

End Class
