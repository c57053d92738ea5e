Imports Qualevia.AldeTra.Allgemein.clsTranslation
Imports Xunit

Public Class TranslationCacheTests

    <Fact>
    Public Sub TrtAnswersFromTheTablesLoadedAtTheStart()
        Dim database As String = TestSetup.LanguageDB
        Assert.Equal("File", ModTranslation.Trt("Datei"))

        ' A translation changed afterwards is not seen: the loaded one answers.
        Dim row As New cBaseAusgaben With {.FullDatabaseName = database, .Original = "Datei"}
        row.Laden()
        row.Uebersetzt2 = "Datei (neu)"
        row.Speichern()
        Assert.Equal("File", ModTranslation.Trt("Datei", True))

        ' A text the tables did not hold goes to the language database, which records it.
        Assert.Equal("Neu", ModTranslation.Trt("Neu"))
        Dim recorded As New cBaseAusgaben With {.FullDatabaseName = database, .Original = "Neu"}
        Assert.Equal(1, recorded.Exist())
    End Sub
End Class
