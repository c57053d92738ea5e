Imports System.IO
Imports System.Reflection
Imports Qualevia.AldeTra.BPNET_MDI_lesenLB
Imports Qualevia.Allgemein.DB

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's folders of the AldeTra.INI beside the tests: the LB folder and the sketch folder are
''' emptied for each test, and the empty LB template STRUKTUREN\LBStruk.bp3lb and LB\LBINHALT.BP3DB are
''' made from their schemas as the program's start does. The sample MDI files and sketches (058's Beispiel folder) lie beside
''' the tests.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly Beispiel As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Beispiel")

    Friend Function LB() As String
        Return WinPfad("LB", False)
    End Function

    Friend Function Skizzen() As String
        Return WinPfad("LBSKIZZE", False)
    End Function

    Friend Sub CleanFolders()
        For Each folder As String In {LB(), Skizzen()}
            For Each file As String In Directory.GetFiles(folder)
                IO.File.Delete(file)
            Next
        Next
        For Each database As String() In {New String() {WinPfad("STRUKTUREN", False) & "LBStruk.bp3lb", "LBStruk.sql"},
                                          New String() {LB() & "LBINHALT.BP3DB", "LBINHALT.sql"}}
            If File.Exists(database(0)) Then Continue For
            File.WriteAllBytes(database(0), New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, database(1)))
                If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database(0), statement)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The user's part of an import in the shown main window: the options, the sketch folder as the
    ''' folder dialog leaves it in lblPfad, and the files as the file dialog hands them to the import
    ''' (MDI_Read_Work). Gives back the texts of the message boxes that the import showed.
    ''' </summary>
    Friend Function Import(files As String(), ascii As Boolean, update As Boolean, Optional sketches As String = Nothing, Optional quelle As String = "HOC") As List(Of String)
        Using main As New frmMain
            main.Show()
            CType(Find(main, If(ascii, "optAscii", "optAnsi")), RadioButton).Checked = True
            CType(Find(main, If(update, "optTextUpdate", "optTextNeu")), RadioButton).Checked = True
            CType(Find(main, "chkSkizzenKopieren"), CheckBox).Checked = sketches IsNot Nothing
            Find(main, "lblPfad").Text = sketches
            Find(main, "txtQuelle").Text = quelle
            Dim work As MethodInfo = GetType(frmMain).GetMethod("MDI_Read_Work", BindingFlags.NonPublic Or BindingFlags.Instance)
            Return MessagesOf(Sub() work.Invoke(main, {files.Select(Function(file) Path.Combine(Beispiel, file)).ToArray()}))
        End Using
    End Function

    Private Function Find(form As Form, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' Runs the action and closes every message box it shows, giving back their texts (Mono's
    ''' message box keeps its text in the field msgbox_text).
    ''' </summary>
    Private Function MessagesOf(action As Action) As List(Of String)
        Dim messages As New List(Of String)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text Is Nothing Then Continue For
                        messages.Add(CStr(text.GetValue(box)))
                        box.Close()
                    Next
                End Sub
            closer.Start()
            action()
        End Using
        Return messages
    End Function

    Friend Function Rows(database As String, sql As String) As List(Of Hashtable)
        Return BPDBEngine.SetUpSELECT(database, sql)
    End Function
End Module
