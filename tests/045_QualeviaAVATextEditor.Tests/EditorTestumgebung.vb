Imports System.IO
Imports Qualevia.Allgemein.DB
Imports Qualevia.AVA.TextEditor

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The editor's tests: a copy of the default AldeTra.INI in a folder of its own that ALDETRA_INI_DIR
''' names, whose folders lie in a new folder for each test; the databases made there from config's
''' schemas; and the answers to the dialogs and message boxes that a job opens.
''' </summary>
Friend Module EditorTestumgebung

    ''' <summary>An exception in an event handler of a form, which WinForms would only report in a box.</summary>
    Private FormFehler As Exception

    Private ReadOnly DefaultIni As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"))

    ''' <summary>A new AldeTra.INI and new folders with the databases; gives back the folder.</summary>
    Friend Function NeueUmgebung() As String
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        RemoveHandler Application.ThreadException, AddressOf FormFehlerMerken
        AddHandler Application.ThreadException, AddressOf FormFehlerMerken
        FormFehler = Nothing
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        For Each host As Gastgeber In Gastgeber.Alle
            host.Post = Nothing
        Next
        Gastgeber.Alle.Clear()
        ' Mono's file dialogs refuse every file while the user's desktop folder is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "AldeTra.INI"), DefaultIni.Replace(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c), folder))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        For Each sub_ As String In {"System", "Adressen", "Texte"}
            Directory.CreateDirectory(Path.Combine(folder, "AldeTra", sub_))
        Next
        Datenbank(WinPfad("SYSTEM") & "AVAPRESET.BP3DB", "AVAPRESET.sql")
        Datenbank(WinPfad("SYSTEM") & "DATDRUCK.BP3DB", "DATDRUCK.Kopfzeilen.sql", "DATDRUCK.Print_Felder.sql")
        Datenbank(WinPfad("ADRESSEN") & "ADRESSEN.BP3DB", "ADRESSEN.sql")
        Return folder
    End Function

    ''' <summary>The editor's window (the one that is open).</summary>
    Friend Function Formular() As FormTextEditor
        Return Application.OpenForms.OfType(Of FormTextEditor).Last()
    End Function

    ''' <summary>A click on a ribbon button, as the ribbon and the quick access toolbar hand it on.</summary>
    Friend Sub Klick(f As FormTextEditor, item As C1.Win.C1Ribbon.RibbonItem)
        f.HandleRibbonEvents(f.C1Ribbon1, New C1.Win.C1Ribbon.RibbonEventArgs(item, C1.Win.C1Ribbon.RibbonEventType.Click))
    End Sub

    ''' <summary>A file written in a format through TX (the stand-in), for the editor to open.</summary>
    Friend Function Datei(name As String, text As String, format As TXTextControl.StreamType, Optional folder As String = Nothing) As String
        Dim file As String = Path.Combine(If(folder, Path.GetDirectoryName(WinPfad("TEXTE").TrimEnd("/"c))), name)
        Using server As New TXTextControl.ServerTextControl
            server.Create()
            server.Load(text, TXTextControl.StringStreamType.PlainText)
            server.Save(file, format)
        End Using
        Return file
    End Function

    ''' <summary>Answers Mono's save dialog: the file type (counted from 1), the file name, Save.</summary>
    Friend Sub SpeichernUnter(dialog As Form, file As String, fileType As Integer)
        Dim boxes As List(Of ComboBox) = Alle(Of ComboBox)(dialog).Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
        boxes(0).SelectedIndex = fileType - 1
        boxes(1).Text = file
        Alle(Of Button)(dialog).First(Function(b) b.Text = "Save").PerformClick()
    End Sub

    ''' <summary>The colour seen on the screen in a text control, at a point from the place of a character.</summary>
    Friend Function AmBildschirm(box As TXTextControl.TextControl, position As Integer, offset As Point) As Color
        Application.DoEvents()
        Dim at As Point = box.PointToScreen(box.GetPositionFromCharIndex(position))
        Using shot As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(at.X + offset.X, at.Y + offset.Y, 0, 0, shot.Size)
            End Using
            Return shot.GetPixel(0, 0)
        End Using
    End Function

    Friend Function Alle(Of T As Control)(parent As Control) As List(Of T)
        Dim result As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then result.Add(DirectCast(c, T))
            result.AddRange(Alle(Of T)(c))
        Next
        Return result
    End Function

    Private Sub FormFehlerMerken(sender As Object, e As Threading.ThreadExceptionEventArgs)
        If FormFehler Is Nothing Then FormFehler = e.Exception
    End Sub

    Private Sub Datenbank(database As String, ParamArray schemas() As String)
        File.WriteAllBytes(database, New Byte() {})
        For Each schema As String In schemas
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
                If statement <> "" AndAlso Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Runs body; each form that opens meanwhile (dialogs and message boxes alike) gets the next of the
    ''' answers, in order. A form for which no answer is left is closed and its text is given back, so
    ''' that an unexpected box never blocks a test.
    ''' </summary>
    Friend Function MitAntworten(body As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim seen As New HashSet(Of Form)
        Dim unexpected As New List(Of String)
        Dim failure As Exception = Nothing
        For Each f As Form In Application.OpenForms
            seen.Add(f)
        Next
        Using watcher As New Timer With {.Interval = 50}
            AddHandler watcher.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If seen.Contains(f) OrElse Not f.Visible OrElse TypeOf f Is FormTextEditor Then Continue For
                        seen.Add(f)
                        If queue.Count > 0 Then
                            Dim answer As Action(Of Form) = queue.Dequeue()
                            Dim target As Form = f
                            f.BeginInvoke(New Action(
                                Sub()
                                    Try
                                        answer(target)
                                    Catch ex As Exception
                                        If failure Is Nothing Then failure = ex
                                        target.Close()
                                    End Try
                                End Sub))
                        Else
                            unexpected.Add(Meldung(f))
                            f.Close()
                        End If
                    Next
                End Sub
            watcher.Start()
            body()
            watcher.Stop()
        End Using
        If failure IsNot Nothing Then Throw New Exception("An answer failed: " & failure.Message, failure)
        If FormFehler IsNot Nothing Then Throw New Exception("A form failed: " & FormFehler.ToString(), FormFehler)
        Return unexpected
    End Function

    ''' <summary>The text of a message box (Mono keeps it in msgbox_text), else the form's caption.</summary>
    Friend Function Meldung(f As Form) As String
        Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(text Is Nothing, f.Text, CStr(text.GetValue(f)))
    End Function

    Friend Function Antwort(result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function
End Module

''' <summary>
''' The host's side of the messages: a bp_Post that keeps the tags sent to the receiver name given,
''' and answers the address manager's requests when told to, as the running address manager would.
''' </summary>
Friend Class Gastgeber
    Public ReadOnly Name As String
    Public ReadOnly Tags As New List(Of String)
    Public WithEvents Post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
    ''' <summary>The argument of the STARTSHOW request, as the address manager gets it on its command line.</summary>
    Public StartArgumente As String
    ''' <summary>Set: the address manager runs and answers a STARTSHOW with these IDs (Chr(158) between).</summary>
    Public AdressAntwort As String

    ''' <summary>The hosts of the test, which stop listening when the next test begins.</summary>
    Public Shared ReadOnly Alle As New List(Of Gastgeber)

    Public Sub New(Optional name As String = "HOST")
        Me.Name = name
        Alle.Add(Me)
    End Sub

    Private Sub Post_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles Post.PostReceive
        If sReceiverSubType = Name Then Tags.Add(CStr(vTag))
        If sReceiverSubType = "ADRESSEN" AndAlso AdressAntwort IsNot Nothing Then
            If CStr(vTag) = "IF_RUNNING" Then
                bSendBack = True
            ElseIf CStr(vTag) = "STARTSHOW" Then
                StartArgumente = sDB_Source
                Dim guid As String = Split(sDB_Source, Chr(158))(0)
                Post.PostSend(bp_Runtime.enumPOST_SenderType.ClassPost, "ADRESSEN", 0, bp_Runtime.enumPOST_ReceiverType.Client, "bp_AddressWrapper", 0, bp_Runtime.enumPOST_MessageType.Request, 0, False, guid, AdressAntwort, WinPfad("ADRESSEN") & "ADRESSEN.BP3DB", bp_Runtime.enumCLIP_StorageArea.Status, False, True)
            End If
        End If
    End Sub
End Class
