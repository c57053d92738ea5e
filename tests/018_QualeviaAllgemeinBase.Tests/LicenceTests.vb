Imports System.IO
Imports Xunit

Public Class LicenceTests

    Public Sub New()
        ' Reading TestSetup.LanguageDB runs the whole setup, so the ini with language 2 and the
        ' language database are in place before any licence message is shown.
        Assert.NotNull(TestSetup.LanguageDB)
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesAndSaysSo()
        Dim licenceFile As String = WinPfad("LIZENZ") & "LICENSE.BP3DB"
        File.Delete(licenceFile)
        ' Starts as True, so the False asserted afterwards proves the call set it.
        Dim result As Boolean = True
        ' With the licence file deleted, exactly one message box is expected, and it names the
        ' missing file.
        Dim messages = MessagesOf(Sub() result = InitLicenseServer())
        Assert.False(result)
        Assert.Contains("Lizenzdatei nicht gefunden!", Assert.Single(messages))

        ' With a licence file in place the licence component itself refuses.
        File.WriteAllBytes(licenceFile, New Byte() {})
        Try
            messages = MessagesOf(Sub() result = InitLicenseServer())
            Assert.False(result)
            Assert.Contains("licence server refuses", Assert.Single(messages))
            ' Or on Booleans evaluates both calls, unlike OrElse, so each shows its own message
            ' and two messages are expected.
            messages = MessagesOf(Sub() result = TakeLicense(KonstantenNET.enumAppID.BP_KPL) Or IsLicensed(KonstantenNET.enumAppID.BP_KPL))
            Assert.False(result)
            Assert.Equal(2, messages.Count)
            Assert.Equal(0, GetKundenNummer())
        Finally
            ' The empty licence file is removed even when an assert fails, so it does not stay in
            ' the LIZENZ folder.
            File.Delete(licenceFile)
        End Try
    End Sub
End Class
