' Example host of 020_bpX31Converter: converts a DA11 quantity file into GAEB X31, as the outside caller would.
' Usage: bpX31Converter.Example.exe <DA11 file> <X31 file>
Module Program
    Function Main(args As String()) As Integer
        Dim converter As New bp_X31Converter.ReadDA11
        If Not converter.Convert(args(0), args(1)) Then
            Console.WriteLine("conversion failed")
            Return 1
        End If
        Console.WriteLine("written to " & args(1))
        Return 0
    End Function
End Module
