Imports System.IO
Imports Xunit

Public Class IniTests

    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    <Fact>
    Public Sub AValueWrittenUnderOneNameIsReadUnderTheOther()
        Calletra_Schreiben("Beispiel", "Wert", "eins")
        Assert.Equal("eins", Bechwin_Eintrag("Beispiel", "Wert", ""))
        Bechwin_Schreiben("Beispiel", "Wert", 2)
        Assert.Equal("2", Calletra_Eintrag("Beispiel", "Wert", ""))
        ' A missing key gives the default and keeps it; an empty default keeps nothing.
        Assert.Equal("Standard", Bechwin_Eintrag("Beispiel", "Neu", "Standard"))
        Assert.Equal("", Calletra_Eintrag("Beispiel", "Leer", ""))
        Dim ini As String = File.ReadAllText(Path.Combine(TestSetup.IniFolder, "AldeTra.INI")).Replace(vbCr, "")
        Assert.Contains("[Beispiel]" & vbLf & "Wert=2" & vbLf & "Neu=Standard", ini)
        Assert.DoesNotContain("Leer", ini)
    End Sub

    <Fact>
    Public Sub UmlautsInSectionsKeysAndValuesAreWrittenAndReadBack()
        Bechwin_Schreiben("Startmenü", "Näme", "Büro")
        Assert.Equal("Büro", Calletra_Eintrag("Startmenü", "Näme", ""))
    End Sub

    <Fact>
    Public Sub WinPfadGivesTheFolderOfTheDefaultIniEndingInASeparator()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/AldeTra/Projekt"
        Assert.Equal(folder & "\", WinPfad("PROJEKT"))
        Assert.True(Directory.Exists(WinPfad("Projekt")))
        ' A folder the ini does not name is "", here without the message box; an empty entry is "" too.
        Assert.Equal("", WinPfad("NIRGENDS", True))
        Bechwin_Schreiben("Datei Verzeichnisse", "LEER", "")
        Assert.Equal("", WinPfad("LEER"))
    End Sub
End Class
