' Example host of 009_QualeviaAldeTraUserverwaltungBPN, doing the user administration's part: it makes
' the empty USER.BP3DB from USER.sql in the LIZENZ folder when it is not there, creates a user (with its
' own group) and the group SUPERUSERS, puts the user in it and prints what the database then says.
' Usage: QualeviaAldeTraUserverwaltungBPN.Example.exe [user] [password]
Imports System.IO
Imports Qualevia.AldeTra.Userverwaltung.BPNetUserVerw

Module Program
    Function Main(args As String()) As Integer
        Dim database As String = WinPfad("LIZENZ") & "USER.BP3DB"
        If Not UexistNet(database, False, True) Then
            File.WriteAllBytes(database, New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "USER.sql"))
                If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
            Next
        End If
        Dim name As String = If(args.Length > 0, args(0), "Planer")
        Dim password As String = If(args.Length > 1, args(1), "geheim")

        Dim id As Integer = clsBPNetUserVerwBasisFkt.NewUser(name, name, "Beispiel", password, "")
        If id = 0 Then id = CInt(clsBPNetUserVerwBasisFkt.ExistUser(name, ""))
        Dim superUsers As Integer = clsBPNetUserVerwBasisFkt.NewGroup("SUPERUSERS", "Super user", False, "")
        If superUsers = 0 Then superUsers = CInt(clsBPNetUserVerwBasisFkt.ExistGroup("SUPERUSERS", ""))
        clsBPNetUserVerwBasisFkt.FuegeZuGrpHinzu(id, superUsers, "")

        Console.WriteLine("user " & name & ": id " & id & ", own group " & clsBPNetUserVerwBasisFkt.GetGrpIdOfUser(id, ""))
        Console.WriteLine("super user: " & clsBPNetUserVerwBasisFkt.IsSuperUser(id, "") & ", super reader: " & clsBPNetUserVerwBasisFkt.IsSuperReader(id, ""))
        Return 0
    End Function
End Module
