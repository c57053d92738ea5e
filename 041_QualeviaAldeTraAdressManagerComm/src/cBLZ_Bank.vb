''' <summary>
''' This class inherits the change events, but none of its setters raise them, so bound views
''' are not told about edits.
''' </summary>
Public Class cBLZ_Bank
    Inherits BindingObjectBase

    Private _Bank As String
    Private _BLZ As String
    Private _BIC As String
    Private _Bezeichnung As String
    Private _PLZ As String
    Private _Ort As String

    ''' <summary>
    ''' The parameter order is Bank, BLZ, BIC, PLZ, Ort, Bezeichnung, which is not the field
    ''' order, so positional callers must follow this signature. There is no parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal parBank As String, ByVal parBLZ As String, ByVal parBIC As String, ByVal parPLZ As String, ByVal parOrt As String, ByVal parBezeichnung As String)
        _Bank = parBank
        _BLZ = parBLZ
        _BIC = parBIC
        _Bezeichnung = parBezeichnung
        _PLZ = parPLZ
        _Ort = parOrt
    End Sub

    Public Property Bank() As String
        Get
            Return _Bank
        End Get
        Set(ByVal value As String)
            _Bank = value
        End Set
    End Property

    Public Property BLZ() As String
        Get
            Return _BLZ
        End Get
        Set(ByVal value As String)
            _BLZ = value
        End Set
    End Property

    Public Property BIC() As String
        Get
            Return _BIC
        End Get
        Set(ByVal value As String)
            _BIC = value
        End Set
    End Property

    Public Property PLZ() As String
        Get
            Return _PLZ
        End Get
        Set(ByVal value As String)
            _PLZ = value
        End Set
    End Property

    Public Property Ort() As String
        Get
            Return _Ort
        End Get
        Set(ByVal value As String)
            _Ort = value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(ByVal value As String)
            _Bezeichnung = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Joins the fields with three spaces, giving "BLZ   Bank   BIC". A field that is
        ' Nothing comes out as empty text, for example "12345678      ".
        Return _BLZ & "   " & _Bank & "   " & _BIC
    End Function

End Class
