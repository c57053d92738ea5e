Imports System.IO
Imports NPOI.SS.UserModel
Imports Qualevia.AldeTra.BPExportPITFM.Excelpks
Imports Xunit

''' <summary>
''' The WorkSheet helper on workbooks of the spreadsheet program (its stand-in), as the exporter
''' calls it: the workbook it writes is saved, opened again and read back.
''' </summary>
Public Class WorkSheetTests
    ''' <summary>
    ''' Each test gets its own helper, spreadsheet program instance (late bound through COM) and
    ''' temporary file.
    ''' </summary>
    Private ReadOnly ws As New WorkSheet
    Private ReadOnly excel As Object = CreateObject("Excel.Application")
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xlsx")

    <Fact>
    Public Sub AWorkbookIsWrittenThroughTheHelperAndReadBack()
        Dim book As Object = excel.Workbooks.Add()
        ' A new workbook has three sheets here; after the third is deleted, two remain.
        Assert.Equal(3, ws(book))
        ws.Name(book, 2) = "Kosten"
        ws.Delete(book, 3)
        Assert.Equal(2, ws.IndexOf(book, "Kosten"))
        ws.SelectSheet(book, "Kosten")
        Dim sheet As Object = ws.GetObject(book, "Kosten")
        ' A start cell is grown to the array's size.
        ws.SetArray2Range(sheet, "A1", New Object(,) {{"KG", "Bezeichnung", "Betrag"}, {"300", "Baukonstruktion", 125000.5}, {"400", "Technische Anlagen", 48250}})
        ws.RangeFontBold(sheet, "A1:C1") = True
        ' Two rows are inserted at row 2, which moves the 300 and 400 rows from rows 2–3 down to
        ' rows 4–5, so A2:C3 is free for the 100 and 200 rows.
        ws.InsertLines(sheet, 2, 2)
        ws.SetArray2Range(sheet, "A2:C3", New Object(,) {{"100", "Grundstück", 1000}, {"200", "Herrichten", 8000}})
        ws.CellValue(sheet, "B6") = "Summe"
        ' In R1C1 notation R2C is row 2 of this column and R[-1]C the row above, so C6 sums C2:C5:
        ' 1000 + 8000 + 125000.5 + 48250 = 182250.5.
        ws.InsertFormula(sheet, "C6", "=SUM(R2C:R[-1]C)")
        ws.ColumnsFormatNumber(sheet, "C:C", "#,##0.00")
        ws.RangeFormatNumber(sheet, "A2:A5", "@")
        ws.CellsWidthOptimize(sheet)
        ws.CellSelect(sheet, "B6")
        book.SaveAs(file)
        book.Close()

        ' Reopening the saved file checks what was saved, not what stays in memory.
        book = excel.Workbooks.Open(file)
        Assert.Equal(2, ws(book))
        Assert.Equal({"Tabelle1", "Kosten"}, {ws.Name(book, 1), ws.Name(book, 2)})
        sheet = ws.GetObject(book, 2)
        Dim found As Structs.CellNumber = ws.CellFind(sheet, "Summe")
        Assert.Equal({"B6", "B", "2", "6"}, {found.Range, found.ColumnString, CStr(found.ColumnNumber), CStr(found.RowNumber)})
        Assert.Equal(182250.5, ws.CellValue(sheet, "C6"))
        ' The last filled cell of column 1 is A5; A6 is empty, since "Summe" stands in B6.
        Assert.Equal("A5", ws.RowsCount(sheet, 1).Range)
        Assert.Equal("C1", ws.MaxCell(sheet).Range)
        Assert.Equal("A6", ws.MaxRow(sheet).Range)
        Assert.Equal({"100", "Grundstück", "1000", "200", "Herrichten", "8000", "300", "Baukonstruktion", "125000,5"},
                     CType(ws.GetArrayFromRange(sheet, "A2:C4"), Object(,)).Cast(Of Object).Select(Function(v) CStr(v)))
        ' From start cell A5, the extents 0 and 2 give a one-row, three-column array, so its upper
        ' bounds are 0 and 2.
        Dim last As Object(,) = ws.GetArrayFromRange(sheet, "A5", 0, 2)
        Assert.Equal({0, 2}, {last.GetUpperBound(0), last.GetUpperBound(1)})
        Assert.Equal("Technische Anlagen", last(0, 1))
        ' The program is quit before the file is read with NPOI.
        excel.Quit()

        ' The formats, as the file holds them.
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Dim savedBook As IWorkbook = WorkbookFactory.Create(stream)
            ' The index is zero-based: 1 is "Kosten", the sheet selected before saving.
            Assert.Equal(1, savedBook.ActiveSheetIndex)
            Dim saved As ISheet = savedBook.GetSheetAt(1)
            ' Row and column are zero-based: (0, 2) is C1, (5, 2) is C6 and (1, 0) is A2.
            Dim style = Function(r As Integer, c As Integer) saved.GetRow(r).GetCell(c).CellStyle
            Assert.True(style(0, 2).GetFont(saved.Workbook).IsBold)
            Assert.Equal("#,##0.00", style(0, 2).GetDataFormatString())
            Assert.False(style(5, 2).GetFont(saved.Workbook).IsBold)
            Assert.Equal("#,##0.00", style(5, 2).GetDataFormatString())
            Assert.Equal("@", style(1, 0).GetDataFormatString())
            Assert.True(saved.GetColumnWidth(1) > saved.GetColumnWidth(0))
            ' The file holds the formula in A1 notation: the absolute R2 becomes C$2 and the
            ' relative R[-1] becomes C5.
            Assert.Equal("SUM(C$2:C5)", saved.GetRow(5).GetCell(2).CellFormula)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub CellFindGivesAnEmptyCellWhenNoCellHoldsTheValue()
        Dim sheet As Object = ws.GetObject(excel.Workbooks.Add(), 1)
        ws.CellValue(sheet, "A1") = "Kosten"
        Dim found As Structs.CellNumber = ws.CellFind(sheet, "Summe")
        ' When no cell holds the value, the result has row and column 0 and no range.
        Assert.Equal(0, found.RowNumber)
        Assert.Equal(0, found.ColumnNumber)
        Assert.Null(found.Range)
        excel.Quit()
    End Sub
End Class
