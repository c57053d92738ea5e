Imports bpEleKatbase.bpEleKat.ClassElementKatalog

Namespace bpEleKat
Public Class ClassElementSorterByNumber
    Implements IComparer(Of ClassContainer)
    ''' <summary>
    ''' Entries whose Item is neither a position nor a heading come first and are ordered by Nummer.
    ''' Positions and headings follow and are ordered among themselves by SortNumber. Nothing sorts
    ''' before every entry.
    ''' </summary>
    Public Function Compare(x As ClassContainer, y As ClassContainer) As Integer Implements IComparer(Of ClassContainer).Compare
        Dim tmp As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                ' If x is null and y is null, they're
                ' equal. 
                tmp = 0
            Else
                ' If x is null and y is not null, y
                ' is greater. 
                tmp = -1
            End If
        ElseIf y Is Nothing Then
            tmp = 1
        Else
            Dim xisNotPositionOrUeber = Not (TypeOf x.Item Is ClassInnerPosition Or TypeOf x.Item Is ClassInnerUeberschrift)
            Dim yisNotPositionOrUeber = Not (TypeOf y.Item Is ClassInnerPosition Or TypeOf y.Item Is ClassInnerUeberschrift)
            If xisNotPositionOrUeber And yisNotPositionOrUeber Then
                tmp = x.Nummer.CompareTo(y.Nummer)  ' wenn case kType, kElement oder kGruppe dann sortieren nach Nummer
            ElseIf Not xisNotPositionOrUeber And Not yisNotPositionOrUeber Then
                tmp = x.SortNumber.CompareTo(y.SortNumber) ' positionen am ende nach Sortnumber
            ElseIf xisNotPositionOrUeber Then
                tmp = -1
            ElseIf yisNotPositionOrUeber Then
                tmp = 1
            Else
                tmp = 0
            End If
        End If
        Return tmp
    End Function
End Class
End Namespace
