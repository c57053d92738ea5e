Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
Imports Xunit

''' <summary>
''' Price changes from the master LB, by percent and by the price index, and the binary cache of
''' the catalogue.
''' </summary>
Public Class PreisTests

    ''' <summary>
    ''' The price index database in the SYSTEM folder, used by each ClassPreisAenderung below.
    ''' </summary>
    Private ReadOnly _IndexDB As String = WinPfad("SYSTEM") & "BKB_IDX.BP3DB"

    Public Sub New()
        TestSetup.NewCatalogue()
        ' Every test starts from the sample MDI import with price column 2, which gives the
        ' position the price 58.
        TestSetup.ImportMdi(TestSetup.Loaded(), True)
    End Sub

    Private Function Position(kat As ClassElementKatalog) As ClassInnerItem
        Return kat.ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.110.10")
    End Function

    <Fact>
    Public Sub PricesComeFromAColumnOfTheMasterLB()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim aenderung As New ClassPreisAenderung(_IndexDB)
        aenderung.UpdatePreisByStamm(kat, 3)
        ' Column 3 of the master LB holds 66 for this position. The update also stores the column
        ' and the LB's price date.
        Assert.Equal(66.0, Position(kat).Preis)
        Assert.Equal(3, Position(kat).Preisspalte)
        Assert.Equal(#1/15/2023#, Position(kat).PreisDatum)
        kat.SaveElementeToDB()
        Assert.Equal(66.0, Position(TestSetup.Loaded()).Preis)

        ' -1 takes each position's own column; a column the LB lacks leaves the price.
        kat = TestSetup.Loaded()
        Position(kat).Preisspalte = 1
        ' With -1 each position uses its own Preisspalte, here set to 1, which gives 50.
        Call New ClassPreisAenderung(_IndexDB).UpdatePreisByStamm(kat, -1)
        Assert.Equal(50.0, Position(kat).Preis)
        ' The LB has no column 7, so the price of 50 stays.
        Call New ClassPreisAenderung(_IndexDB).UpdatePreisByStamm(kat, 7)
        Assert.Equal(50.0, Position(kat).Preis)
    End Sub

    <Fact>
    Public Sub APercentChangesEveryPositionOnce()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim aenderung As New ClassPreisAenderung(_IndexDB)
        aenderung.UpdatePreisByFaktor(kat, 1.1)
        aenderung.UpdatePreisByFaktor(New List(Of ClassInnerItem) From {Position(kat)}, 1.1)
        ' 58 × 1.1 = 63.8, so across both calls the position was scaled by 1.1 only once.
        Assert.Equal(63.8, Position(kat).Preis)
        Assert.Equal(Now.Date, Position(kat).PreisDatum.Date)
    End Sub

    <Fact>
    Public Sub TheIndexMovesPricesFromTheirQuarterToTheTargetQuarter()
        ' From the base quarter 1/2023 (index 100) to 4/2024 (index 108).
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim aenderung As New ClassPreisAenderung(_IndexDB)
        aenderung.GrundBezugsDatum = "1/2023"
        ' Worked index: 58 × 108 / 100 = 62.64, and the target date becomes the price date.
        aenderung.UpdatePreisByIndexDatum(kat, #11/1/2024#)
        Assert.Equal(62.64, Position(kat).Preis)
        Assert.Equal(#11/1/2024#, Position(kat).PreisDatum)

        ' From the LB the price keeps its own date (1/2023) as the base; a year without index
        ' leaves the price as it is.
        kat = TestSetup.Loaded()
        ' The LB price is moved by the index from its own date to the second quarter of 2024. The
        ' result of 60.9 equals the import price 58 × 1.05.
        Call New ClassPreisAenderung(_IndexDB).UpdatePreisByStamm(kat, 2, #5/1/2024#)
        Assert.Equal(60.9, Position(kat).Preis)
        kat = TestSetup.Loaded()
        Dim ohneIndex As New ClassPreisAenderung(_IndexDB)
        ohneIndex.GrundBezugsDatum = "1/2019"
        ' No index exists for 1/2019, so the price stays at 58.
        ohneIndex.UpdatePreisByIndexDatum(kat, #11/1/2024#)
        Assert.Equal(58.0, Position(kat).Preis)
    End Sub

    <Fact>
    Public Sub TheCacheHoldsTheCatalogueUntilTheNextChange()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        ' The cache template holds no saved catalogue, so there is nothing to load yet.
        Assert.Null(ClassElementeDBAccess.LoadElementeCache())
        ClassElementeDBAccess.SaveElementeCache(kat)

        Dim stream As MemoryStream = ClassElementeDBAccess.LoadElementeCache()
        Assert.NotNull(stream)
        ' The cache is the whole catalogue written with BinaryFormatter, so deserializing it
        ' rebuilds prices, containers and headings.
        Dim cached As ClassElementKatalog = CType(New BinaryFormatter().Deserialize(stream), ClassElementKatalog)
        Assert.Equal(58.0, Position(cached).Preis)
        Assert.Equal(kat.ContainerCache.Count, cached.ContainerCache.Count)
        Assert.Equal("Sirados Hochbau", cached.StartElement.Item.Children(0).Kurztext)

        ' Waiting over a second makes the save below happen at a later time than the cache written
        ' above.
        Threading.Thread.Sleep(1100)
        Position(kat).Preis = 59
        kat.SaveElementeToDB()
        ' After a change has been saved to the database, the cache is no longer returned.
        Assert.Null(ClassElementeDBAccess.LoadElementeCache())
    End Sub
End Class
