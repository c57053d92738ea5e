Imports Xunit

''' <summary>
''' Foreign values for addresses of an LV whose estimations refer to each other's addresses (#A1) and
''' to project constants (@HOEHE).
''' </summary>
Public Class ReferenceTests
    Inherits LvTest

    Private Function Apply(references As String) As Boolean
        Using updater As New bp_BimQtyUpdate.clsBimQtyUpdater With {.PrjNr = "P1", .LvNr = LvNr, .RefKind = "LV", .RefIds = ""}
            Return updater.ActualQtyEstimationsForForeignReferences(references)
        End Using
    End Function

    <Fact>
    Public Sub ForeignValuesFlowIntoTheFormulasThatReferToThemAndIntoTheirTotals()
        Head(10)
        Line(10, 1, "2.5", 2.5, "1")
        Head(20, 2)
        Line(20, 1, "#A1*@HOEHE", 0, "2")
        Line(20, 2, "4", 4)
        ' Item 30 refers to item 20's line: the change travels on.
        Head(30)
        Line(30, 1, "#A2+1", 0)

        Assert.True(Apply("100|1|5" & Chr(158)))
        Assert.Equal(15.0, CDbl(Rows("SELECT ZlSum FROM TabMassen WHERE IdVon = 20 AND MasZl = 1")(0)("ZLSUM")))
        Assert.Equal(16.0, CDbl(Rows("SELECT ZlSum FROM TabMassen WHERE IdVon = 30")(0)("ZLSUM")))
        ' Totals: (15 + 4) times the factor 2, and 16.
        Assert.Equal(38.0, CDbl(Rows("SELECT MasSumme FROM TabMasHead WHERE IdVon = 20")(0)("MASSUMME")))
        Assert.Equal(16.0, CDbl(Rows("SELECT MasSumme FROM TabMasHead WHERE IdVon = 30")(0)("MASSUMME")))
        ' The estimation that holds the address itself is left alone.
        Assert.Equal(2.5, CDbl(Rows("SELECT ZlSum FROM TabMassen WHERE IdVon = 10")(0)("ZLSUM")))
    End Sub

    <Fact>
    Public Sub ReferencesAreSplitAtChr158AndRepeatedOnesCountOnce()
        Head(20)
        Line(20, 1, "#A158*2", 0)
        Line(20, 2, "#A7+1", 0)
        ' "158" in an address is no separator; a repeated element is taken once; an element without
        ' value gives 0.
        Assert.True(Apply("101|158|3" & Chr(158) & "101|158|3" & Chr(158) & "102|7|"))
        Assert.Equal({6.0, 1.0}, Rows("SELECT ZlSum FROM TabMassen WHERE IdVon = 20 ORDER BY MasZl").Select(Function(r) CDbl(r("ZLSUM"))))
    End Sub

    <Fact>
    Public Sub ANewValueForAddress1LeavesAddress12Alone()
        Head(20)
        Line(20, 1, "3", 3, "12")
        Line(20, 2, "#A12*2", 6)
        Line(20, 3, "#A1+1", 0)
        Assert.True(Apply("100|1|5" & Chr(158)))
        Assert.Equal({3.0, 6.0, 6.0}, Rows("SELECT ZlSum FROM TabMassen WHERE IdVon = 20 ORDER BY MasZl").Select(Function(r) CDbl(r("ZLSUM"))))
    End Sub
End Class
