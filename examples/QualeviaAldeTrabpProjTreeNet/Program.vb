' Example host of 054_QualeviaAldeTrabpProjTreeNet: opens the project tree as the start menu does, with
' the menu's constant (1100 projects in their structure, 1400 estimates, 2200 room books, 3200 LVs,
' 4200 orders, 4400 payments ...), and prints the call parameters of what was picked. The installation's
' part: the empty project database STRUKTUREN\PRJSTRUK.BP3DB made from PROJEKT.sql, from which the tree
' makes PROJEKT.BP3DB with its root, and one project when there is none. The licence server refuses:
' click its messages away, then pick a project (the tree, the flat list, search and filter are there)
' and press OK.
' Usage: QualeviaAldeTrabpProjTreeNet.Example.exe [menu constant]
Imports System.IO
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea
Imports Qualevia.AldeTra.bp_ProjTreeNet

Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        Dim template As String = WinPfad("STRUKTUREN") & "PRJSTRUK.BP3DB"
        If Not UexistNet(template, False, True) Then
            File.WriteAllBytes(template, New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROJEKT.sql"))
                If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(template, statement)
            Next
        End If

        Dim tree As New clsProjTree
        If lGetProjektAnzahl() = 0 Then
            Dim project As New cBaseProjekt With {.ProNr = "2024-01", .ProBez = "Neubau Grundschule", .Projektstatus = True}
            project.Speichern()
        End If
        If tree.ShowTree(If(args.Length > 0, CInt(args(0)), 1100)) Then
            Console.WriteLine("picked: " & tree.OutAufrufparameter.Replace(Chr(158), " | "))
        Else
            Console.WriteLine("nothing picked")
        End If
        Return 0
    End Function
End Module
