''' <summary>
''' Wraps late-bound Excel workbook and worksheet calls so callers pass the workbook or sheet object
''' into each property or method. Cell positions move between A1-style address strings and
''' Structs.CellNumber values through the shared Functions helper: CellNumber2String builds an
''' address from a column and a row, and CellNumberStructure parses one back. Position lookups
''' (CellFind, RowsCount, MaxCell, MaxRow) return that structure, and the array members translate
''' between worksheet ranges and zero-based two-dimensional arrays.
''' </summary>
Public Class WorkSheet

    ''' <summary>
    ''' One Functions instance converts between column/row numbers and address strings for every
    ''' member of this class.
    ''' </summary>
    Dim F As New Functions

    ''' <summary>
    ''' As the default property, indexing an instance with a workbook gives that workbook's sheet
    ''' count.
    ''' </summary>
    Default ReadOnly Property Count(ByVal objWorkbook As Object) As Integer
        Get
            Return objWorkbook.Worksheets.Count
        End Get
    End Property

    ReadOnly Property CellFind(ByVal objWorkSheet As Object, ByVal SearchFor As Object) As Structs.CellNumber
        Get
            Dim Address As String = Nothing
            Dim xstruct As New Structs.CellNumber
            xstruct.ColumnNumber = 0
            xstruct.RowNumber = 0
            xstruct.ColumnString = Nothing
            xstruct.Range = Nothing
            ' Find gives Nothing when no cell holds the value; the empty structure is returned then.
            Dim Found As Object = objWorkSheet.Cells.Find(SearchFor)
            ' Line stays 0 on a miss, and the test below relies on that to skip filling the
            ' structure.
            Dim Line As Integer = If(Found Is Nothing, 0, Found.Row())
            If Line > 0 Then
                xstruct.RowNumber = Line
                ' The column comes from a second Find with the same argument, and the built
                ' address is parsed back so the returned structure is the one produced by
                ' CellNumberStructure.
                xstruct.ColumnNumber = objWorkSheet.Cells.Find(SearchFor).Column()
                Address = F.CellNumber2String(xstruct.ColumnNumber, xstruct.RowNumber)
                Address = F.CellNumber2String(xstruct.ColumnNumber, xstruct.RowNumber)
                xstruct = F.CellNumberStructure(Address)
            End If
            Return xstruct
        End Get
    End Property
    ''' <summary>
    ''' Starts at the sheet's last row in the given one-based column and follows End with the fixed
    ''' direction code. The row it reaches is returned together with that column.
    ''' </summary>
    ReadOnly Property RowsCount(ByVal objWorkSheet As Object, ByVal Column As Integer) As Structs.CellNumber
        Get
            Dim Line As Integer = objWorkSheet.Rows.Count
            Dim tmp As String = F.CellNumber2String(Column, objWorkSheet.Cells(Line, Column).End(-4162L).Row)
            Return F.CellNumberStructure(tmp)
        End Get
    End Property
    ''' <summary>
    ''' The used range's column count becomes the column number directly, so a used range spanning B
    ''' to D gives column 3 (C) on row 1.
    ''' </summary>
    ReadOnly Property MaxCell(ByVal objWorkSheet As Object) As Structs.CellNumber
        Get
            Dim Column As Integer = objWorkSheet.UsedRange.Columns.Count
            Dim tmp As String = F.CellNumber2String(Column, 1)
            Return F.CellNumberStructure(tmp)
        End Get
    End Property
    ''' <summary>
    ''' The used range's row count becomes the row number, with column 1, so rows 3 to 10 in use
    ''' give row 8.
    ''' </summary>
    ReadOnly Property MaxRow(ByVal objWorkSheet As Object) As Structs.CellNumber
        Get
            Dim Line As Integer = objWorkSheet.UsedRange.Rows.Count
            Dim tmp As String = F.CellNumber2String(1, Line)
            Return F.CellNumberStructure(tmp)
        End Get
    End Property

    ''' <summary>
    ''' Index follows the Worksheets collection, which Excel numbers from 1.
    ''' </summary>
    Function GetObject(ByVal objWorkbook As Object, ByVal Index As Integer) As Object
        Return objWorkbook.WorkSheets(Index)
    End Function
    Function GetObject(ByVal objWorkbook As Object, ByVal WorkSheetName As String) As Object
        Return objWorkbook.WorkSheets(WorkSheetName)
    End Function
    Function IndexOf(ByVal objWorkbook As Object, ByVal WorkSheetName As String) As Integer
        Return objWorkbook.WorkSheets(WorkSheetName).Index
    End Function

    ''' <summary>
    ''' Each pass inserts a whole row at atRow, so earlier insertions move down and RowsCount blank
    ''' rows end up starting at atRow. A count below 1 inserts nothing.
    ''' </summary>
    Sub InsertLines(ByVal objWorkSheet As Object, ByVal atRow As Integer, Optional ByVal RowsCount As Integer = 1)
        Dim AnchorCell As String = "A" & atRow.ToString
        Dim i As Integer
        For i = 1 To RowsCount
            objWorkSheet.Range(AnchorCell).EntireRow.Insert()
        Next
    End Sub
    ''' <summary>
    ''' mText is assigned as an R1C1 formula, so its references must use R1C1 notation.
    ''' </summary>
    Sub InsertFormula(ByVal objWorkSheet As Object, ByVal mRange As String, ByVal mText As String)
        objWorkSheet.Range(mRange).FormulaR1C1 = mText
    End Sub

    Property CellValue(ByVal objWorkSheet As Object, ByVal mCell As String) As Object
        Get
            Return objWorkSheet.Range(mCell).Value
        End Get
        Set(ByVal value As Object)
            objWorkSheet.Range(mCell).Value = value
        End Set
    End Property

    Sub CellsWidthOptimize(ByVal objWorkSheet As Object)

        objWorkSheet.Cells.Select()
        objWorkSheet.Columns.AutoFit()
        objWorkSheet.Range("A1").Select()

    End Sub

    WriteOnly Property RangeFontBold(ByVal objWorkSheet As Object, ByVal mRange As String) As Boolean
        Set(ByVal value As Boolean)
            objWorkSheet.Range(mRange).Font.Bold = value

        End Set
    End Property

    ''' <summary>
    ''' mRange goes to Columns, so it names columns such as "B:D" rather than cells.
    ''' </summary>
    Sub ColumnsFormatNumber(ByVal objWorkSheet As Object, ByVal mRange As String, ByVal mFormat As String)
        objWorkSheet.Columns(mRange).NumberFormat = mFormat
    End Sub
    Sub RangeFormatNumber(ByVal objWorkSheet As Object, ByVal mRange As String, ByVal mFormat As String)
        objWorkSheet.Range(mRange).NumberFormat = mFormat
    End Sub

    Sub RangeSelect(ByVal objWorkSheet As Object, ByVal mRange As String)
        objWorkSheet.Range(mRange).Select()
    End Sub
    Sub CellSelect(ByVal objWorkSheet As Object, ByVal mRange As String)
        objWorkSheet.Range(mRange).Select()
    End Sub

    ''' <summary>
    ''' A range containing a colon is used as given. Otherwise mRange is the top-left cell, and the
    ''' array's upper bounds are added to it. For example, a zero-based array with bounds (2,1) at
    ''' "B2" gives column 2+1 and row 2+2, so "B2:C4" covers exactly 3 rows by 2 columns.
    ''' </summary>
    Sub SetArray2Range(ByVal objWorkSheet As Object, ByVal mRange As String, ByVal sArray As Object)
        If mRange.IndexOf(":") >= 0 Then
            objWorkSheet.Range(mRange).Value = sArray
        Else
            Dim tmp As Structs.CellNumber = F.CellNumberStructure(mRange)
            tmp.ColumnNumber += sArray.GetUpperbound(1)
            tmp.RowNumber += sArray.GetUpperbound(0)
            mRange = mRange & ":" & F.CellNumber2String(tmp.ColumnNumber, tmp.RowNumber)
            objWorkSheet.Range(mRange).Value = sArray
        End If
    End Sub

    ''' <summary>
    ''' The range's value array has the same shape in the copy, but it is rebased to start at 0. For
    ''' example, A1:C2 arrives with bounds 1..2 and 1..3 and is returned as a 0..1 by 0..2 array.
    ''' </summary>
    ReadOnly Property GetArrayFromRange(ByVal objWorkSheet As Object, ByVal mRange As String) As Object
        Get
            Dim xArray As Object = objWorkSheet.Range(mRange).Value
            Dim xDimension0 As Object = xArray.GetUpperbound(0) - xArray.GetLowerbound(0)
            Dim xDimension1 As Object = xArray.GetUpperbound(1) - xArray.GetLowerbound(1)
            Dim xArrayOthers(xDimension0, xDimension1)
            Dim inDimension0, inDimension1 As Integer
            For inDimension0 = 0 To xDimension0
                For inDimension1 = 0 To xDimension1
                    xArrayOthers(inDimension0, inDimension1) = xArray(inDimension0 + xArray.GetLowerbound(0), inDimension1 + xArray.GetLowerbound(1))
                Next
            Next
            xArray = xArrayOthers
            Return xArray
        End Get
    End Property
    ''' <summary>
    ''' Dimension0 and Dimension1 are the result's upper bounds, counted from the start cell mRange.
    ''' For example, "A1" with 1 and 2 reads "A1:C2" into a 0..1 by 0..2 array.
    ''' </summary>
    ReadOnly Property GetArrayFromRange(ByVal objWorkSheet As Object, ByVal mRange As String, ByVal Dimension0 As Integer, ByVal Dimension1 As Integer) As Object
        Get
            Dim tmp As Structs.CellNumber = F.CellNumberStructure(mRange)
            tmp.ColumnNumber += Dimension1
            tmp.RowNumber += Dimension0
            mRange = mRange & ":" & F.CellNumber2String(tmp.ColumnNumber, tmp.RowNumber)
            Dim xArray As Object = objWorkSheet.Range(mRange).Value
            Dim xArrayOthers(Dimension0, Dimension1)
            Dim inDimension0, inDimension1 As Integer
            For inDimension0 = 0 To Dimension0
                For inDimension1 = 0 To Dimension1
                    xArrayOthers(inDimension0, inDimension1) = xArray(inDimension0 + xArray.GetLowerbound(0), inDimension1 + xArray.GetLowerbound(1))
                Next
            Next
            xArray = xArrayOthers
            Return xArray
        End Get
    End Property

    ''' <summary>
    ''' Reads or renames the sheet at the given collection index.
    ''' </summary>
    Property Name(ByVal objWorkbook As Object, ByVal Index As Integer) As String
        Get
            Return objWorkbook.WorkSheets(Index).Name
        End Get
        Set(ByVal value As String)
            objWorkbook.WorkSheets(Index).Name = value
        End Set
    End Property
    Sub SelectSheet(ByVal objWorkbook As Object, ByVal Index As Integer)
        objWorkbook.WorkSheets(Index).Select()
    End Sub
    Sub SelectSheet(ByVal objWorkbook As Object, ByVal Name As String)
        objWorkbook.WorkSheets(Name).Select()
    End Sub
    ''' <summary>
    ''' Deleting a sheet shifts the indexes of the sheets after it, so stored indexes are stale
    ''' afterwards.
    ''' </summary>
    Sub Delete(ByVal objWorkbook As Object, ByVal Index As Integer)
        objWorkbook.WorkSheets(Index).Delete()
    End Sub

End Class
