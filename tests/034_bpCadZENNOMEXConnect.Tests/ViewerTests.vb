Imports System.IO
Imports System.Xml.Linq
Imports bp_Runtime
Imports Xunit

''' <summary>The host's side: starts the viewer stand-in through CadZENNOMEXConnect and talks to it by bp_Post.</summary>
Public Class ViewerTests
    Implements IDisposable

    ''' <summary>
    ''' WithEvents lets Received handle PostReceive; the same bp_Post sends the commands.
    ''' </summary>
    Private WithEvents Post As New bp_Post
    Private ReadOnly Connect As New bpCadZENNOMEXConnect.CadZENNOMEXConnect
    ''' <summary>
    ''' Received adds events and NextEvent takes them out; the concurrent queue lets both do so
    ''' without a lock.
    ''' </summary>
    Private ReadOnly Events As New Concurrent.ConcurrentQueue(Of String())
    Private ReadOnly Port As Integer
    ''' <summary>
    ''' Chr(158) separates a command or event name from its arguments, in both directions.
    ''' </summary>
    Private Shared ReadOnly Sep As String = Chr(158)
    Private Shared ReadOnly Model As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Haus.ifc")

    ''' <summary>
    ''' The ini entry points the connection at ZENNOMEXViewer.exe in the bin folder before the
    ''' start. Port is this connection's port: it addresses the commands and filters the events.
    ''' </summary>
    Public Sub New()
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("ZENNOMEXViewer", "Pfad", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZENNOMEXViewer.exe"))
        Assert.True(Connect.StartZENNOMEXViewer())
        Port = Connect.GetPort()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Connect.StopServer()
    End Sub

    ''' <summary>
    ''' Only events from the viewer that carry this connection's port as sender id are queued, split
    ''' at the separator into name and arguments.
    ''' </summary>
    Private Sub Received(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles Post.PostReceive
        If sReceiverSubType = "bpZENNOMEXViewer" AndAlso lSenderID = Port Then Events.Enqueue(vTag.ToString.Split(Sep))
    End Sub

    ''' <summary>
    ''' bSendback is passed by reference; it comes back True only if a receiver took the message, as
    ''' the assertion for Port + 1000 shows.
    ''' </summary>
    Private Function Send(receiverId As Integer, ParamArray parts As String()) As Boolean
        Dim answered As Boolean = False
        Post.PostSend(enumPOST_SenderType.Modul, "Test", 0, enumPOST_ReceiverType.Modul, "bpCadZENNOMEXConnect", receiverId, vTag:=String.Join(Sep, parts), bSendback:=answered)
        Return answered
    End Function

    ''' <summary>
    ''' Events of other names are taken off the queue and dropped until one matches. Between tries
    ''' it waits 50 ms; after 10 s it throws TimeoutException with the name.
    ''' </summary>
    Private Function NextEvent(name As String) As String()
        Dim watch = Stopwatch.StartNew
        Do
            Dim e As String() = Nothing
            While Events.TryDequeue(e)
                If e(0) = name Then Return e
            End While
            Threading.Thread.Sleep(50)
        Loop While watch.ElapsedMilliseconds < 10000
        Throw New TimeoutException(name)
    End Function

    <Fact>
    Public Sub CommandsByPostReachTheViewerAndItsEventsComeBack()
        ' Only messages to this connection's port are taken.
        Assert.False(Send(Port + 1000, "CheckViewer"))
        Assert.True(Send(Port, "CheckViewer"))
        Send(Port, "OpenFile", Model)
        Send(Port, "GetObjectList")
        ' The event's second part is XML: nine Object elements for Haus.ifc, the project first.
        Dim objects = XElement.Parse(NextEvent("GetObjectList")(1)).Elements("Object").ToList
        Assert.Equal(9, objects.Count)
        Assert.Equal("IfcProject", objects(0).Attribute("type").Value)

        ' Two GUIDs joined by a semicolon; selected = 1 on the first one shows that the selection
        ' was applied.
        Send(Port, "SetSelection", "2O2Fr$t4X7Zf8NOew3FLOH;2O2Fr$t4X7Zf8NOew3FLOI")
        Send(Port, "GetObjectData", "2O2Fr$t4X7Zf8NOew3FLOH")
        Dim data = XElement.Parse(NextEvent("GetObjectData")(1)).Element("ObjectData")
        Assert.Equal("Wand Achse A", data.Attribute("name").Value)
        Assert.Equal("1", data.Attribute("selected").Value)

        Send(Port, "GetWindowHandle")
        ' The handle arrives as text in the event ConnectHwndToUserControl; 0 would mean no
        ' window.
        Assert.NotEqual("0", NextEvent("ConnectHwndToUserControl")(1))
    End Sub

    <Fact>
    Public Sub CallsWaitForTheViewersReplies()
        ' Unlike Send, these calls block until the viewer replies and return its result; a missing
        ' file gives False.
        Assert.True(Connect.ShowWindow(4711))
        Assert.True(Connect.OpenFile(Model))
        Assert.False(Connect.OpenFile(Model & ".fehlt"))
        Assert.Equal("0YvctVUKr0kugbFTf53O9L", Connect.GetProjectGuid())
        ' Showing the selection only: an empty selection shows the project.
        Connect.SetView("SELECTION")
        Connect.ClearSelection()
        ' With the view set to the selection and the selection cleared, the project itself reports
        ' selected = 1.
        Dim project = Connect.GetObjectData("0YvctVUKr0kugbFTf53O9L").Element("ObjectData")
        Assert.Equal("1", project.Attribute("selected").Value)
        Assert.NotEqual(0, Connect.GetWindowHandle())
        Assert.True(Connect.HideWindow())
    End Sub

    <Fact>
    Public Sub MessagesOfAViewerAreTakenWholeHoweverTheyArrive()
        ' A viewer played here: it sends its login and the next message in one packet.
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("ZENNOMEXViewer", "Pfad", "/bin/true")
        ' A second connection whose configured program is /bin/true, which ends at once; the test
        ' answers on the sockets in its place.
        Dim played As New bpCadZENNOMEXConnect.CadZENNOMEXConnect
        ' Port 0 lets the system choose a free port; its number goes into the login as replyport.
        Dim commands As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        commands.Start()
        ' StartZENNOMEXViewer waits for the login, so it runs on a task while the loop connects to
        ' its port. The loop tries once GetPort is above 0 and retries after refused connections.
        Dim started = Threading.Tasks.Task.Run(Function() played.StartZENNOMEXViewer())
        Dim back As New Net.Sockets.TcpClient
        Do Until back.Connected
            Try
                If played.GetPort() > 0 Then back.Connect(Net.IPAddress.Loopback, played.GetPort())
            Catch ex As Net.Sockets.SocketException
            End Try
            Threading.Thread.Sleep(50)
        Loop
        Dim reply = back.GetStream
        ' Login and replyOk go in one write, so the connection must split the stream at each
        ' </P3_CMD>.
        Dim login = Text.Encoding.ASCII.GetBytes("<P3_CMD><login replyport=""" & CType(commands.LocalEndpoint, Net.IPEndPoint).Port & """/></P3_CMD><P3_CMD><replyOk>login</replyOk></P3_CMD>")
        reply.Write(login, 0, login.Length)
        Assert.True(started.Wait(10000) AndAlso started.Result)
        Assert.Contains("<replyOk>login</replyOk>", played.MessageLog)
        ' The connection to replyport, on which the connection sends its commands.
        Dim host = commands.AcceptTcpClient

        ' A long object list comes in two pieces.
        Dim list = Threading.Tasks.Task.Run(Function() played.GetObjectList())
        Dim buffer(4095) As Byte
        Dim command As String = ""
        ' A command can arrive over several reads, so reading goes on until the closing tag.
        Do Until command.Contains("</P3_CMD>")
            command &= Text.Encoding.UTF8.GetString(buffer, 0, host.GetStream.Read(buffer, 0, buffer.Length))
        Loop
        Assert.Contains("<GetObjectList/>", command)
        ' 100 objects, written in two halves 300 ms apart. list.Result blocks until GetObjectList
        ' has taken the whole answer.
        Dim answer = Text.Encoding.ASCII.GetBytes("<P3_CMD>" & String.Concat(Enumerable.Range(1, 100).Select(Function(i) "<Object guid=""" & i & """ type=""IfcWall"" name=""Wand " & i & """ selected=""0""/>")) & "</P3_CMD>")
        reply.Write(answer, 0, answer.Length \ 2)
        Threading.Thread.Sleep(300)
        reply.Write(answer, answer.Length \ 2, answer.Length - answer.Length \ 2)
        Assert.NotNull(list.Result)
        Assert.Equal(100, list.Result.Elements("Object").Count)

        played.StopServer()
        host.Close()
        back.Close()
        commands.Stop()
    End Sub
End Class
