''' <summary>
''' Pairs a character string with the font it is drawn in. Equals counts two symbols as equal only
''' when both the font name and the character match under VB string comparison, so the same
''' character in two different fonts gives two different symbols.
''' </summary>
Friend Class ClassSymbol
    Implements IEquatable(Of ClassSymbol)
    Dim _FontName As String
    Dim _Character As String
    Public Property FontName As String
        Get
            Return _FontName
        End Get
        Set(value As String)
            _FontName = value
        End Set
    End Property
    Public Property Character As String
        Get
            Return _Character
        End Get
        Set(value As String)
            _Character = value
        End Set
    End Property
    Public Sub New()

    End Sub
    Public Sub New(Ch As String, Font As String)
        _FontName = Font
        _Character = Ch
    End Sub
    Public Overloads Function Equals(ByVal other As ClassSymbol) As Boolean Implements System.IEquatable(Of ClassSymbol).Equals
        If (Me.FontName = other.FontName) And (Me.Character = other.Character) Then Return True
        Return False
    End Function
End Class
