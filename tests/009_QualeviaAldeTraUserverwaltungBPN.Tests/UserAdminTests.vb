Imports Qualevia.AldeTra.Userverwaltung.BPNetUserVerw
Imports Xunit

''' <summary>The shared functions of the user administration, on USER.BP3DB in the LIZENZ folder.</summary>
Public Class UserAdminTests
    ''' <summary>
    ''' Every test writes into the one USER.BP3DB that TestSetup builds once for the test run. Test
    ''' parallelization is switched off, and each test uses user, group and right names of its own,
    ''' so the tests do not clash.
    ''' </summary>
    Private ReadOnly Db As String = TestSetup.UserDB

    ''' <summary>
    ''' Members reads the link table directly, sorted by UserId. Expected arrays such as {a, b} must
    ''' therefore list the ids in ascending order.
    ''' </summary>
    Private Shared Function Members(groupId As Integer) As Integer()
        Return Rows("SELECT UserId FROM LNK_User_BenutzerGrp WHERE BenutzerGrpId = ? ORDER BY UserId", groupId).Select(Function(r) CInt(r("USERID"))).ToArray
    End Function

    <Fact>
    Public Sub NewUserGetsAnEncryptedPasswordAndItsOwnGroup()
        ' The empty database argument is expected to reach the same USER.BP3DB that Rows reads.
        ' The checks below read this user's rows straight from that file.
        Dim id As Integer = clsBPNetUserVerwBasisFkt.NewUser("Meier", "Eva Meier", "Bauleitung", "geheim", "")
        Assert.True(id > 0)
        Dim user = Rows("SELECT * FROM [User] WHERE Id = ?", id).Single
        ' The stored password must not be the plain text.
        Assert.NotEqual("geheim", user("PASSWORD"))
        ' It is expected to be hexadecimal only, with no other characters.
        Assert.Matches("^[0-9A-F]+$", CStr(user("PASSWORD")))
        ' EntschluesselPW takes the user name along with the stored value and must give the plain
        ' password back.
        Assert.Equal("geheim", clsBPNetUserVerwBasisFkt.EntschluesselPW("Meier", CStr(user("PASSWORD"))))
        ' Each user row carries a CryptStr of exactly 16 hex digits.
        Assert.Matches("^[0-9A-F]{16}$", CStr(user("CRYPTSTR")))
        ' A new user gets a group of its own, found through GetGrpIdOfUser. The group is flagged
        ' Einzelgruppe, has that user as its only member, and maps back through GetUserIdOfGrp.
        Dim group As Integer = clsBPNetUserVerwBasisFkt.GetGrpIdOfUser(id, "")
        Assert.True(CBool(Rows("SELECT Einzelgruppe FROM BenutzerGrp WHERE Id = ?", group).Single()("EINZELGRUPPE")))
        Assert.Equal({id}, Members(group))
        Assert.Equal(id, clsBPNetUserVerwBasisFkt.GetUserIdOfGrp(group, ""))
        ' A second user of that name is refused.
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.NewUser("Meier", "", "", "x", Db))
    End Sub

    <Fact>
    Public Sub EditUserRenamesTheUserAndItsGroupButNotOntoAnotherUser()
        ' Two users are made so that the second edit below can try to rename one onto the other.
        Dim id As Integer = clsBPNetUserVerwBasisFkt.NewUser("Kurz", "Ida Kurz", "", "alt", Db)
        Dim other As Integer = clsBPNetUserVerwBasisFkt.NewUser("Lang", "Udo Lang", "", "pw", Db)
        ' On success EditUser returns the user's id. The new password is stored encrypted again
        ' and decrypts with the new name.
        Assert.Equal(id, clsBPNetUserVerwBasisFkt.EditUser(id, "Kurzmann", "Ida Kurzmann", "Statik", "neu", Db))
        ' ExistUser is called with an id here and gives back the name; called with a name it gives
        ' back the id.
        Assert.Equal("Kurzmann", clsBPNetUserVerwBasisFkt.ExistUser(id, Db))
        Assert.Equal("neu", clsBPNetUserVerwBasisFkt.EntschluesselPW("Kurzmann", CStr(Rows("SELECT [Password] FROM [User] WHERE Id = ?", id).Single()("PASSWORD"))))
        ' The user's own group is renamed along with the user, so the group found by the new name
        ' still maps back to the same user.
        Assert.Equal(id, clsBPNetUserVerwBasisFkt.GetUserIdOfGrp(CInt(clsBPNetUserVerwBasisFkt.ExistGroup("Kurzmann", Db)), Db))

        ' The other user's name stays his, even when his own group is gone.
        clsBPNetUserVerwBasisFkt.DeleteGroup("Lang", Db)
        ' The clash is checked against the User table itself, because the other user's group was
        ' deleted just before. A refused edit returns 0.
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.EditUser(id, "Lang", "", "", "neu", Db))
        ' The refused edit leaves the first user's name unchanged and adds no second row.
        Assert.Equal({id}, Rows("SELECT Id FROM [User] WHERE UserName = ?", "Kurzmann").Select(Function(r) CInt(r("ID"))).ToArray)
        Assert.Equal(other, clsBPNetUserVerwBasisFkt.ExistUser("Lang", Db))
    End Sub

    <Fact>
    Public Sub DeleteUserRemovesTheUserItsGroupAndMemberships()
        Dim id As Integer = clsBPNetUserVerwBasisFkt.NewUser("Weg", "", "", "pw", Db)
        ' An extra group membership is added so that the test can check that DeleteUser removes
        ' links beyond the user's own group.
        Dim team As Integer = clsBPNetUserVerwBasisFkt.NewGroup("Abrechnung", "", False, Db)
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(id, team, Db)
        ' DeleteUser by name returns True and removes the user, its same-named group and every
        ' link row of the user.
        Assert.True(clsBPNetUserVerwBasisFkt.DeleteUser("Weg", Db))
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.ExistUser("Weg", Db))
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.ExistGroup("Weg", Db))
        Assert.Empty(Rows("SELECT * FROM LNK_User_BenutzerGrp WHERE UserId = ?", id))
        ' A second delete, this time by id, finds nothing and returns False.
        Assert.False(clsBPNetUserVerwBasisFkt.DeleteUser(id, Db))
    End Sub

    <Fact>
    Public Sub GroupsTakeAndLoseMembers()
        Dim a As Integer = clsBPNetUserVerwBasisFkt.NewUser("Ahrens", "", "", "pw", Db)
        Dim b As Integer = clsBPNetUserVerwBasisFkt.NewUser("Brandt", "", "", "pw", Db)
        Dim team As Integer = clsBPNetUserVerwBasisFkt.NewGroup("Planung", "Planer", False, Db)
        ' NewGroup returns the new group's id, which is above 0.
        Assert.True(team > 0)
        ' A group may not take a user's name, nor a second group the same name.
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.NewGroup("Ahrens", "", False, Db))
        ' Users and groups share one set of names: a group can take neither a user's name nor
        ' another group's name, and NewGroup returns 0 in both cases.
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.NewGroup("Planung", "", False, Db))

        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(a, team, Db)
        ' The repeated add must not make a second link row.
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(a, team, Db)
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(b, team, Db)
        ' Added twice, a member is in once, with its integrity hash.
        Assert.Equal({a, b}, Members(team))
        ' Every membership row carries its own 16-hex-digit CryptStr.
        Assert.All(Rows("SELECT CryptStr FROM LNK_User_BenutzerGrp WHERE BenutzerGrpId = ?", team), Sub(r) Assert.Matches("^[0-9A-F]{16}$", CStr(r("CRYPTSTR"))))

        ' LoescheVonGrp removes only the one user's link and leaves the other member in the group.
        clsBPNetUserVerwBasisFkt.LoescheVonGrp(a, team, Db)
        Assert.Equal({b}, Members(team))

        ' Arguments: short name, caption, parent 0 for the top level, and position 1.
        Dim right As Integer = clsBPNetUserVerwBasisFkt.NewRight("PL_DRUCK", "Drucken", 0, 1, Db)
        ' A module right and an object right are granted first, so the delete below can be seen to
        ' clear both link tables as well as the memberships.
        clsBPNetUserVerwBasisFkt.GibRecht(team, right, Db)
        clsBPNetUserVerwBasisFkt.GibBerechtigung(team, "PR", "2024-01", True, False, False, Db)
        Assert.True(clsBPNetUserVerwBasisFkt.DeleteGroup(team, Db))
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.ExistGroup("Planung", Db))
        Assert.Empty(Members(team))
        Assert.Empty(Rows("SELECT * FROM LNK_BenutzerGrp_RechtModul WHERE BenutzerGrpId = ?", team))
        Assert.Empty(Rows("SELECT * FROM LNK_BenutzerGrp_RechtDatei WHERE BenutzerGrpId = ?", team))
    End Sub

    ''' <summary>
    ''' Order returns the short names of a parent's child rights in LfdNr order. LfdNr is the
    ''' position that NewRight's fourth argument sets.
    ''' </summary>
    Private Shared Function Order(parentId As Integer) As String()
        Return Rows("SELECT Kuerzel FROM RechtModul WHERE ParentId = ? ORDER BY LfdNr", parentId).Select(Function(r) CStr(r("KUERZEL"))).ToArray
    End Function

    <Fact>
    Public Sub ModuleRightsAreInsertedInOrderGrantedRevokedAndDeletedWithTheirChildren()
        ' The root is made at position 1 of the top level. Two children follow: KPL_OPEN at
        ' position 1 and KPL_EDIT at position 2.
        Dim root As Integer = clsBPNetUserVerwBasisFkt.NewRight("KPL", "Kostenplanung", 0, 1, Db)
        Dim open As Integer = clsBPNetUserVerwBasisFkt.NewRight("KPL_OPEN", "Öffnen", root, 1, Db)
        clsBPNetUserVerwBasisFkt.NewRight("KPL_EDIT", "Bearbeiten", root, 2, Db)
        ' Inserted at 1, the new right moves the others down.
        Dim start As Integer = clsBPNetUserVerwBasisFkt.NewRight("KPL_START", "Starten", root, 1, Db)
        ' This child of KPL_START exists to show that deleting a right also deletes the rights
        ' below it.
        clsBPNetUserVerwBasisFkt.NewRight("KPL_START_AUTO", "Automatisch", start, 1, Db)
        ' The insertion at 1 moved KPL_OPEN from 1 to 2 and KPL_EDIT from 2 to 3.
        Assert.Equal({"KPL_START", "KPL_OPEN", "KPL_EDIT"}, Order(root))
        ' A short name that already exists is refused with 0, whatever position is asked for.
        ' ExistRight still gives the first right's id.
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.NewRight("KPL_OPEN", "", root, 4, Db))
        Assert.Equal(open, clsBPNetUserVerwBasisFkt.ExistRight("KPL_OPEN", Db))

        Dim team As Integer = clsBPNetUserVerwBasisFkt.NewGroup("Kalkulation", "", False, Db)
        clsBPNetUserVerwBasisFkt.GibRecht(team, open, Db)
        ' The second grant must not make a second row; the single row carries a 16-hex-digit
        ' CryptStr.
        clsBPNetUserVerwBasisFkt.GibRecht(team, open, Db)
        Dim granted = Rows("SELECT CryptStr FROM LNK_BenutzerGrp_RechtModul WHERE BenutzerGrpId = ? AND RechtModulId = ?", team, open)
        Assert.Matches("^[0-9A-F]{16}$", CStr(granted.Single()("CRYPTSTR")))
        clsBPNetUserVerwBasisFkt.NimmRecht(team, open, Db)
        Assert.Empty(Rows("SELECT * FROM LNK_BenutzerGrp_RechtModul WHERE BenutzerGrpId = ?", team))

        ' Deleting a right deletes the rights below it and closes the gap.
        clsBPNetUserVerwBasisFkt.GibRecht(team, start, Db)
        ' Deleting KPL_START (position 1) removes its child and its grant. The remaining rights
        ' close the gap: KPL_OPEN goes from 2 to 1 and KPL_EDIT from 3 to 2.
        Assert.True(clsBPNetUserVerwBasisFkt.DeleteRight("KPL_START", Db))
        Assert.Equal({"KPL_OPEN", "KPL_EDIT"}, Order(root))
        Assert.Equal({1, 2}, Rows("SELECT LfdNr FROM RechtModul WHERE ParentId = ? ORDER BY LfdNr", root).Select(Function(r) CInt(r("LFDNR"))).ToArray)
        Assert.Equal(0, clsBPNetUserVerwBasisFkt.ExistRight("KPL_START_AUTO", Db))
        Assert.Empty(Rows("SELECT * FROM LNK_BenutzerGrp_RechtModul WHERE BenutzerGrpId = ?", team))
    End Sub

    ''' <summary>
    ''' Flags returns one digit each for Lesen, Schreiben and Besitzer, such as "110", or "none"
    ''' when the group has no row for the object.
    ''' </summary>
    Private Shared Function Flags(team As Integer, kuerzel As String) As String
        Dim found = Rows("SELECT Lesen, Schreiben, Besitzer FROM LNK_BenutzerGrp_RechtDatei WHERE BenutzerGrpId = ? AND Typ = ? AND Kuerzel = ?", team, "PR", kuerzel)
        If found.Count = 0 Then Return "none"
        Return String.Join("", {"LESEN", "SCHREIBEN", "BESITZER"}.Select(Function(f) If(CBool(found.Single()(f)), "1", "0")))
    End Function

    <Fact>
    Public Sub ObjectRightsImplyTheLesserOnesAndAreTakenAwayWhenAllAreOff()
        Dim team As Integer = clsBPNetUserVerwBasisFkt.NewGroup("Einkauf", "", False, Db)
        ' Asking only for Besitzer gives all three flags, "111", because owning implies writing
        ' and reading.
        clsBPNetUserVerwBasisFkt.GibBerechtigung(team, "PR", "2025-07", False, False, True, Db)
        Assert.Equal("111", Flags(team, "2025-07"))
        ' A new grant replaces the flags rather than adding to them: read only now gives "100".
        clsBPNetUserVerwBasisFkt.GibBerechtigung(team, "PR", "2025-07", True, False, False, Db)
        Assert.Equal("100", Flags(team, "2025-07"))
        Assert.Matches("^[0-9A-F]{16}$", CStr(Rows("SELECT CryptStr FROM LNK_BenutzerGrp_RechtDatei WHERE BenutzerGrpId = ?", team).Single()("CRYPTSTR")))
        ' When all three flags are off, the row is removed instead of being kept with three zeros.
        clsBPNetUserVerwBasisFkt.GibBerechtigung(team, "PR", "2025-07", False, False, False, Db)
        Assert.Equal("none", Flags(team, "2025-07"))
    End Sub

    <Fact>
    Public Sub SuperUsersAndReadersAreTheMembersOfTheirGroups()
        ' The two groups are recognised by name alone; they are made here like any other group.
        Dim superUsers As Integer = clsBPNetUserVerwBasisFkt.NewGroup("SUPERUSERS", "", False, Db)
        Dim superReaders As Integer = clsBPNetUserVerwBasisFkt.NewGroup("SUPERREADERS", "", False, Db)
        Dim chef As Integer = clsBPNetUserVerwBasisFkt.NewUser("Chef", "", "", "pw", Db)
        Dim leser As Integer = clsBPNetUserVerwBasisFkt.NewUser("Leser", "", "", "pw", Db)
        Dim gast As Integer = clsBPNetUserVerwBasisFkt.NewUser("Gast", "", "", "pw", Db)
        ' This user is not added to SUPERUSERS. Its name alone must be enough for IsSuperUser.
        clsBPNetUserVerwBasisFkt.NewUser("SUPERUSER", "", "", "pw", Db)
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(chef, superUsers, Db)
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(leser, superReaders, Db)

        Assert.True(clsBPNetUserVerwBasisFkt.IsSuperUser("SUPERUSER", Db))
        ' Membership in SUPERUSERS counts both when the user is passed by id and when it is passed
        ' by name.
        Assert.True(clsBPNetUserVerwBasisFkt.IsSuperUser(chef, Db))
        Assert.True(clsBPNetUserVerwBasisFkt.IsSuperUser("Chef", Db))
        ' Being a member of SUPERREADERS makes a user a reader, not a super user. A user in
        ' neither group is neither.
        Assert.False(clsBPNetUserVerwBasisFkt.IsSuperUser(leser, Db))
        Assert.True(clsBPNetUserVerwBasisFkt.IsSuperReader("Leser", Db))
        Assert.False(clsBPNetUserVerwBasisFkt.IsSuperReader(gast, Db))
        Assert.False(clsBPNetUserVerwBasisFkt.IsSuperUser(gast, Db))
    End Sub
End Class
