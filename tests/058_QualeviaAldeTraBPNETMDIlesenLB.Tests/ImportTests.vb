Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' These tests drive the MDI import through its main window and then read the LB databases it
''' writes with SQL.
''' </summary>
Public Class ImportTests

    Public Sub New()
        ' Emptying the LB and sketch folders makes each import start with no LB and a fresh
        ' LBINHALT.
        CleanFolders()
    End Sub

    <Fact>
    Public Sub AnASCIIFileBecomesANewLBWithItsTextsPricesAndSketches()
        ' Passing a sketch folder also switches on the copying of sketches.
        Dim messages As List(Of String) = Import({"Mauerarbeiten.MDI"}, ascii:=True, update:=False, sketches:=Path.Combine(Beispiel, "Skizzen"))

        Assert.Equal({"Ende MDI Einlesen: Mauerarbeiten"}, messages)
        ' The file name joins the LB number 012 and the source HOC from txtQuelle.
        Dim file As String = LB() & "012_HOC.BP3LB"
        Dim inhalt As String = LB() & "LBINHALT.BP3DB"
        Dim eintrag As Hashtable = Rows(inhalt, "SELECT * FROM LBTabelle").Single()
        Assert.Equal({"012", "Mauerarbeiten", "012_HOC"}, {eintrag("LBNUMMER"), eintrag("BEZEICHNUNG"), eintrag("DBNAME")})
        Assert.Equal({"1 |Mauerwerk", "1 10|Kalksandstein"}, Rows(inhalt, "SELECT * FROM Untertitel ORDER BY Id_Ut_C").Select(Function(row) row("UNTERGEWERK") & " " & row("UTNR") & "|" & row("UTBEZ")))
        Dim info As Hashtable = Rows(file, "SELECT * FROM LBInfo").Single()
        Assert.Equal("Sirados Baudaten 2024/1", info("CDINFO"))
        Assert.Equal("Preise netto, Stand März 2024", Encoding.Default.GetString(CType(info("HINWEISTEXT"), Byte())))
        Assert.Equal({"von", "mittel", "bis", "Kalk.Preis"}, Rows(file, "SELECT * FROM PreisNamen ORDER BY SpaltenNummer").Select(Function(row) CStr(row("PREISNAME"))))

        Dim texte As List(Of Hashtable) = Rows(file, "SELECT * FROM TEXTE ORDER BY SelNr")
        Assert.Equal({"UG", "UT", "N", "N"}, texte.Select(Function(row) CStr(row("POSKZ"))))
        Dim position As Hashtable = texte(2)
        ' UGUT1 holds the Untergewerk and Untertitel numbers (1 and 10) as right-aligned fields.
        Assert.Equal({"012.001.0.010", "Mauerwerk KS 24 cm", "m²", "Außenwand", "   1  10"}, {position("KEY"), position("KURZTEXT"), position("DIMENSION"), position("STICHWORT"), position("UGUT1")})
        Assert.Equal(0.9, CDbl(position("ZEIT")))
        Assert.StartsWith("Mauerwerk aus Kalksandstein, Dicke 24 cm, Mörtelgruppe", Encoding.Default.GetString(CType(position("LANGTEXT"), Byte())))
        ' The backslashes are turned into slashes so the stored path compares as a path on a Unix
        ' file system.
        Assert.Equal(Path.GetFullPath(Skizzen() & "KS24.BMP"), Path.GetFullPath(position("BILDDATEI").ToString().Replace("\", "/")))
        Assert.True(IO.File.Exists(Skizzen() & "KS24.BMP"))
        ' The four columns are von, mittel, bis and Kalk.Preis in the order of PreisNamen.
        Assert.Equal({"1:80", "2:95", "3:110", "4:92"}, Rows(file, "SELECT * FROM Preise WHERE POSID = " & CStr(position("ID")) & " ORDER BY SpaltenNummer").Select(Function(row) row("SPALTENNUMMER") & ":" & CDec(row("PREIS"))))
        ' There are two positions with four prices each, so 8 rows.
        Assert.Equal(8, Rows(file, "SELECT * FROM Preise").Count)
        Assert.Equal({"Material:50", "Lohn:40", "Geräte:2"}, Rows(file, "SELECT * FROM LB_Preisteile ORDER BY Teil_Nr").Select(Function(row) row("TEIL_TEXT") & ":" & CDec(row("TEIL_PREIS"))))
    End Sub

    <Fact>
    Public Sub AnANSIFileWithOnlyCalculationPricesFillsOnePriceColumn()
        Dim messages As List(Of String) = Import({"Putzarbeiten.MDI"}, ascii:=False, update:=True)

        Assert.Equal({"Ende MDI Einlesen: Putzarbeiten"}, messages)
        Dim file As String = LB() & "023_HOC.BP3LB"
        Dim position As Hashtable = Rows(file, "SELECT * FROM TEXTE WHERE PosKZ = 'N'").Single()
        Assert.Equal("Außenputz, zweilagig", position("KURZTEXT"))
        Assert.Contains("Außenputz aus Kalkzementmörtel, zweilagig, Oberfläche gefilzt.", Encoding.Default.GetString(CType(position("LANGTEXT"), Byte())))
        ' This file has only calculation prices, so only one price column is made.
        Assert.Equal({"Kalk.Preis"}, Rows(file, "SELECT * FROM PreisNamen").Select(Function(row) CStr(row("PREISNAME"))))
        Assert.Equal("1:38", Rows(file, "SELECT * FROM Preise").Select(Function(row) row("SPALTENNUMMER") & ":" & CDec(row("PREIS"))).Single())
        ' No sketch folder was passed, so no sketch is copied.
        Assert.False(IO.File.Exists(Skizzen() & "PUTZ10.BMP"))
    End Sub

    <Fact>
    Public Sub AnUpdateKeepsTheLBsOwnRowsWhileANewImportRebuildsIt()
        Import({"Mauerarbeiten.MDI"}, ascii:=True, update:=False)
        Dim file As String = LB() & "012_HOC.BP3LB"
        Dim own As New cBaseTEXTE With {.FullDatabaseName = file, .Key = "012.001.0.990", .Kurztext = "Eigene Position", .PosKZ = "N"}
        own.Speichern()
        ' This changes an imported text so the update below can be seen to overwrite it.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(file, "UPDATE TEXTE SET Kurztext = 'geändert' WHERE [Key] = '012.001.0.010'")

        Import({"Mauerarbeiten.MDI"}, ascii:=True, update:=True)

        ' The update restores the imported short text and keeps the LB's own position 990.
        Assert.Equal({"012.001.0.010|Mauerwerk KS 24 cm", "012.001.0.020|Mauerwerk KS 17 cm", "012.001.0.990|Eigene Position"},
                     Rows(file, "SELECT * FROM TEXTE WHERE PosKZ = 'N' ORDER BY [Key]").Select(Function(row) row("KEY") & "|" & row("KURZTEXT")))
        Assert.Equal("331", Rows(file, "SELECT * FROM TEXTE WHERE [Key] = '012.001.0.010'").Single()("DINNRNEU06"))
        Assert.Equal(8, Rows(file, "SELECT * FROM Preise").Count)

        ' A locked row stays, and the update is added after it, also where its SelNr has decimals.
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(file, "UPDATE TEXTE SET NoUpdate = -1, SelNr = 2.5 WHERE [Key] = '012.001.0.010'")
        Assert.Equal({"Ende MDI Einlesen: Mauerarbeiten"}, Import({"Mauerarbeiten.MDI"}, ascii:=True, update:=True))
        ' The locked row keeps 2.5, and the updated copy gets 2.51, just after it. The expected
        ' texts assume a comma as the decimal separator of the current culture.
        Assert.Equal({"2,5|-1", "2,51|0"}, Rows(file, "SELECT * FROM TEXTE WHERE [Key] = '012.001.0.010' ORDER BY SelNr").Select(Function(row) CDbl(row("SELNR")) & "|" & row("NOUPDATE")))

        ' A new import, unlike an update, rebuilds the LB. The own row 990 goes, and LBTabelle
        ' still has a single entry.
        Import({"Mauerarbeiten.MDI"}, ascii:=True, update:=False)

        Assert.Equal(2, Rows(file, "SELECT * FROM TEXTE WHERE PosKZ = 'N'").Count)
        Assert.Single(Rows(LB() & "LBINHALT.BP3DB", "SELECT * FROM LBTabelle"))
    End Sub

    <Fact>
    Public Sub AMalformedFileIsReportedInTheClosingMessage()
        Dim broken As String = Path.Combine(Beispiel, "Fehlerhaft.MDI")
        ' The file is read and written in code page 850, and the second position gets the id "A2",
        ' which is not a number.
        IO.File.WriteAllText(broken, IO.File.ReadAllText(Path.Combine(Beispiel, "Mauerarbeiten.MDI"), Encoding.GetEncoding(850)).Replace("[POSITIONSID]a;2[END]", "[POSITIONSID]a;A2[END]"), Encoding.GetEncoding(850))

        Dim messages As List(Of String) = Import({"Fehlerhaft.MDI"}, ascii:=True, update:=False)

        Assert.StartsWith("Ende MDI Einlesen: Fehlerhaft Bitte prüfen: ", Assert.Single(messages))
        ' Only the first position, read before the faulty id, is stored.
        Assert.Equal({"012.001.0.010"}, Rows(LB() & "012_HOC.BP3LB", "SELECT * FROM TEXTE WHERE PosKZ = 'N'").Select(Function(row) CStr(row("KEY"))))

        ' A price that is no number stops the reading of the file there.
        IO.File.WriteAllText(broken, IO.File.ReadAllText(Path.Combine(Beispiel, "Mauerarbeiten.MDI"), Encoding.GetEncoding(850)).Replace("[VONPREIS]a;70[END]", "[VONPREIS]a;70 EUR[END]"), Encoding.GetEncoding(850))

        ' Here the faulty value is a price with text after the number.
        messages = Import({"Fehlerhaft.MDI"}, ascii:=True, update:=False)

        Assert.StartsWith("Ende MDI Einlesen: Fehlerhaft Bitte prüfen: ", Assert.Single(messages))
    End Sub
End Class
