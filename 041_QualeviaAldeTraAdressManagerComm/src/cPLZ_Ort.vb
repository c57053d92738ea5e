''' <summary>
''' Holds a postal code and a place name for binding. ToString puts the postal code, three spaces
''' and the place, for example "80331   Muenchen". Setting ort or plz raises no change notification.
''' </summary>
Public Class cPLZ_Ort
  Inherits Common.BindingObjectBase

  Private _ort As String
  Private _plz As String

  Public Sub New(ByVal parOrt As String, ByVal parPLZ As String)
    MyBase.New()
    _ort = parOrt
    _plz = parPLZ
  End Sub

  Public Property ort As String
    Get
      Return Me._ort
    End Get
    Set(ByVal value As String)
      _ort = value
    End Set
  End Property

  Public Property plz As String
    Get
      Return Me._plz
    End Get
    Set(ByVal value As String)
      _plz = value
    End Set
  End Property

  Public Overrides Function ToString() As String
    Return Me._plz & "   " & Me._ort
  End Function
End Class
