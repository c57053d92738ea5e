Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OleDbStandIn

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the default AldeTra.INI in a folder of their own (ALDETRA_INI_DIR); the
''' installation's part is a new PROJEKT.BP3DB and USER.BP3DB made from config/PROJEKT.sql and
''' config/USER.sql. There is no licence file, as on a machine where the product was never activated.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = PrepareIni()
    Friend ReadOnly ProjektDB As String = NewDatabase(WinPfad("PROJEKT") & "PROJEKT.BP3DB", "PROJEKT.sql")
    Friend ReadOnly UserDB As String = NewDatabase(WinPfad("LIZENZ") & "USER.BP3DB", "USER.sql")
    Friend ReadOnly LicenceFile As String = WinPfad("LIZENZ") & "LICENSE.BP3DB"

    Private Function PrepareIni() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(folder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        Return folder
    End Function

    Private Function NewDatabase(database As String, schema As String) As String
        File.WriteAllBytes(database, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
            If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
        Next
        File.Delete(WinPfad("LIZENZ") & "LICENSE.BP3DB")
        Return database
    End Function

    ''' <summary>Runs SQL with its values as parameters.</summary>
    Friend Sub Execute(database As String, sql As String, ParamArray values As Object())
        Using connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & database)
            connection.Open()
            Using command As New OleDbCommand(sql, connection)
                For Each value As Object In values
                    command.Parameters.AddWithValue("?", value)
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The structure: Projektorganisation (1) with Hochbau (2, and below it Schulen, 3), Tiefbau (4)
    ''' and the archive node (5), which ProVers names.
    ''' </summary>
    Friend Sub FillStructure()
        Execute(ProjektDB, "DELETE FROM Projektverwaltung")
        Execute(ProjektDB, "DELETE FROM ProVers")
        For Each node In {(1, "Projektorganisation", 0), (2, "Hochbau", 1), (3, "Schulen", 2), (4, "Tiefbau", 1), (5, "Archiv", 1)}
            Execute(ProjektDB, "INSERT INTO Projektverwaltung (ID, StrukturBez, ParentKey, LfdNr) VALUES (?, ?, ?, ?)", node.Item1, node.Item2, node.Item3, node.Item1)
        Next
        Execute(ProjektDB, "INSERT INTO ProVers (Vers_ArchivID) VALUES (?)", 5)
    End Sub

    ''' <summary>
    ''' Runs the action as a user would meet it: every message box is read and answered, and every other
    ''' modal dialog, once it waits for the user (no message box open), is handed once to the answer
    ''' (Mono's message box keeps its text in msgbox_text). A failed answer closes the dialog and fails.
    ''' </summary>
    Friend Function Run(action As Action, Optional answer As Action(Of Form) = Nothing, Optional reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim messages As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim open = Application.OpenForms.Cast(Of Form).ToList()
                    Dim boxes = open.Where(Function(f) f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing).ToList()
                    For Each box As Form In boxes
                        messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                        box.DialogResult = reply
                    Next
                    If boxes.Count > 0 OrElse answer Is Nothing Then Return
                    For Each form As Form In open
                        If form.Modal AndAlso answered.Add(form) Then
                            ' Answered from the dialog's own message loop, so that the timer goes on
                            ' reading the message boxes that the answer opens.
                            form.BeginInvoke(Sub()
                                                 Try
                                                     answer(form)
                                                 Catch ex As Exception
                                                     failure = ex
                                                     form.Close()
                                                 End Try
                                             End Sub)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        If failure IsNot Nothing Then Throw New Exception("The answer to the dialog failed", failure)
        Return messages
    End Function

    Friend Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single, T)
    End Function
End Module
