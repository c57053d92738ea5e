Imports Xunit

''' <summary>
''' The estimate after DIN 276:1981 made from another estimate.
''' </summary>
Public Class Din81ConversionTests

    ''' <summary>
    ''' After DIN 276:1981 from an estimate whose only entry is a free entry below the project: its
    ''' estimate goes into the free sum of estimates, its budget into the free sum of budgets.
    ''' </summary>
    <Fact>
    Public Sub Din81EstimateTakesEstimateAndBudgetOfAFreeEntry()
        Using projekt As New KplTestData.Projekt(7701, "H7-01")
            Dim schaetzung = projekt.Schaetzung(77011, "DIN06", "Kostenschätzung")
            schaetzung.Add(schaetzung.Root, "FRENR", "F1", "Nebenkosten", gpSchaetz:=5000D, gpBudget:=7000D)
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.OpenEstimate(form, 7701, "DIN06", 77011)
                    MainWindowUser.Click(form, "popmnuErstelleSchaetzungNachDIN27681")
                End Sub)
            Dim din81 As New KplTestData.Schaetzung(CInt(KplTestData.Estimates(7701).Single(Function(h) CStr(h("NACHLBODERDIN")) = "DIN81")("ID")), projekt.KsFile)
            Assert.Equal(5000D, CDec(din81.RowOf("_S_H7-01")("GPSCHAETZ")))
            Assert.Equal(7000D, CDec(din81.RowOf("_B_H7-01")("GPBUDGET")))
        End Using
    End Sub
End Class
