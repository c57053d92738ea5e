' Example host of 040_STLK2STLB: converts an STLK file into an STLB file, as an outside caller would.
' Usage: STLK2STLB.Example.exe <stlk file> <output folder>
Module Program
    Function Main(args As String()) As Integer
        Dim converter As New STLK2STLB.STLK
        If Not converter.ReadFromStlk(args(0)) OrElse Not converter.CreateStlbFromStlk(args(0), args(1)) Then Return 1
        Console.WriteLine("written to " & args(1))
        Return 0
    End Function
End Module
