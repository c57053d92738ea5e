''' <summary>
''' Holds three ID and caption pairs, BSM, Lage and APR, as plain string properties, and the
''' ComClass attribute exposes them to COM clients. Each property only reads or writes its own
''' private field. Nothing validates a value or links an ID to its caption, and nothing is shared
''' between instances. Every field is Nothing until a caller assigns it, and callers may set and
''' read the six values in any order.
''' </summary>
<ComClass()> Public Class DBDAPR

#Region "Eigenschaften"

    Private _bSM_ID As String
    Public Property BSM_ID() As String
        Get
            BSM_ID = _bSM_ID
        End Get
        Set(ByVal value As String)
            _bSM_ID = value
        End Set
    End Property

    Private _lage_ID As String
    Public Property Lage_ID() As String
        Get
            Lage_ID = _lage_ID
        End Get
        Set(ByVal value As String)
            _lage_ID = value
        End Set
    End Property

    Private _aPR_ID As String
    Public Property APR_ID() As String
        Get
            APR_ID = _aPR_ID
        End Get
        Set(ByVal value As String)
            _aPR_ID = value
        End Set
    End Property


    Private _bSM_Caption As String
    Public Property BSM_Caption() As String
        Get
            BSM_Caption = _bSM_Caption
        End Get
        Set(ByVal value As String)
            _bSM_Caption = value
        End Set
    End Property

    Private _lage_Caption As String
    Public Property Lage_Caption() As String
        Get
            Lage_Caption = _lage_Caption
        End Get
        Set(ByVal value As String)
            _lage_Caption = value
        End Set
    End Property

    Private _aPR_Caption As String
    Public Property APR_Caption() As String
        Get
            APR_Caption = _aPR_Caption
        End Get
        Set(ByVal value As String)
            _aPR_Caption = value
        End Set
    End Property


#End Region

End Class
