' Maps the file extensions in a file dialog filter string to their positions in it. It also builds
' a filter string with an extra first entry that covers every extension found. The constructor
' parses the filter once, and GetFilterIndex and GetFiltersPlusAll both read the resulting
' dictionary.
Imports System.Text.RegularExpressions

Friend Class ClassImageFilterIndexTx
    Dim _Filters As String
    Dim _FilterCollection As Dictionary(Of String, Integer)
    Public Sub New(Filters As String)
        _Filters = Filters
        _FilterCollection = New Dictionary(Of String, Integer)
        Dim mc As MatchCollection
        ' Any exception during parsing is caught and ignored, leaving the extensions that were
        ' added before it.
        Try
            ' "Bitmap|*.bmp|JPEG|*.jpg;*.jpeg" gives .bmp=1, .jpg=2, .jpeg=3, so patterns are
            ' counted, not filter entries. A repeated extension keeps the position where it
            ' first appears.
            mc = Regex.Matches(Filters.ToLower, "\*(\.[a-z]+)")
            Dim idx As Integer = 1
            For Each match As Match In mc
                If Not _FilterCollection.ContainsKey(match.Groups(1).Value.ToLower()) Then
                    _FilterCollection.Add(match.Groups(1).Value.ToLower(), idx)
                End If
                idx += 1
            Next
        Catch Ex As Exception

        End Try

    End Sub
    Public Function GetFilterIndex(Suffix As String) As Integer
        ' The suffix must include its dot and is compared in lower case: with the sample filter,
        ' ".JPG" gives 2 and an unlisted ".gif" gives 0.
        If _FilterCollection.ContainsKey(Suffix.ToLower) Then
            Return _FilterCollection(Suffix.ToLower())
        Else
            Return 0
        End If
    End Function
    Public Function GetFiltersPlusAll() As String
        Dim AllString As String = "Alle unterstüzten Formate"
        Dim TotalString As String = ""
        For Each key As String In _FilterCollection.Keys
            If Not (TotalString = "") Then TotalString &= ";"
            TotalString &= "*" & key
        Next
        ' All collected extensions are joined into one pattern: ".bmp" and ".jpg" give "Alle
        ' unterstüzten Formate(*.bmp;*.jpg)|*.bmp;*.jpg|" followed by the original filters.
        AllString &= "(" & TotalString & ")|" & TotalString & "|" & _Filters
        Return AllString
    End Function
End Class
