' Example host of 056_QualeviaAldeTraBPStrukturIdRetur: picks a node of the project structure, as the
' project filter does. The installation's part: when the PROJEKT folder has no PROJEKT.BP3DB, it is made
' from PROJEKT.sql with a small structure (Projektorganisation, Hochbau, Tiefbau). The picker first logs
' in, and the licence server refuses: click its message away; then pick a node and press OK.
' Usage: QualeviaAldeTraBPStrukturIdRetur.Example.exe [structure id to start on]
Imports System.IO
Imports OleDbStandIn
Imports Qualevia.AldeTra.BPStrukturIdReturn

Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        Dim database As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        If Not UexistNet(database, False, True) Then
            File.WriteAllBytes(database, New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROJEKT.sql"))
                If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
            Next
            Using connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & database)
                connection.Open()
                For Each node In {(1, "Projektorganisation", 0), (2, "Hochbau", 1), (3, "Tiefbau", 1)}
                    Dim insert As New OleDbCommand("INSERT INTO Projektverwaltung (ID, StrukturBez, ParentKey, LfdNr) VALUES (?, ?, ?, ?)", connection)
                    insert.Parameters.AddWithValue("?", node.Item1)
                    insert.Parameters.AddWithValue("?", node.Item2)
                    insert.Parameters.AddWithValue("?", node.Item3)
                    insert.Parameters.AddWithValue("?", node.Item1)
                    insert.ExecuteNonQuery()
                Next
            End Using
        End If

        Dim picker As New clsStrukturIdReturn With {.StrukturID = If(args.Length > 0, CInt(args(0)), 0)}
        If Not picker.Start_Struktur_Auswahl() Then
            Console.WriteLine("no structure")
            Return 1
        End If
        Console.WriteLine("OK: " & picker.OK_Pressed & ", structure " & picker.StrukturID & " " & picker.StrukturBezeichnung)
        Return 0
    End Function
End Module
