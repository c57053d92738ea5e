Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OleDbStandIn
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the AldeTra.INI beside them whose folders lie in a folder of their own
''' (ALDETRA_INI_DIR). The data, as the installation and earlier work leave it: the cost-group
''' catalogues in SYSTEM\DPOOL.BP3DB (DIN 276:2008 "DIN06" with its cost group 300, and the
''' customer's own catalogue "EIGEN1"), PROJEKT.BP3DB made from config/PROJEKT.sql with the project
''' 2024-01 (11) and its estimate "Kostenschätzung" (21) after DIN06, and the estimate's file
''' BKB\2024-01.BP3KS from config/KS.sql with the project row and cost group 300. There is no licence
''' file, so the licence server refuses.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = PrepareIni()
    Private ReadOnly Installed As Boolean = Install()

    Private Function PrepareIni() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim ini As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"))
        ini = ini.Replace(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/AldeTra/", folder & "/")
        File.WriteAllText(Path.Combine(folder, "AldeTra.INI"), ini)
        For Each name As String In {"System", "Projekt", "BKB", "Lizenz", "Strukturen", "User"}
            Directory.CreateDirectory(Path.Combine(folder, name))
        Next
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        Return folder
    End Function

    Private Sub NewDatabase(database As String, schema As String)
        File.WriteAllBytes(database, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
            If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
        Next
    End Sub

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

    Private Function Install() As Boolean
        File.WriteAllBytes(WinPfad("SYSTEM") & "DPOOL.BP3DB", New Byte() {})
        Dim din06 As New cKoKostenGrpHead With {.Name = "DIN06", .Bezeichnung = "DIN 276:2008", .StrukTiefe = 3}
        din06.Speichern()
        Dim kg300 As New cKoKostenGrpDetail With {.HeadID = din06.ID, .DINNummer = "300", .Bezeichnung = "Bauwerk - Baukonstruktionen", .Stufe = 1}
        kg300.Speichern()
        Dim eigen As New cKoKostenGrpHead With {.Name = "EIGEN1", .Bezeichnung = "Eigene Gliederung", .StrukTiefe = 1, .VonKunde = True}
        eigen.Speichern()

        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        NewDatabase(projekt, "PROJEKT.sql")
        Execute(projekt, "INSERT INTO Projekt (ID, ProNr, ProBez, Projektstatus) VALUES (?, ?, ?, ?)", 11, "2024-01", "Neubau Grundschule", True)
        Execute(projekt, "INSERT INTO BKBNet (ID, ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung) VALUES (?, ?, ?, ?, ?, ?)", 21, 11, "DIN06", 0, 1, "Kostenschätzung")

        Dim schaetzung As String = WinPfad("BKB") & "2024-01.BP3KS"
        NewDatabase(schaetzung, "KS.sql")
        ' The detail class completes its table as the program's load does (a row with ID -1).
        Dim probe As New cKoBKBNetDetail With {.ID = -1}
        CType(probe, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = schaetzung
        probe.Laden_NoMsg()
        Dim root As New cKoBKBNetDetail With {.KoID = 21, .Kennung = "PRONR", .ParentID = 0, .Nr = "2024-01", .Bezeichnung = "Neubau Grundschule", .LfdNr = 1, .HierStufe = 0}
        CType(root, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = schaetzung
        root.Speichern()
        Dim kg As New cKoBKBNetDetail With {.KoID = 21, .Kennung = "DINNR", .ParentID = root.ID, .Nr = "300", .Bezeichnung = "Bauwerk - Baukonstruktionen",
                                            .LfdNr = 1, .HierStufe = 1, .GPSchaetz = 1250000D, .GPBudget = 1300000D, .MWSt = 19}
        CType(kg, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = schaetzung
        kg.Speichern()
        Return True
    End Function

    ''' <summary>
    ''' Runs the action as a user would meet it: every message box is read and answered with OK
    ''' (Mono's message box keeps its text in msgbox_text).
    ''' </summary>
    Friend Function Run(action As Action) As List(Of String)
        Dim messages As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then
                            messages.Add(CStr(text.GetValue(box)))
                            box.DialogResult = DialogResult.OK
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return messages
    End Function

    ''' <summary>
    ''' Opens the main window as the program does after the start, hands it to the action once it is
    ''' shown and closes it; gives the messages shown meanwhile. prepare sees the window before it loads.
    ''' </summary>
    Friend Function ShowMainWindow(action As Action(Of frmStart), Optional prepare As Action(Of frmStart) = Nothing) As List(Of String)
        Dim failure As Exception = Nothing
        Dim messages = Run(Sub() failure = OpenMainWindow(action, prepare))
        If failure IsNot Nothing Then Throw New Exception("The main window failed", failure)
        Return messages
    End Function

    ''' <summary>Runs the main window until the action, called once it is shown, has ended; gives the action's failure.</summary>
    Friend Function OpenMainWindow(action As Action(Of frmStart), Optional prepare As Action(Of frmStart) = Nothing) As Exception
        Dim failure As Exception = Nothing
        Dim form As New frmStart
        If prepare IsNot Nothing Then prepare(form)
        AddHandler form.Shown, Sub()
                                   Try
                                       action(form)
                                   Catch ex As Exception
                                       failure = ex
                                   Finally
                                       form.Close()
                                   End Try
                               End Sub
        Application.Run(form)
        If Not form.IsDisposed Then form.Dispose()
        Return failure
    End Function

    Friend Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single, T)
    End Function
End Module
