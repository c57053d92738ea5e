''' <summary>
''' Pairs an ID and an estimation address with one referenced quantity value.
''' </summary>
Public Class clsQtyReference
    Property ID As Integer
    Property MasAdr As String
    Public Value As Double
End Class ' clsQtyReference
