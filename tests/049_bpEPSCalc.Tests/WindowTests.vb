Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.C1Excel
Imports Xunit

''' <summary>
''' The comparison of the example host: two positions of three bidders with their total, net, VAT
''' and gross sums, the mean price and the ideal (cheapest) price.
''' </summary>
Public Class WindowTests

    <Fact>
    Public Sub ShowsTheBiddersWithCalculatedSumsAndColours()
        Using cmp As New Comparison()
            ' The heading row has no NachtragKz.
            Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(cmp.Param.DataDBName, "UPDATE TabEPS SET NachtragKz = NULL WHERE ID = 1")
            cmp.Open()
            cmp.OnForm(Sub()
                           Dim g = cmp.Grid
                           ' One column block per bidder, the mean and the ideal price after them.
                           Assert.StartsWith("Bau Meier (1.)", CStr(g(0, g.Cols("F3").Index)))
                           Assert.StartsWith("Schulz GmbH (3.)", CStr(g(0, g.Cols("F13").Index)))
                           Assert.StartsWith("Mittelpreis", CStr(g(0, g.Cols("F18").Index)))
                           Assert.StartsWith("Idealbieter", CStr(g(0, g.Cols("F23").Index)))

                           ' Rows 2 and 3 are the positions, 4 their total, 5 to 7 net, VAT and gross.
                           Assert.Equal({"1250", "600", "1850", "1850", "351,5", "2201,5"}, Texts(g, "F3"))
                           Assert.Equal({"1500", "700", "2200", "2200", "418", "2618"}, Texts(g, "F13"))
                           ' The ideal price takes the cheapest offer of each position, the mean their average.
                           Assert.Equal("125", CStr(g(2, g.Cols("F21").Index)))
                           Assert.Equal({"1250", "560", "1810", "1810", "343,9", "2153,9"}, Texts(g, "F23"))
                           Assert.Equal({"1383,33", "620", "2003,33", "2003,33"}, Texts(g, "F18").Take(4))
                           ' In percent of the cheapest, from the differences the host gives.
                           Assert.Equal("107,14", CStr(g(3, g.Cols("F4").Index)))
                           Assert.Equal("112", CStr(g(2, g.Cols("F9").Index)))
                           Assert.Equal("118,92", CStr(g(4, g.Cols("F14").Index)))
                           ' The functions in the templates are resolved once all rows are there.
                           Assert.DoesNotContain("[", g.Formula(2, g.Cols("F23").Index))
                           Assert.Equal("=ROUND(SUM(H_01_" & g.Cols("F3").Index & "),2)", g.Formula(4, g.Cols("F3").Index))

                           ' Cheapest yellow, highest blue, the heading row in the hierarchy style.
                           Assert.Equal(Drawing.Color.Yellow.ToArgb(), g.GetCellStyle(2, g.Cols("F3").Index).BackColor.ToArgb())
                           Assert.Equal(Drawing.Color.Yellow.ToArgb(), g.GetCellStyle(3, g.Cols("F8").Index).BackColor.ToArgb())
                           Assert.Equal(Drawing.Color.Blue.ToArgb(), g.GetCellStyle(2, g.Cols("F13").Index).BackColor.ToArgb())
                           Assert.Equal("Bkdn", g.GetCellStyle(1, 2).Name)
                           Assert.True(g.GetCellStyle(1, 2).Font.Bold)
                           Assert.Equal("", CStr(g(1, g.Cols("NachtragKz").Index)))
                       End Sub)
        End Using
    End Sub

    Private Shared Function Texts(g As bp_FlexCalcGrid.FlexCalcGrid, field As String) As String()
        Dim col As Integer = g.Cols(field).Index
        Return Enumerable.Range(2, 6).Select(Function(r) CStr(g(r, col))).ToArray()
    End Function

    <Fact>
    Public Sub EditingASurchargeRecalculatesTheDependentCells()
        Using cmp As New Comparison()
            cmp.Open()
            cmp.OnForm(Sub()
                           Dim g = cmp.Grid
                           ' A price that is there can't be overwritten.
                           Assert.False(g.StartEditing(2, g.Cols("F1").Index))

                           Assert.True(g.StartEditing(2, g.Cols("F2").Index))
                           g.Editor.Text = "10"
                           Assert.True(g.FinishEditing())

                           ' EP 125 plus 10 % makes the position 1375, its total 1975, gross 2350.25.
                           Assert.Equal("137,5", CStr(g(2, g.Cols("EpZu5").Index)))
                           Assert.Equal({"1375", "600", "1975", "1975", "375,25", "2350,25"}, Texts(g, "F3"))
                           ' The ideal price follows: still the cheapest offer of each position.
                           Assert.Equal({"1375", "560", "1935"}, Texts(g, "F23").Take(3))
                           Assert.Equal("142,5", CStr(g(2, g.Cols("F16").Index)))
                           ' The formula bar shows the formula of the current cell.
                           g.Select(4, g.Cols("F3").Index)
                           Assert.Equal("=ROUND(SUM(H_01_" & g.Cols("F3").Index & "),2)", cmp.Form.C1TextBoxCellValue.Text)
                       End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub EditingAPriceRecalculatesTheDeviations()
        Using cmp As New Comparison()
            cmp.Open()
            cmp.OnForm(Sub()
                           Dim g = cmp.Grid
                           Assert.True(g.StartEditing(2, g.Cols("F2").Index))
                           g.Editor.Text = "10"
                           Assert.True(g.FinishEditing())

                           ' Bau Meier's position costs 1375 now, the cheapest: Huber's 1400 lies 25
                           ' above it, Schulz's 1500 125; the cheapest shows none.
                           Assert.Equal("25", CStr(g(2, g.Cols("F10").Index)))
                           Assert.Equal("125", CStr(g(2, g.Cols("F15").Index)))
                           Assert.Equal("", CStr(g(2, g.Cols("F5").Index)))
                       End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ExportsFromTheRibbonAndOpensTheFileAgain()
        Using cmp As New Comparison(Sub(p) p.bLockExcelSheet = True)
            cmp.Open()
            Dim gbCol As Integer = cmp.OnForm(Function() cmp.Grid.Cols("F3").Index)

            ' .xlsx, locked, with the formulas.
            Dim xlsx As String = Path.Combine(cmp.Folder, "Vergleich.xlsx")
            cmp.Click("RibbonExportExcelAs")
            cmp.Answer(Comparison.FileChoice(xlsx, 0))
            Assert.Equal("Möchten Sie, dass Excel mit der eben erzeugten Datei gestartet wird?", cmp.Answer(Comparison.Result(DialogResult.No)))
            Dim book As New C1XLBook
            book.Load(xlsx)
            Assert.True(book.Sheets(0).Locked)
            Assert.Equal(1850.0, book.Sheets(0)(4, gbCol).Value)
            Assert.Equal("ROUND(SUM(H_01_" & gbCol & "),2)", book.Sheets(0)(4, gbCol).Formula)
            Assert.NotNull(book.NamedRanges("GB_2"))

            ' .xls from the file menu.
            Dim xls As String = Path.Combine(cmp.Folder, "Vergleich.xls")
            cmp.Click("RibbonFileMenuExportExcelAs", menuName:="RibbonApplicationMenu1")
            cmp.Answer(Comparison.FileChoice(xls, 1))
            cmp.Answer(Comparison.Result(DialogResult.No))
            book.Load(xls)
            Assert.Equal(2201.5, book.Sheets(0)(7, gbCol).Value)
            Assert.StartsWith("Bau Meier (1.)", CStr(book.Sheets(0)(0, gbCol).Value))
        End Using
    End Sub

    <Fact>
    Public Sub ExportsWithoutShowingTheWindow()
        Using cmp As New Comparison(Sub(p)
                                        p.bDontShowGrid = True
                                        p.bExcelWithFormula = False
                                    End Sub)
            cmp.Open(AWait:=False)
            Dim xlsx As String = Path.Combine(cmp.Folder, "Ohne Fenster.xlsx")
            cmp.Answer(Comparison.FileChoice(xlsx, 0))
            ' The file is then opened without asking; where nothing opens Excel files, a message says so.
            cmp.AnswerUntilClosed(DialogResult.OK)
            Assert.False(cmp.WindowShown)

            Dim book As New C1XLBook
            book.Load(xlsx)
            Dim totals = Enumerable.Range(0, book.Sheets(0).Columns.Count).Select(Function(c) Convert.ToString(book.Sheets(0)(4, c).Value)).ToList()
            Assert.Equal({"1850", "1960", "2200"}, totals.Where(Function(t) t = "1850" OrElse t = "1960" OrElse t = "2200"))
        End Using
    End Sub

    <Fact>
    Public Sub OpensAnExcelAndACsvFileIntoTheGrid()
        Using cmp As New Comparison()
            Dim xlsx As String = Path.Combine(cmp.Folder, "Aufmass.xlsx")
            Dim book As New C1XLBook
            Dim sheet = book.Sheets(0)
            sheet(0, 0).Value = "Menge"
            sheet(0, 1).Value = "Preis"
            sheet(1, 0).Value = 4.0
            sheet(1, 1).Value = 2.5
            sheet(2, 1).Formula = "A2*B2"
            book.Save(xlsx, FileFormat.OpenXml)
            Dim csv As String = Path.Combine(cmp.Folder, "Liste.csv")
            Dim sep As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
            File.WriteAllText(csv, "Pos" & sep & "Text" & vbCrLf & "1" & sep & "Beton" & vbCrLf & "=A2+1" & sep & "Stahl" & vbCrLf)
            cmp.Open()

            cmp.Click("RibbonFileMenuOpen", menuName:="RibbonApplicationMenu1")
            cmp.Answer(Comparison.FileChoice(xlsx, 0))
            cmp.OnForm(Sub()
                           Dim g = cmp.Grid
                           Assert.Equal("Preis", CStr(g(0, 1)))
                           Assert.Equal("10", Convert.ToString(g(2, 1)))
                           Assert.Equal("=A2*B2", g.Formula(2, 1))
                       End Sub)

            cmp.Click("RibbonFileMenuOpen", menuName:="RibbonApplicationMenu1")
            cmp.Answer(Comparison.FileChoice(csv, 2))
            cmp.OnForm(Sub()
                           Dim g = cmp.Grid
                           Assert.Equal("Stahl", CStr(g(2, 1)))
                           Assert.Equal("2", Convert.ToString(g(2, 0)))
                       End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub FindsTextsByQuickSearchAgainAndByTheSearchDialog()
        Using cmp As New Comparison()
            cmp.Open()
            cmp.OnForm(Sub() cmp.QuickSearch("summe"))
            Assert.Equal((4, 2), cmp.OnForm(Function() (cmp.Grid.Row, cmp.Grid.Col)))

            cmp.Click("RibbonSearchAgain", menuName:="RibbonMenuSearch")
            Assert.Equal((5, 2), cmp.OnForm(Function() (cmp.Grid.Row, cmp.Grid.Col)))
            cmp.Click("RibbonSearchAgain", menuName:="RibbonMenuSearch")
            Assert.Equal((7, 2), cmp.OnForm(Function() (cmp.Grid.Row, cmp.Grid.Col)))

            ' The dialog: the whole word only, with its case, upwards.
            cmp.Click("RibbonSearch", menuName:="RibbonMenuSearch")
            cmp.Answer(Sub(dialog)
                           Dim search = CType(dialog, bp_EPSCalc.frmSearch)
                           search.C1TextBox1.Text = "Rohbau"
                           search.C1CheckBox2.Checked = True
                           search.C1CheckBox3.Checked = True
                           search.C1CheckBox4.Checked = True
                           search.C1Button1.PerformClick()
                       End Sub)
            Assert.Equal((4, 2), cmp.Settled((4, 2), Function() (cmp.Grid.Row, cmp.Grid.Col)))
            Assert.Equal("Rohbau", cmp.OnForm(Function() cmp.Form.RibbonQuickSearch.Text))

            ' With its case, "rohbau" is nowhere above: the cursor stays.
            cmp.OnForm(Sub() cmp.QuickSearch("rohbau"))
            Assert.Equal((4, 2), cmp.OnForm(Function() (cmp.Grid.Row, cmp.Grid.Col)))
        End Using
    End Sub

    <Fact>
    Public Sub KeepsWindowPositionAndColumnWidthsInTheIni()
        Dim deviation As Integer
        Using cmp As New Comparison()
            cmp.Open()
            cmp.OnForm(Sub()
                           cmp.Form.SetBounds(40, 30, 900, 600)
                           cmp.Grid.Cols("Kurztext").Width = 300
                           deviation = cmp.Grid.Cols("F5").Width
                       End Sub)
            cmp.Close()
        End Using
        Dim ini As String = File.ReadAllText(Path.Combine(Comparison.IniFolder, "AldeTra.INI"))
        Assert.Contains("frmMain=40;30;900;600", ini)
        ' The widths of columns 1 to 11 in twips, of the layout with formulas (4): Kurztext 300 px.
        Assert.Matches("EPS-Cols4=[ 0-9]+\| 4500\|", ini)

        Using cmp As New Comparison()
            cmp.Open()
            Assert.Equal(New Drawing.Point(40, 30), cmp.OnForm(Function() cmp.Form.Location))
            Assert.Equal(900, cmp.OnForm(Function() cmp.Form.Width))
            ' The next start shows them; the columns past the stored ones keep their default.
            Assert.Equal(300, cmp.OnForm(Function() cmp.Grid.Cols("Kurztext").Width))
            Assert.Equal(deviation, cmp.OnForm(Function() cmp.Grid.Cols("F5").Width))
        End Using
    End Sub

End Class
