Imports System.IO
Imports Qualevia.AldeTra.BPNET_MDI_lesenLB
Imports Xunit

''' <summary>
''' These tests run the MDI reader alone and check the objects it builds, with no database.
''' </summary>
Public Class ParserTests

    <Fact>
    Public Sub TheHeaderAndTheItemsWithTheirLevelsAndTagsAreRead()
        ' Sketch names are built from this path and this extension, so KS24 becomes
        ' Skizzen\KS24.WMF.
        Dim vars As New ClassLBWorkVaris With {.SkizzenDateiPfad = "Skizzen\", .SkizzenDateiExtension = "WMF"}
        Dim reader As New ClassMDIEinlesen

        reader.ImportFromMDIFile(Path.Combine(Beispiel, "Mauerarbeiten.MDI"), True, vars)

        Dim header As ClassSiradosHeader = reader.SIRAHeader
        Assert.Equal({"4711", "Sirados Baudaten 2024/1", "Hochbau", "ASCII;Format", "EUR", "2024-03-01"}, {header.CDID, header.CDINFO, header.KATNAME, header.FORMAT, header.WAEHRUNG, header.STAND})
        Dim items As List(Of ClassSiradosLB) = reader.ElementCache.Cast(Of ClassSiradosLB).ToList()
        ' Levels run from the LB (1) through Untergewerk (2) and Untertitel (3) to positions (4).
        Assert.Equal({"1:012:Mauerarbeiten", "2:1:Mauerwerk", "3:10:Kalksandstein", "4:010:Mauerwerk KS 24 cm", "4:020:Mauerwerk KS 17 cm"}, items.Select(Function(item) item.Level & ":" & item.Nummer & ":" & item.Kurztext))
        Dim position As ClassSiradosLB = items(3)
        Assert.Equal({"Außenwand", "Skizzen\KS24.WMF", "012.001.0.010", "1", "m²"}, {position.Stichwort, position.SkizzenName, position.PositionsNummer, position.PositionsID, position.Einheit})
        Assert.Equal({80.0, 95.0, 110.0, 92.0, 50.0, 40.0, 2.0}, {position.vonPreis, position.MittelPreis, position.BisPreis, position.Kalkulationspreis, position.Material, position.Lohn, position.Geraet})
        Assert.Equal(0.9, position.Zeit)
        ' The reader sets these flags on the passed ClassLBWorkVaris while it reads the prices.
        Assert.True(vars.VonMittelBisPreisVorhanden AndAlso vars.KalkPreisVorhanden)
    End Sub

    <Fact>
    Public Sub AnANSITagOverSeveralLinesIsJoinedAndRTFLinesWithoutASpace()
        Dim vars As New ClassLBWorkVaris With {.SkizzenDateiPfad = "", .SkizzenDateiExtension = "BMP"}
        Dim reader As New ClassMDIEinlesen

        ' False selects ANSI reading.
        reader.ImportFromMDIFile(Path.Combine(Beispiel, "Putzarbeiten.MDI"), False, vars)

        Dim position As ClassSiradosLB = reader.ElementCache.Cast(Of ClassSiradosLB).Last()
        ' The tag's lines are joined into one string, and the RTF lines are joined with no space
        ' between them.
        Assert.Equal("{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Außenputz aus Kalkzementmörtel, zweilagig, Oberfläche gefilzt.\par}", position.Langtext)
        ' This file has no von, mittel or bis prices, only calculation prices.
        Assert.False(vars.VonMittelBisPreisVorhanden)
        Assert.True(vars.KalkPreisVorhanden)
    End Sub
End Class
