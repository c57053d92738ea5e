Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OleDbStandIn

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the default AldeTra.INI in a folder of their own (ALDETRA_INI_DIR). The
''' installation's part: the empty project database STRUKTUREN\PRJSTRUK.BP3DB made from
''' config/PROJEKT.sql, from which the project tree makes PROJEKT.BP3DB itself, and the object data of
''' one project (OBJEKT\2025-01.BP3OB from config/OBJEKT.sql). There is no licence file.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = PrepareIni()
    Friend ReadOnly ProjektDB As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
    Friend ReadOnly ObjektDB As String = WinPfad("OBJEKT") & "2025-01.BP3OB"
    Private ReadOnly Installed As Boolean = Install()

    Private Function PrepareIni() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(folder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        Return folder
    End Function

    Private Sub NewDatabase(database As String, schema As String)
        File.WriteAllBytes(database, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
            If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
        Next
    End Sub

    Private Function Install() As Boolean
        File.Delete(ProjektDB)
        File.Delete(WinPfad("LIZENZ") & "LICENSE.BP3DB")
        NewDatabase(WinPfad("STRUKTUREN") & "PRJSTRUK.BP3DB", "PROJEKT.sql")
        NewDatabase(ObjektDB, "OBJEKT.sql")
        Return True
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

    ''' <summary>
    ''' The projects, once the project tree has made PROJEKT.BP3DB with its root "Projektorganisation" (1):
    ''' the structure Hochbau (2) with Schulen (3) below it, and Tiefbau (4); the projects 2024-01 (11,
    ''' Schulen; two estimates, a room book), 2024-02 (12, Hochbau; LVs 01 and 02), 2025-01 (13,
    ''' Tiefbau; LV 01, object data with an order and its payment) and 2025-02 (14, not assigned).
    ''' </summary>
    Friend Sub EnsureProjects()
        Static done As Boolean
        If done Then Return
        done = True
        Run(Sub()
                Dim root As New clsProjTree
            End Sub)
        For Each node In {(2, "Hochbau", 1, 1), (3, "Schulen", 2, 2), (4, "Tiefbau", 1, 1)}
            Execute(ProjektDB, "INSERT INTO Projektverwaltung (ID, StrukturBez, ParentKey, StrukturTiefe, LfdNr) VALUES (?, ?, ?, ?, ?)", node.Item1, node.Item2, node.Item3, node.Item4, node.Item1)
        Next
        For Each project In {(11, "2024-01", "Neubau Grundschule", 3), (12, "2024-02", "Umbau Rathaus", 2), (13, "2025-01", "Kanal Nord", 4)}
            Execute(ProjektDB, "INSERT INTO Projekt (ID, ProNr, ProBez, StrukturId, Projektstatus) VALUES (?, ?, ?, ?, ?)", project.Item1, project.Item2, project.Item3, project.Item4, True)
        Next
        Execute(ProjektDB, "INSERT INTO Projekt (ID, ProNr, ProBez, Projektstatus) VALUES (?, ?, ?, ?)", 14, "2025-02", "Ohne Zuordnung", True)
        For Each estimate In {(21, "Kostenschätzung", 1), (22, "Kostenberechnung", 2)}
            Execute(ProjektDB, "INSERT INTO BKBNet (ID, ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung) VALUES (?, ?, ?, ?, ?, ?)", estimate.Item1, 11, "DIN06", 0, estimate.Item3, estimate.Item2)
        Next
        Execute(ProjektDB, "INSERT INTO TabProRb (ProjektID) VALUES (?)", 11)
        For Each lv In {(31, 12, "01", "Rohbau", 1), (32, 12, "02", "Ausbau", 3), (33, 13, "01", "Kanalbau", 2)}
            Execute(ProjektDB, "INSERT INTO LVHeader (ID, ProjektID, LVNr, LVBezeichnung, LVStatus) VALUES (?, ?, ?, ?, ?)", lv.Item1, lv.Item2, lv.Item3, lv.Item4, lv.Item5)
        Next
        Execute(ProjektDB, "INSERT INTO TBPROJOBJ (LIDPROJ) VALUES (?)", 13)
        Execute(ObjektDB, "INSERT INTO tblAuftrag (IDAuf, sAufNr, nUntNr, sAufBez, sSuchname) VALUES (?, ?, ?, ?, ?)", 41, "A1", 0, "Erdarbeiten", "Tiefbau GmbH")
        Execute(ObjektDB, "INSERT INTO tblZahlung (lIDZahl, IdAufZahl, sKZAZ, nAZNr, sAZBez) VALUES (?, ?, ?, ?, ?)", 51, 41, "AZ", 1, "1. Abschlag")
    End Sub

    Friend Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single, T)
    End Function
End Module
