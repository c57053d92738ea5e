Imports System.IO
Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.Allgemein.DB

' Does the caller's part for AdressManager (as the text editor's ClassAdressStarter does): makes the
' address databases anew from their schemas with the sample rows of Beispieldaten.sql, in the folders
' of the AldeTra.INI beside it, and starts AdressManager.exe with one argument of Chr(158)-separated
' fields: module, address shown first, address database, view mode, contact person, caption.
Module Program
    Private ReadOnly Databases As New Dictionary(Of String, DbPath.DatabaseEnum) From {
        {"ADRESSEN", DbPath.DatabaseEnum.DB_ADRESSEN},
        {"AdrVorgabe", DbPath.DatabaseEnum.DB_AdrVorgabe},
        {"LBINHALT", DbPath.DatabaseEnum.DB_LBINHALT},
        {"PROJEKT", DbPath.DatabaseEnum.DB_Projekt}}

    Function Main() As Integer
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        For Each database In Databases
            Dim file As String = DbPath.GetDbPath(database.Value)
            IO.File.WriteAllBytes(file, New Byte() {})
            Run(file, Path.Combine(folder, database.Key & ".sql"))
        Next
        Dim target As String = ""
        For Each line As String In IO.File.ReadAllLines(Path.Combine(folder, "Beispieldaten.sql"))
            If line.StartsWith("-- ") AndAlso line.EndsWith(".BP3DB") Then
                target = DbPath.GetDbPath(Databases(line.Substring(3, line.Length - 9)))
            ElseIf line <> "" AndAlso Not line.StartsWith("--") Then
                BPDBEngine.SetUpNonSELECT(target, line)
            End If
        Next

        Dim argument As String = String.Join(Chr(158), "ADR", "1", DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), "", "", "AdressManager - Beispiel")
        Dim manager As Process = Process.Start(Path.Combine(folder, "AdressManager.exe"), """" & argument & """")
        manager.WaitForExit()
        Return manager.ExitCode
    End Function

    Private Sub Run(database As String, schema As String)
        For Each statement As String In IO.File.ReadAllLines(schema)
            If statement <> "" AndAlso Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
        Next
    End Sub
End Module
