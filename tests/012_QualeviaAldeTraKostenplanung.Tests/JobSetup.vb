Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

''' <summary>
''' What the tests of frmStart's jobs share: projects of their own beside TestSetup's (each with an
''' estimate after DIN 276:2008 whose file holds the project row, cost group 300 and the rows a test
''' adds), the main window opened on such an estimate, clicks on its menus and ribbon as a user
''' makes them, and the answers to the dialogs that a job opens.
''' </summary>
Friend Module JobSetup

    ''' <summary>
    ''' A project with one estimate after DIN06: gives the estimate's row of cost group 300, whose
    ''' FullDatabaseName is the estimate's file.
    ''' </summary>
    Friend Function NeuesProjekt(proID As Integer, proNr As String, bkbnetID As Integer) As cKoBKBNetDetail
        Assert.NotNull(TestSetup.IniFolder)
        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        TestSetup.Execute(projekt, "INSERT INTO Projekt (ID, ProNr, ProBez, Projektstatus) VALUES (?, ?, ?, ?)", proID, proNr, "Projekt " & proNr, True)
        TestSetup.Execute(projekt, "INSERT INTO BKBNet (ID, ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung) VALUES (?, ?, ?, ?, ?, ?)",
                          bkbnetID, proID, "DIN06", 0, 1, "Schätzung " & proNr)

        Dim schaetzung As String = WinPfad("BKB") & proNr & ".BP3KS"
        NeueDatenbank(schaetzung, "KS.sql", "Massen.sql")
        Dim probe As New cKoBKBNetDetail With {.ID = -1}
        Datei(probe, schaetzung)
        probe.Laden_NoMsg()
        Dim root As cKoBKBNetDetail = Zeile(schaetzung, New cKoBKBNetDetail With {.KoID = bkbnetID, .Kennung = "PRONR", .ParentID = 0, .Nr = proNr, .Bezeichnung = "Projekt " & proNr, .LfdNr = 1, .HierStufe = 0})
        Return Zeile(schaetzung, New cKoBKBNetDetail With {.KoID = bkbnetID, .Kennung = "DINNR", .ParentID = root.ID, .Nr = "300", .Bezeichnung = "Bauwerk - Baukonstruktionen",
                                                           .LfdNr = 1, .HierStufe = 1, .MWSt = 19, .GPSchaetzErrechnet = True})
    End Function

    ''' <summary>A position of the estimate below parent (a free entry of type POSITION).</summary>
    Friend Function Position(parent As cKoBKBNetDetail, nr As String, bezeichnung As String, menge As Double, ep As Decimal, Optional dimension As String = "m2") As cKoBKBNetDetail
        Return Zeile(parent.FullDatabaseName, New cKoBKBNetDetail With {.KoID = parent.KoID, .Kennung = "FRENR", .FRENRTyp = "POSITION", .ParentID = parent.ID, .Nr = nr,
                                                                         .Bezeichnung = bezeichnung, .Dimension = dimension, .Menge = menge, .EP = ep, .EPFaktor = 1,
                                                                         .EPZuschlag = ep, .GPSchaetz = CDec(menge) * ep, .MWSt = 19, .LfdNr = parent.ID * 100 + CInt(Val(nr)),
                                                                         .HierStufe = 2})
    End Function

    Friend Function Zeile(datenbank As String, detail As cKoBKBNetDetail) As cKoBKBNetDetail
        Datei(detail, datenbank)
        detail.Speichern()
        Return detail
    End Function

    Private Sub Datei(detail As cKoBKBNetDetail, datenbank As String)
        CType(detail, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = datenbank
    End Sub

    ''' <summary>An empty database made from the schema files beside the tests.</summary>
    Friend Sub NeueDatenbank(datenbank As String, ParamArray schemas As String())
        File.WriteAllBytes(datenbank, New Byte() {})
        For Each schema As String In schemas
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
                If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(datenbank, statement)
            Next
        Next
    End Sub

    ''' <summary>Opens the main window on the estimate of the project and hands both to the action.</summary>
    Friend Function MitSchaetzung(proID As Integer, bkbnetID As Integer, action As Action(Of frmStart, C1FlexGridClassic)) As List(Of String)
        Return TestSetup.ShowMainWindow(
            Sub(form)
                MainWindowUser.OpenEstimate(form, proID, "DIN06", bkbnetID)
                action(form, MainWindowUser.Grid(form))
            End Sub)
    End Function

    ''' <summary>
    ''' Opens the main window as a call from the start menu does (the action code and the ids that
    ''' its command line names) and hands it to the action once it is shown.
    ''' </summary>
    Friend Function MitAufruf(code As Integer, proID As Integer, bkbnetID As Integer, action As Action(Of frmStart)) As List(Of String)
        Return TestSetup.ShowMainWindow(action,
            Sub(form)
                For Each direktaufruf In {("_StartmenueDirektaufrufKonstante", code), ("_StartmenueDirektaufrufPRJID", proID), ("_StartmenueDirektaufrufBKBNETID", bkbnetID)}
                    GetType(frmStart).GetField(direktaufruf.Item1, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, direktaufruf.Item2)
                Next
                ' Windows activates the window before it is shown (Mono without a window manager does not).
                AddHandler form.Load, Sub() GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {EventArgs.Empty})
            End Sub)
    End Function

    ''' <summary>The grid row of the estimate's row detail.</summary>
    Friend Function GridZeile(grid As C1FlexGridClassic, detail As cKoBKBNetDetail) As Integer
        Return grid.FindRow("D" & detail.ID)
    End Function

    ''' <summary>A member of the window that is no child control (menu items, ribbon items, fields).</summary>
    Friend Function Feld(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            Dim p As PropertyInfo = type.GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            Dim f As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>
    ''' A click on a menu item (also one whose menu is closed), toolbar button or ribbon item of the
    ''' window, by its name: the item raises its Click.
    ''' </summary>
    Friend Sub Klick(target As Object, name As String)
        Dim item As Object = Feld(target, name)
        If TypeOf item Is ToolStripItem Then
            Assert.True(DirectCast(item, ToolStripItem).Enabled, name & " is disabled")
        End If
        item.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(EventArgs)}, Nothing).Invoke(item, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>The dialogs that a MitDialog has answered (each is answered once).</summary>
    Private ReadOnly beantwortet As New HashSet(Of Form)

    ''' <summary>
    ''' Runs the action while the next dialog of type T that opens gets handled by answer (once;
    ''' nested calls answer the dialogs one after the other). The windows left open take clicks
    ''' again afterwards (they are enabled all the same, so that a failing test can close them).
    ''' </summary>
    Friend Sub MitDialog(Of T As Form)(answer As Action(Of T), action As Action)
        Dim done As Boolean = False
        Using timer As New Timer With {.Interval = 60}
            AddHandler timer.Tick,
                Sub()
                    If done Then Return
                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If TypeOf open Is T AndAlso open.Visible AndAlso Not beantwortet.Contains(open) Then
                            done = True
                            beantwortet.Add(open)
                            ' A shown dialog is the active window, as Windows makes it (Mono
                            ' without a window manager raises no Activated).
                            If Form.ActiveForm IsNot open Then
                                GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(open, {EventArgs.Empty})
                            End If
                            answer(DirectCast(open, T))
                            Exit For
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Dim disabled As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso Not f.Enabled).ToList()
        disabled.ForEach(Sub(f) f.Enabled = True)
        Assert.Empty(disabled.Select(Function(f) f.Text))
    End Sub

    ''' <summary>
    ''' Runs the action while every open-file dialog that it shows is answered with the file (Mono's
    ''' dialog: its folder is the file's, its name field the file, then Open).
    ''' </summary>
    Friend Sub MitDatei(datei As String, action As Action)
        Dim dialogForm As Type = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        Using timer As New Timer With {.Interval = 60}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If open.GetType() IsNot dialogForm OrElse Not open.Visible Then Continue For
                        Dim dialog = TryCast(dialogForm.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open), FileDialog)
                        If dialog Is Nothing Then Continue For
                        timer.Stop()
                        Dim view As Object = GetType(FileDialog).GetField("mwfFileView", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
                        view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, Path.GetDirectoryName(datei)})
                        DirectCast(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Control).Text = datei
                        Dim open2 As Button = DirectCast(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button)
                        open.BeginInvoke(New Action(Sub()
                                                        open2.PerformClick()
                                                        timer.Start()
                                                    End Sub))
                    Next
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>The rows of a table of a database, each a map of its upper-case column names.</summary>
    Friend Function Lies(datenbank As String, sql As String) As List(Of Hashtable)
        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(datenbank, sql)
    End Function

    Private ReadOnly StrukturenDa As Boolean = MacheStrukturen()

    Private Function MacheStrukturen() As Boolean
        Assert.NotNull(TestSetup.IniFolder)
        NeueDatenbank(WinPfad("STRUKTUREN") & "lbdistru32.bp3lb", "KS.sql", "Massen.sql")
        NeueDatenbank(WinPfad("STRUKTUREN") & "LVSTRUK.BP3LV", "Massen.sql")
        NeueDatenbank(WinPfad("STRUKTUREN") & "LbInhaltStruk.BP3LB", "LBINHALT.sql")
        If Not File.Exists(WinPfad("SYSTEM") & "DATDRUCK.BP3DB") Then NeueDatenbank(WinPfad("SYSTEM") & "DATDRUCK.BP3DB", "DATDRUCK.Kopfzeilen.sql")
        NeueDatenbank(WinPfad("STRUKTUREN") & "BKBNetDruStru.BP3KS", "BKBNetDruStru.sql")
        NeueDatenbank(WinPfad("STRUKTUREN") & "DRUCKSTRUK.BP3DB", "Druckauftrag.sql")
        For Each ordner As String In {"LV", "LB", "KALKULATION"}
            Directory.CreateDirectory(WinPfad(ordner))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The installation's folders and empty databases that the program copies: a new estimate
    ''' file, a new LV file and the LB contents; the print lists, and the print job's template and
    ''' job description.
    ''' </summary>
    Friend Sub Strukturen()
        Assert.True(StrukturenDa)
    End Sub

    ''' <summary>
    ''' Runs the action while an outside program of the suite stands in the program folder as a
    ''' script that notes how it is called (its path and arguments); gives that call.
    ''' </summary>
    Friend Function Aufruf(programm As String, action As Action) As String
        Dim datei As String = WinPfad("PROGRAMM") & programm
        Dim notiz As String = IO.Path.Combine(TestSetup.IniFolder, programm & ".txt")
        IO.File.WriteAllText(datei, "#!/bin/sh" & vbLf & "echo ""$0 $*"" > """ & notiz & ".neu"" && mv """ & notiz & ".neu"" """ & notiz & """" & vbLf)
        Process.Start("chmod", "+x """ & IO.Path.GetFullPath(datei) & """").WaitForExit()
        Try
            action()
            Dim bis As Date = Date.Now.AddSeconds(20)
            While Not IO.File.Exists(notiz) AndAlso Date.Now < bis
                Threading.Thread.Sleep(200)
            End While
            Return IO.File.ReadAllText(notiz).Trim()
        Finally
            IO.File.Delete(datei)
            IO.File.Delete(notiz)
        End Try
    End Function

    ''' <summary>
    ''' The installation's program of that name (beside the tests) where the main window looks for it,
    ''' below PROGRAMM; gives its path there.
    ''' </summary>
    Friend Function Installiert(programm As String) As String
        Dim pfad As String = FunktionenNET.GetEXEmitPfad(programm)
        Process.Start("ln", "-sfn """ & AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & """ """ & IO.Path.GetDirectoryName(pfad) & """").WaitForExit()
        Return pfad
    End Function

    ''' <summary>
    ''' Ends the running processes of a program placed by Installiert and takes the place away again, so
    ''' that later tests do not start it.
    ''' </summary>
    Friend Sub Deinstalliert(pfad As String)
        For Each p As Process In Laufend(pfad)
            p.Kill()
            p.WaitForExit()
        Next
        Process.Start("rm", "-f """ & IO.Path.GetDirectoryName(pfad) & """").WaitForExit()
    End Sub

    ''' <summary>The running processes of the program at that path.</summary>
    Friend Function Laufend(pfad As String) As List(Of Process)
        Return Process.GetProcesses().Where(
            Function(p)
                Try
                    Return IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(pfad)
                Catch ex As IO.IOException
                    Return False
                End Try
            End Function).ToList()
    End Function
End Module
