''' <summary>
''' Plain holder for one named variable: a display caption, its unit and a Decimal value that
''' frmAskForVar shows and writes back. The Decimal starts at 0, while the three strings start as
''' Nothing until a caller sets them.
''' </summary>
Public Class DBDVar

    Dim _name As String
    Dim _caption As String
    Dim _unit As String
    Dim _wert As Decimal

    Public Property Unit() As String
        Get
            Unit = _unit
        End Get
        Set(ByVal vData As String)
            _unit = vData
        End Set
    End Property
    Public Property Caption() As String
        Get
            Caption = _caption
        End Get
        Set(ByVal vData As String)
            _caption = vData
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = _name
        End Get
        Set(ByVal vData As String)
            _name = vData
        End Set
    End Property
    Public Property Wert() As Decimal
        Get
            Wert = _wert
        End Get
        Set(ByVal vData As Decimal)
            _wert = vData
        End Set
    End Property

End Class
