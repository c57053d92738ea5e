Imports System.Data
Imports System.IO
Imports OleDbStandIn
Imports Qualevia.Allgemein.DB

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The installation's part: a new, empty USER.BP3DB made from config/USER.sql in the LIZENZ folder of
''' the AldeTra.INI beside the tests, where the user administration looks for it.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly UserDB As String = NewUserDB()

    Private Function NewUserDB() As String
        Dim database As String = WinPfad("LIZENZ") & "USER.BP3DB"
        File.WriteAllBytes(database, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "USER.sql"))
            If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
        Next
        Return database
    End Function

    ''' <summary>The rows that a query with its values as parameters gives.</summary>
    Friend Function Rows(sql As String, ParamArray values As Object()) As List(Of DataRow)
        Using connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & UserDB),
              command As New OleDbCommand(sql, connection)
            For Each value As Object In values
                command.Parameters.AddWithValue("?", value)
            Next
            Dim table As New DataTable
            connection.Open()
            table.Load(command.ExecuteReader())
            Return table.Rows.Cast(Of DataRow).ToList
        End Using
    End Function
End Module
