''' <summary>
''' Splits an element number into its first character (Grp) and the three characters after it
''' (LbNr), parsing again on every ElementNr assignment, and maps a group digit 0–9 to a
''' three-letter text source code.
''' </summary>
Public Class ClassSiradosNummer
  Private _grp As String
  Private _lbNr As String
  Private _elementNr As String


  ReadOnly Property Grp() As String
    Get
      Return _grp
    End Get
  End Property
  ReadOnly Property LbNr() As String
    Get
      Return _lbNr
    End Get
  End Property
  Property ElementNr() As String
    Get
      Return _elementNr
    End Get
    Set(value As String)
      _elementNr = value
      ParseNr()
    End Set
  End Property

  ReadOnly Property Textquelle() As String
    Get
      ' CInt throws when the group is empty or not a number.
      Select Case CInt(_grp)
        Case 0
          Return "ZTV"
        Case 1
          Return "HOC"
        Case 2
          Return "IND"
        Case 3
          Return "BAU"
        Case 4
          Return "DEN"
        Case 5
          Return "ASB"
        Case 6
          Return "TIE"
        Case 7
          Return "HAU"
        Case 8
          Return "BRA"
        Case 9
          Return "BRA"
        Case Else
          Return ""
      End Select
    End Get
  End Property

  Private Sub ParseNr()
    _grp = Left(_elementNr, 1)
    ' For example, "4123456" gives Grp "4" and LbNr "123"; shorter input gives shorter or empty
    ' parts.
    _lbNr = Mid(_elementNr, 2, 3)

  End Sub

  Public Sub New(ElementNummer As String)
    _elementNr = ElementNummer
    ParseNr()
  End Sub

End Class
