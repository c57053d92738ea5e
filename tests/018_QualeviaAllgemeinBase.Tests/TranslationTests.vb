Imports Xunit

Public Class TranslationTests

    ''' <summary>
    ''' Reading LanguageDB runs TestSetup, which sets language 2 and stores the rows Datei/File and
    ''' Ausschreibung/Tender in cBaseAusgaben and Adresse/Address and Speichern/Save in
    ''' cBaseBeschriftung.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(TestSetup.LanguageDB)
    End Sub

    ''' <summary>
    ''' Points the row at the test language database, sets Original through late binding, and
    ''' reports whether Exist finds at least one matching row.
    ''' </summary>
    Private Shared Function Recorded(row As Qualevia.Allgemein.DB.SingleDBObj, original As String) As Boolean
        row.FullDatabaseName = TestSetup.LanguageDB
        CallByName(row, "Original", CallType.Let, original)
        Return row.Exist() > 0
    End Function

    <Fact>
    Public Sub TrtTakesTheTextFromLanguage2AndRecordsAnAbsentOne()
        ' "Datei" is one of the translations TestSetup stored for cBaseAusgaben.
        Assert.Equal("File", Trt("Datei"))
        ' The text is looked up without its final colon and blanks, which come back around the
        ' translation.
        Assert.Equal(" File:", Trt(" Datei:"))
        ' Before the lookup there is no row. After Trt hands the text back unchanged, one exists.
        ' The row is searched under the spelling with "ue", while Trt is given "ü".
        Assert.False(Recorded(New cBaseAusgaben, "Nicht uebersetzt"))
        Assert.Equal("Nicht übersetzt", Trt("Nicht übersetzt"))
        Assert.True(Recorded(New cBaseAusgaben, "Nicht uebersetzt"))
    End Sub

    <Fact>
    Public Sub TransFormTranslatesTheCaptionsOfAForm()
        ' The form name frmAdresse is what the untranslated caption is recorded against, as
        ' checked at the end of the test.
        Using form As New Form With {.Name = "frmAdresse", .Text = "Adresse"}
            ' "&Speichern" is expected to come back as "Save", so the accelerator mark is not part
            ' of the looked-up text.
            Dim save As New Button With {.Text = "&Speichern"}
            Dim label As New Label With {.Text = "Name:"}
            Dim menu As New MenuStrip
            menu.Items.Add(New ToolStripMenuItem("Datei"))
            menu.Items.Add(New ToolStripSeparator)
            menu.Items.Add(New ToolStripMenuItem("Ausschreibung"))
            form.Controls.AddRange(New Control() {save, label, menu})

            ' Form and button captions match cBaseBeschriftung rows, and menu texts match
            ' cBaseAusgaben rows, as TestSetup stored them.
            Assert.True(ModAllgTranNet.TransForm(form))

            Assert.Equal("Address", form.Text)
            Assert.Equal("Save", save.Text)
            Assert.Equal("File", menu.Items(0).Text)
            ' A separator does not stop the items after it.
            Assert.Equal("Tender", menu.Items(2).Text)
            ' A caption in neither table stays and is recorded for the form.
            Assert.Equal("Name:", label.Text)
            ' The caption "Name:" is recorded without its colon, so the row is loaded by "Name".
            Dim recorded As New cBaseBeschriftung With {.FullDatabaseName = TestSetup.LanguageDB, .Original = "Name"}
            recorded.Laden()
            Assert.Equal("frmAdresse", recorded.FormName)
        End Using
    End Sub

    <Fact>
    Public Sub GetAppKuerzelUndLangtextByAppIdGivesTheShortCodeAndTheTranslatedTitle()
        ' Both outputs start as "x", so the empty strings asserted for the unknown id prove they
        ' were overwritten.
        Dim kuerzel As String = "x", langtext As String = "x"
        GetAppKuerzelUndLangtextByAppId(KonstantenNET.enumAppID.BP_AVA, kuerzel, langtext)
        Assert.Equal("AVA", kuerzel)
        ' Of the three title lines only "Ausschreibung" has a stored translation. The other two
        ' are expected in German.
        Assert.Equal("Tender" & vbNewLine & "Vergabe" & vbNewLine & "Abrechnung", langtext)
        GetAppKuerzelUndLangtextByAppId(13, kuerzel, langtext)
        Assert.Equal("", kuerzel)
        Assert.Equal("", langtext)
    End Sub
End Class
