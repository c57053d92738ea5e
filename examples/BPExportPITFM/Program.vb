Imports Qualevia.AldeTra.BPExportPITFM.Excelpks

' Example host of 052_QualeviaAldeTraBPExportPITFMExce: does the exporter's part. It writes a cost
' list into a new workbook through the WorkSheet helper (sheet renamed, spare sheets deleted, bold
' head, values from an array, a sum formula in R1C1 notation, number format, fitted columns), saves
' it, opens it again and prints what it finds there.
' Usage: BPExportPITFM.Example.exe <xlsx file>
Module Program
    Function Main(args As String()) As Integer
        Dim ws As New WorkSheet
        Dim excel As Object = CreateObject("Excel.Application")
        Dim book As Object = excel.Workbooks.Add()
        ws.Name(book, 1) = "Kosten"
        While ws(book) > 1
            ws.Delete(book, 2)
        End While
        Dim sheet As Object = ws.GetObject(book, "Kosten")
        ws.SetArray2Range(sheet, "A1", New Object(,) {{"KG", "Bezeichnung", "Betrag"}, {"300", "Baukonstruktion", 125000.5}, {"400", "Technische Anlagen", 48250}})
        ws.RangeFontBold(sheet, "A1:C1") = True
        ws.InsertLines(sheet, 2)
        ws.CellValue(sheet, "A2") = "200"
        ws.CellValue(sheet, "B2") = "Herrichten"
        ws.CellValue(sheet, "C2") = 8000
        ws.CellValue(sheet, "B5") = "Summe"
        ws.InsertFormula(sheet, "C5", "=SUM(R2C:R[-1]C)")
        ws.ColumnsFormatNumber(sheet, "C:C", "#,##0.00")
        ws.CellsWidthOptimize(sheet)
        book.SaveAs(args(0))
        book.Close()

        book = excel.Workbooks.Open(args(0))
        sheet = ws.GetObject(book, 1)
        Dim total As Structs.CellNumber = ws.CellFind(sheet, "Summe")
        Console.WriteLine("sheets: " & ws(book) & " (" & ws.Name(book, 1) & ")")
        Console.WriteLine("last row of column A: " & ws.RowsCount(sheet, 1).Range)
        Console.WriteLine("'Summe' in " & total.Range & ", total " & ws.CellValue(sheet, "C" & total.RowNumber))
        Dim rows As Object = ws.GetArrayFromRange(sheet, "A2:C4")
        For r = 0 To rows.GetUpperBound(0)
            Console.WriteLine(rows(r, 0) & " | " & rows(r, 1) & " | " & rows(r, 2))
        Next
        excel.Quit()
        Return 0
    End Function
End Module
