Imports Qualevia.AldeTra.BPMassen
Imports Xunit

Public Class MassenTests

    Private Shared Function Lines(item As clsMassenansatz) As String()
        ' Each line becomes "MasZl:MasAdr:RechenText=ZlSum". The sums are joined in with the
        ' current culture, which the expected strings take to write 7.5 as "7,5".
        Return item.CollOfBPMassenTabMassen.Select(Function(line) line.MasZl & ":" & line.MasAdr & ":" & line.RechenText & "=" & line.ZlSum).ToArray()
    End Function

    <Fact>
    Public Sub GetMassenGroupsTheLinesOfLVItemsUnderTheirHeads()
        Dim data As New SampleData
        Dim items As List(Of clsMassenansatz) = clsMassen.GetMassen(data.LV, 1, "LV", "3,1,")

        ' Items come back ordered by IdVon, 1 before 3, although the list names 3 first, and the
        ' trailing comma adds no item.
        Assert.Equal({1, 3}, items.Select(Function(item) item.BPMassenTabMasHead.IdVon))
        ' 10 + 20 + 7,5 + 5 = 42,5, the sum of the four line values below.
        Assert.Equal(42.5, items(0).BPMassenTabMasHead.MasSumme)
        Assert.Equal({"1:1:2,5*4=10", "2:2:#A1*2=20", "3:3:@HOEHE*3=7,5", "4:4:#A9+1=5"}, Lines(items(0)))
        Assert.Equal({"1:9:2*2=4"}, Lines(items(1)))
    End Sub

    <Fact>
    Public Sub GetMassenOfAnEstimateTakesItsMeasuredItemsOrParameters()
        Dim data As New SampleData

        Dim details As List(Of clsMassenansatz) = clsMassen.GetMassen(data.KS, 7, "KSDETAIL", "")
        Dim parameters As List(Of clsMassenansatz) = clsMassen.GetMassen(data.KS, 7, "KSPARAM", "")

        ' Estimate 7's item 2 has no quantities and is not returned, and item 3 belongs to
        ' estimate 8.
        Assert.Equal({"KSDETAIL1"}, details.Select(Function(item) item.BPMassenTabMasHead.KennVon & item.BPMassenTabMasHead.IdVon))
        Assert.Equal({"1:1:3*4=12"}, Lines(details(0)))
        Assert.Equal({"KSPARAM4"}, parameters.Select(Function(item) item.BPMassenTabMasHead.KennVon & item.BPMassenTabMasHead.IdVon))
    End Sub

    <Fact>
    Public Sub NextAddressesCountOnFromTheFilesCounterOrStartIt()
        Dim data As New SampleData

        ' Each call advances the file's counter. The LV file's counter goes on at 10, while the
        ' estimate file has none and starts at 1.
        Assert.Equal({"10", "11"}, {clsMassen.GetNextAdrNr(data.LV), clsMassen.GetNextAdrNr(data.LV)})
        Assert.Equal({"1", "2"}, {clsMassen.GetNextAdrNr(data.KS), clsMassen.GetNextAdrNr(data.KS)})
        Assert.Equal({"0001A0", "0001A1"}, {clsMassen.GetNextREBAdrNrGlobal(data.LV), clsMassen.GetNextREBAdrNrGlobal(data.LV)})
        ' After the first global REB call starts the counter, both calls together still leave a
        ' single counter row.
        Assert.Equal(1, SampleData.Rows(data.LV, "SELECT * FROM TabMasInfo").Count)
    End Sub

    <Theory>
    <InlineData("0010A3", "0010A4")>
    <InlineData("0010A9", "0010B0")>
    <InlineData("0010Z9", "0011A0")>
    <InlineData("9999Z9", "0000A0")>
    <InlineData("0010a3", "0001A0")>
    <InlineData("10A3", "0001A0")>
    Public Sub REBAddressesCountDigitThenLetterThenNumber(address As String, nextAddress As String)
        ' The last digit counts first, then the letter, then the four-digit number, and 9999Z9
        ' wraps to 0000A0. A lower-case letter or a short number is not taken and restarts at
        ' 0001A0.
        Assert.Equal(nextAddress, clsMassen.IncrementREBAdresse(address))
    End Sub

    <Fact>
    Public Sub CopyMassenWithinAFileGivesNewAddressesAndRewritesReferences()
        Dim data As New SampleData
        Dim summe As Double = 0

        ' Item 1 is copied to item 2 of the same file, and summe is filled with the new head's
        ' sum.
        Assert.True(clsMassen.CopyMassen(data.LV, data.LV, "LV", "LV", 1, 2, 1, 1, 1, 1, summe))

        Dim copy As clsMassenansatz = clsMassen.GetMassen(data.LV, 1, "LV", "2").Single()
        ' An address of a copied line becomes its copy's address, one of another item that line's value.
        Assert.Equal({"1:10:2,5*4=10", "2:11:#A10*2=20", "3:12:@HOEHE*3=7,5", "4:13:4+1=5"}, Lines(copy))
        ' The copy's line values are unchanged, so summe is again 10 + 20 + 7,5 + 5.
        Assert.Equal(42.5, summe)
        Assert.Equal(42.5, copy.BPMassenTabMasHead.MasSumme)
        ' The source item keeps all four of its lines.
        Assert.Equal(4, clsMassen.GetMassen(data.LV, 1, "LV", "1").Single().CollOfBPMassenTabMassen.Count)
        Dim used As Hashtable = SampleData.Rows(data.Projekt, "SELECT * FROM TabKonsUsed").Single()
        ' The @HOEHE line of the copy, its third line, gets its own use row.
        Assert.Equal(copy.CollOfBPMassenTabMassen(2).IdMas, CInt(used("USEDINIDMAS")))
        ' Within the same project the constant is not copied again.
        Assert.Equal(1, SampleData.Rows(data.Projekt, "SELECT * FROM TabKons").Count)

        ' Each reference is rewritten where it stands, neither inside a longer one nor twice.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(data.LV, "INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 1, 5, '5', 30, 1, '#A2+#A1')")
        Assert.True(clsMassen.CopyMassen(data.LV, data.LV, "LV", "LV", 1, 6, 1, 1, 1, 1, summe))
        Assert.Equal("5:18:#A15+#A14=30", Lines(clsMassen.GetMassen(data.LV, 1, "LV", "6").Single()).Last())
    End Sub

    <Fact>
    Public Sub CopyMassenRewritesAReferenceToALaterLine()
        Dim data As New SampleData
        ' The inserted line has MasZl 0, so it sorts before item 3's only line, and its reference
        ' to address 9 points to that later line.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(data.LV, "INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 3, 0, '8', 8, 1, '#A9*2')")

        Assert.True(clsMassen.CopyMassen(data.LV, data.LV, "LV", "LV", 3, 4, 1, 1, 1, 1, 0))

        ' The referencing line gets 10 before address 9 has its new number 11. References are
        ' therefore rewritten only after all lines have addresses, and the lines are renumbered 1
        ' and 2.
        Assert.Equal({"1:10:#A11*2=8", "2:11:2*2=4"}, Lines(clsMassen.GetMassen(data.LV, 1, "LV", "4").Single()))
    End Sub

    <Fact>
    Public Sub CopyMassenIntoAnotherProjectCopiesItsConstantsAndRoundsTheSum()
        Dim data As New SampleData
        Dim summe As Double = 0

        Assert.True(clsMassen.CopyMassen(data.LV, data.Ziel, "LV", "LV", 1, 5, 1, 2, 1, 2, summe))

        Dim target As clsMassenansatz = clsMassen.GetMassen(data.Ziel, 2, "LV", "5").Single()
        Assert.Equal({"1:1:0,2*0,2=0,04", "2:2:2,5*4=10", "3:3:#A2*2=20", "4:4:@HOEHE*3=7,5", "5:5:4+1=5"}, Lines(target))
        ' 0.04 + 42.5 with the target head's one place.
        Assert.Equal(42.5, summe)
        ' The head gets the same rounded sum.
        Assert.Equal(42.5, target.BPMassenTabMasHead.MasSumme)
        Dim constant As Hashtable = SampleData.Rows(data.Projekt, "SELECT * FROM TabKons WHERE ProjektId = 2").Single()
        Assert.Equal("HOEHE", constant("KONSTANTE"))
        ' The target project gets its own HOEHE with the source's value.
        Assert.Equal(2.5, CDbl(constant("KONSTWERT")))
        Dim used As Hashtable = SampleData.Rows(data.Projekt, "SELECT * FROM TabKonsUsed").Single()
        ' The use row names project 2, LV 2 and the fourth target line, which is the copied @HOEHE
        ' line.
        Assert.Equal({2, 2, target.CollOfBPMassenTabMassen(3).IdMas}, {CInt(used("PROJEKTID")), CInt(used("LVID")), CInt(used("USEDINIDMAS"))})
    End Sub

    <Fact>
    Public Sub DeleteMassenRemovesHeadLinesFormulasAndConstantUse()
        Dim data As New SampleData
        ' The copy gives item 2 lines, a constant use and a line to hang a formula on.
        clsMassen.CopyMassen(data.LV, data.LV, "LV", "LV", 1, 2, 1, 1, 1, 1, 0)
        Dim formula As New cBaseTabMasFormel With {.FullDatabaseName = data.LV}
        formula.Speichern()
        Dim line As cBaseTabMassen = clsMassen.GetMassen(data.LV, 1, "LV", "2").Single().CollOfBPMassenTabMassen(0)
        ' The formula row is linked only through the line's IdFormel1.
        line.IdFormel1 = formula.IdFormel
        line.Speichern()

        Assert.True(clsMassen.DeleteMassen(data.LV, "LV", 2, 1, 1))

        Assert.Empty(clsMassen.GetMassen(data.LV, 1, "LV", "2"))
        Assert.Empty(SampleData.Rows(data.LV, "SELECT * FROM TabMassen WHERE IdVon = 2"))
        Assert.Empty(SampleData.Rows(data.LV, "SELECT * FROM TabMasFormel"))
        ' The copy's use row was the only one, so deleting item 2 removes it.
        Assert.Empty(SampleData.Rows(data.Projekt, "SELECT * FROM TabKonsUsed"))
        ' Item 1, the source of the copy, is untouched.
        Assert.Equal(4, clsMassen.GetMassen(data.LV, 1, "LV", "1").Single().CollOfBPMassenTabMassen.Count)
    End Sub

    <Fact>
    Public Sub DeleteMassenOfAnItemWithoutLinesLeavesTheConstantUseAlone()
        Dim data As New SampleData
        Dim head As New cBaseTabMasHead With {.FullDatabaseName = data.LV, .KennVon = "LV", .IdVon = 6}
        head.Speichern()
        ' The use row has UsedInIdMas 0, and item 6 has a head but no lines.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(data.Projekt, "INSERT INTO TabKonsUsed (Konstante, ProjektId, LVId, UsedInIdMas, UsedInKenn) VALUES ('HOEHE', 1, 1, 0, 'LV')")

        Assert.True(clsMassen.DeleteMassen(data.LV, "LV", 6, 1, 1))

        Assert.Empty(clsMassen.GetMassen(data.LV, 1, "LV", "6"))
        ' With no lines there is no IdMas to match, so the row stays.
        Assert.Single(SampleData.Rows(data.Projekt, "SELECT * FROM TabKonsUsed"))
    End Sub
End Class
