''' <summary>
''' The structures of the Excel package.
''' </summary>
Public Module Structs

    ''' <summary>
    ''' One cell: its column and row numbers (from 1), its column letters and its A1 address.
    ''' </summary>
    Public Structure CellNumber
        Public ColumnNumber As Integer
        Public RowNumber As Integer
        Public ColumnString As String
        Public Range As String
    End Structure
End Module
