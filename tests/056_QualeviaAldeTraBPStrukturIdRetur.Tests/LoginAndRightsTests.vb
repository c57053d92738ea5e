Imports System.IO
Imports Xunit

''' <summary>
''' The login and rights modules as the main program and the project tree call them. The licence
''' server always refuses, so the login never gets past it, and the rights API answers as it does
''' without a licence of the user administration.
''' </summary>
Public Class LoginAndRightsTests

    Private Shared Function RightRows() As Integer
        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(TestSetup.UserDB, "SELECT * FROM LNK_BenutzerGrp_RechtDatei").Count
    End Function

    <Fact>
    Public Sub TheStartChainStopsAtTheLicenceServer()
        Dim started As Boolean = True
        ' Not activated: no licence file.
        Dim messages = TestSetup.Run(Sub() started = InitLicenseServer())
        Assert.False(started)
        Assert.Contains("Lizenzdatei nicht gefunden!", messages.Single)
        messages = TestSetup.Run(Sub() started = LoginOkNET("KPL_START") OrElse LoginOkNET(""))
        Assert.False(started)
        Assert.Equal(2, messages.Count)

        ' Activated: the licence server itself refuses, and the login with it.
        File.WriteAllBytes(TestSetup.LicenceFile, New Byte() {})
        Try
            messages = TestSetup.Run(Sub() started = LoginOkNET("KPL_START") OrElse LoginOkNET("ELEKALK_START"))
            Assert.False(started)
            Assert.All(messages, Sub(m) Assert.Contains("licence server refuses", m))
        Finally
            File.Delete(TestSetup.LicenceFile)
        End Try
        Assert.Equal(0, lLoggedInUserId)
        Assert.Null(sLoggedInUserName)
        Assert.False(bIsSuperuser)
    End Sub

    <Fact>
    Public Sub WithoutAUserAdministrationLicenceEveryRightIsGranted()
        ' A group in USER.BP3DB that may only read one project.
        TestSetup.Execute(TestSetup.UserDB, "INSERT INTO LNK_BenutzerGrp_RechtDatei (BenutzerGrpId, Typ, Kuerzel, Lesen, Schreiben, Besitzer) VALUES (?, ?, ?, ?, ?, ?)", 7, "PR", "2024-01", True, False, False)
        Dim rows As Integer = RightRows()
        Dim granted As New List(Of Boolean)
        Dim whereClause As String = Nothing
        Dim rightsOfUser As String = Nothing
        Dim messages = TestSetup.Run(
            Sub()
                granted.Add(bHatUserVerwLizenz())
                granted.Add(UserHatRechtNET(7, "PH_STRUKEDIT", True, "Hierarchien bearbeiten"))
                rightsOfUser = UserGetRechteKuerzelStrNET(7)
                Dim lesen, schreiben, besitzer As Boolean
                GetBerechtigungen(7, "PR", "2024-01", lesen, schreiben, besitzer, False)
                granted.AddRange({lesen, schreiben, besitzer})
                granted.Add(Fill_dicUserBerechtigungen("ALLE"))
                granted.Add(UserHatLeseBerechtigungFromDic("PR", "2024-02"))
                granted.Add(UserHatSchreibBerechtigungFromDic("ST", "3"))
                granted.Add(UserIstBesitzerFromDic("LV", "2024-01__01.BP3LV"))
                whereClause = GetBerechtigungsWhereClause(dicUserBerechtigungen, "PR", False)
                ' What would change the rights leaves USER.BP3DB as it is.
                SetBerechtigungen(7, "PR", "2024-01", False, False, False, True)
                SetBerechtigungenOfAllUserGrp("PR", "2024-01", False, False, False)
                VererbeBerechtigung("PR", "2024-01")
                DeleteAllBerechtigungenOf("PR", "2024-01")
                ShowBerechtigungsVergabe("PR", "2024-01")
            End Sub)
        Assert.Equal({False, True, True, True, True, True, True, True, True}, granted)
        Assert.Equal("HAT_ALLE_RECHTE", rightsOfUser)
        Assert.Equal("", whereClause)
        Assert.Empty(dicUserBerechtigungen)
        Assert.Equal(rows, RightRows())
        Assert.Equal({"Sie haben keine Lizenz für die Benutzerverwaltung"}, messages.Where(Function(m) Not m.Contains("Lizenzdatei")).ToArray)
    End Sub
End Class
