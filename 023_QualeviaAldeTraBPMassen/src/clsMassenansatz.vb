''' <summary>
''' Pairs a cBaseTabMasHead, initially Nothing, with a read-only, initially empty list of
''' cBaseTabMassen items.
''' </summary>
Public Class clsMassenansatz
    Public Property BPMassenTabMasHead As cBaseTabMasHead = Nothing
    Public ReadOnly Property CollOfBPMassenTabMassen As New List(Of cBaseTabMassen)
End Class
