Imports Qualevia.Allgemein.DB
Imports Xunit

''' <summary>
''' Prices move from one quarter to another by the construction price index of SYSTEM\BKB_IDX.BP3DB.
''' </summary>
Public Class PriceIndexTests

    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    <Fact>
    Public Sub APriceMovesByTheIndexAlsoWhenNoIndexDateIsStored()
        Dim database As String = NewSystemDB("BKB_IDX")
        BPDBEngine.SetUpNonSELECT(database, "INSERT INTO BKB_IDX (JAHR, Q1, Q2, Q3, Q4) VALUES ('2020', 100, 100, 110, 110)")
        ' The stored index without its date.
        For Each statement As String In {"CREATE TABLE [Stammtexte]", "ALTER TABLE [Stammtexte] ADD [IndexDatum] DateTime", "ALTER TABLE [Stammtexte] ADD [AktuellerIndex] Double", "INSERT INTO Stammtexte (AktuellerIndex) VALUES (110)"}
            BPDBEngine.SetUpNonSELECT(database, statement)
        Next

        Assert.Equal(110D, IndexPreisFromDatum("15.02.2020", 100, "15.08.2020"))
    End Sub
End Class
