''' <summary>
''' Converts between a cell's column and row numbers and its A1 address.
''' </summary>
Public Class Functions

    ''' <summary>
    ''' The A1 address of a cell: (3, 2) gives "C2", (28, 1) gives "AB1".
    ''' </summary>
    Public Function CellNumber2String(ByVal ColumnNumber As Integer, ByVal RowNumber As Integer) As String
        Dim ColumnString As String = ""
        Do While ColumnNumber > 0
            ColumnString = Chr(Asc("A") + (ColumnNumber - 1) Mod 26) & ColumnString
            ColumnNumber = (ColumnNumber - 1) \ 26
        Loop
        Return ColumnString & RowNumber.ToString
    End Function

    ''' <summary>
    ''' A cell from its A1 address: "C2" gives column 3 ("C") and row 2.
    ''' </summary>
    Public Function CellNumberStructure(ByVal Cell As String) As Structs.CellNumber
        Dim xstruct As New Structs.CellNumber
        Dim Address As String = Cell.Replace("$", "").Trim.ToUpper
        Dim Letters As Integer = 0
        Do While Letters < Address.Length AndAlso Char.IsLetter(Address(Letters))
            xstruct.ColumnNumber = xstruct.ColumnNumber * 26 + Asc(Address(Letters)) - Asc("A") + 1
            Letters += 1
        Loop
        xstruct.ColumnString = Address.Substring(0, Letters)
        xstruct.RowNumber = CInt(Address.Substring(Letters))
        xstruct.Range = Address
        Return xstruct
    End Function
End Class
