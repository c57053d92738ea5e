Imports System.Text.RegularExpressions
''' <summary>
''' Maps the extensions (*.xxx) of a file dialog filter string to an index, counted in order of occurrence.
''' </summary>
Friend Class ClassImageFilterIndexTx
    Private _Filters As String
    Private _FilterCollection As Dictionary(Of String, Integer)

    Public Sub New(ByVal Filters As String)
        _Filters = Filters
        _FilterCollection = New Dictionary(Of String, Integer)
        Try
            ' Only letters a–z after "*." are captured, so "*.mp3" yields ".mp" and "*.*" yields
            ' nothing. Indices start at 1.
            Dim FilterColl = Regex.Matches(Filters.ToLower, "\*(\.[a-z]+)")
            Dim counter As Integer = 1
            For Each item As Match In FilterColl
                ' A duplicate extension keeps the number of its first occurrence.
                If Not _FilterCollection.ContainsKey(item.Groups(1).Value.ToLower) Then
                    _FilterCollection.Add(item.Groups(1).Value.ToLower, counter)
                End If
                counter += 1
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Get suffix and return index pointing to the first extension occurence
    ''' </summary>
    Public Function GetFilterIndex(ByVal Suffix As String) As Integer
        If _FilterCollection.ContainsKey(Suffix.ToLower)
            Return _FilterCollection(Suffix.ToLower)
        Else
            ' Suffix must include the dot, e.g. ".png". Unknown suffixes give 0.
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Prepend source with an entry for all supported formats; return as string
    ''' </summary>
    Public Function GetFiltersPlusAll() As String
        Dim retVal As String = "Alle unterstüzten Formate"  ' Alle_unterstützten_Formate Then auch im object BPhe.BPDXkey eintragen und unten die Auswertung dazu
        Dim s As String=""
        For Each Name In _FilterCollection.Keys
            if s<>"" Then s &=";"
            s &= "*" & Name
        Next
        ' For example, keys ".png" and ".jpg" give "Alle unterstüzten
        ' Formate(*.png;*.jpg)|*.png;*.jpg|" followed by the original filters.
        retVal &= "(" & s & ")|" & s & "|"
        retVal &= _Filters
        Return retVal
    End Function
End Class
