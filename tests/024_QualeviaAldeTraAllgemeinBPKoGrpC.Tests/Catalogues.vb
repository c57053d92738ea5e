Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Xunit

''' <summary>
''' Cost-group catalogues as the user has them: Excel workbooks with number, description and VAT in
''' the columns A to C, and catalogues already in DPOOL.BP3DB.
''' </summary>
Friend Module Catalogues

    ''' <summary>A workbook (.xls or .xlsx by the name) with one sheet of rows "number|description|VAT" ("" leaves a row empty).</summary>
    Friend Function Workbook(name As String, sheetName As String, ParamArray rows() As String) As String
        Dim file As String = NewFile(name)
        Dim book As IWorkbook = If(name.EndsWith(".xls"), CType(New HSSFWorkbook(), IWorkbook), New XSSFWorkbook())
        Dim sheet As ISheet = book.CreateSheet(sheetName)
        For r As Integer = 0 To rows.Length - 1
            If rows(r) = "" Then Continue For
            Dim cells() As String = rows(r).Split("|"c)
            Dim row As IRow = sheet.CreateRow(r)
            row.CreateCell(0).SetCellValue(cells(0))
            row.CreateCell(1).SetCellValue(cells(1))
            If cells.Length > 2 Then row.CreateCell(2).SetCellValue(Double.Parse(cells(2), Globalization.CultureInfo.InvariantCulture))
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
        Return file
    End Function

    ''' <summary>A catalogue of the customer's (or a system catalogue) with details "number|description".</summary>
    Friend Sub Catalogue(name As String, vonKunde As Boolean, ParamArray details() As String)
        Dim head As New cKoKostenGrpHead With {.Name = name, .Bezeichnung = "Katalog " & name, .StrukTiefe = 3, .VonKunde = vonKunde}
        head.Speichern()
        For Each detail As String In details
            Dim d As New cKoKostenGrpDetail With {.HeadID = head.ID, .DINNummer = detail.Split("|"c)(0), .Bezeichnung = detail.Split("|"c)(1), .MWSt = 19}
            d.Speichern()
        Next
    End Sub

    ''' <summary>The details of a catalogue as "number|description|VAT", by number.</summary>
    Friend Function Details(name As String) As List(Of String)
        Dim head As New cKoKostenGrpHead With {.Name = name}
        head.Laden()
        Return head.KoKostenGrpDetailCol.Cast(Of cKoKostenGrpDetail)().Select(Function(d) d.DINNummer & "|" & d.Bezeichnung & "|" & d.MWSt).ToList()
    End Function

    ''' <summary>
    ''' Runs the job while the user's own Excel is open (a program named EXCEL, started before the
    ''' import), handing it a file that is no workbook, and checks that the job left that Excel open.
    ''' </summary>
    Friend Sub WhileTheUsersOwnExcelRuns(job As Action(Of String))
        Dim excel As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName, "EXCEL")
        File.Copy("/bin/sleep", excel)
        Dim notAWorkbook As String = excel & ".txt"
        File.WriteAllText(notAWorkbook, "keine Mappe")
        Using own As Process = Process.Start(excel, "120")
            Try
                job(notAWorkbook)
                Assert.False(own.HasExited)
            Finally
                If Not own.HasExited Then own.Kill()
            End Try
        End Using
    End Sub
End Module
