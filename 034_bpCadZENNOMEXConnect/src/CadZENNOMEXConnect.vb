''' <summary>
''' Launches an external 3D viewer and talks to it over two local TCP connections, relaying requests
''' and results through bp_Post messages. StartZENNOMEXViewer picks a free port and starts the
''' viewer with it. GetPort accepts the viewer's callback connection there and reads the command
''' port from its login, and ConnectToZENNOMEX connects to that port. Commands go out on
''' ZENNOMEXStream one at a time through the PendingRequests queue, and replies come back on
''' ZENNOMEXStreamReceive. Waiting callers register a name in PendingResults and poll Results, which
''' AnalyzeResponse fills by matching each reply's content to a request name.
''' </summary>
Public Class CadZENNOMEXConnect
    ''' <summary>
    ''' Separator between guids in the strings passed to SetSelection and GetObjectData, e.g. "a;b".
    ''' </summary>
    Const SepChar As Char = ";"
    ''' <summary>
    ''' Default wait in milliseconds for ClientSendWaitResult and WaitForResponse; OpenFile uses
    ''' 60000 instead and StopServer 1000.
    ''' </summary>
    Const ReceiveTimeout = 5000
    Const LocalIp = "127.0.0.1"
    ''' <summary>
    ''' Character code joining items in bp_Post message tags: incoming tags are split on
    ''' Chr(BP_SEP_ITEM) and outgoing ones are built with it.
    ''' </summary>
    Const BP_SEP_ITEM As Short = 158
    ''' <summary>
    ''' Port the viewer named in its login reply; commands are written to a client connection on
    ''' this port. Zero means ConnectToZENNOMEX makes no connection.
    ''' </summary>
    Dim CommunicationPort As Integer
    Dim CadClient As Net.Sockets.TcpClient
    Dim CadClientReceive As Net.Sockets.TcpClient
    Dim LocalAddr As System.Net.IPAddress
    ''' <summary>
    ''' Command channel that DoSend writes to. Replies are not read from it but from
    ''' ZENNOMEXStreamReceive.
    ''' </summary>
    Dim ZENNOMEXStream As Net.Sockets.NetworkStream
    Dim ZENNOMEXStreamReceive As Net.Sockets.NetworkStream
    ''' <summary>
    ''' Collects the message that follows the login during the handshake in GetPort; nothing else
    ''' here appends to it.
    ''' </summary>
    Property MessageLog As String
    Dim TcpServerZENNOMEX As Net.Sockets.TcpListener
    ''' <summary>
    ''' Used both to post results onward and, through WithEvents, to receive requests in
    ''' clsPost_PostReceive.
    ''' </summary>
    Dim WithEvents bppost As bp_Runtime.bp_Post
    ''' <summary>
    ''' Port this side listens on for the viewer's callbacks. It is also passed to the viewer as
    ''' /replyport and used as the ID in bp_Post messages, which clsPost_PostReceive matches against
    ''' lReceiverID.
    ''' </summary>
    Dim MyPort As Integer
    ''' <summary>
    ''' Its Panel2 handle is the parent window used when callers pass no handle to ShowWindow or
    ''' HideAndDisconnectWindow.
    ''' </summary>
    Dim DummyForm As ContainerForm
    ''' <summary>
    ''' When True, ShowWindow and HideAndDisconnectWindow skip the SetParentWindow request.
    ''' </summary>
    Dim FallBack As Boolean
    Dim CurrentViewerState As ViewerState
    ''' <summary>
    ''' Guid string from the most recent SetSelection. SetView keeps it so it can resend it when
    ''' switching between selection-only and full display, and opening a file clears it.
    ''' </summary>
    Dim LastSelection As String
    ''' <summary>
    ''' Cached guid of the IfcProject object. GetProjectGuid fills it on demand, and opening a file
    ''' resets it.
    ''' </summary>
    Dim ProjectGuid As String
    ''' <summary>
    ''' Parent of the first viewer window handle seen by SendHandle. It is fetched once and reused
    ''' in every later ConnectHwndToUserControl message.
    ''' </summary>
    Dim DefaultParentHandle As Integer
    Private Declare Function GetParent Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Mirror of the viewer's display settings as last commanded from here; it is never read back
    ''' from the viewer. SetView compares requested modes against it to decide whether a toggle
    ''' command must be sent, so it must stay in step with what was actually sent.
    ''' </summary>
    Private Class ViewerState
        Enum DisplayModes
            SHADE = 1
            WIREFRAME = 2
            SHOWEDGES = 3
            HIDDENLINE = 4
        End Enum
        Enum ProjectionModes
            PERSPECTIVE = 1
            PARALLEL = 2
        End Enum
        Enum Colors
            ELEMENT = 1
            TYPE = 2
        End Enum

        ''' <summary>
        ''' SetView treats these initial values as already active, so a first request for SHADE,
        ''' PERSPECTIVE or TYPECOLOR sends nothing.
        ''' </summary>
        Property DisplayMode As DisplayModes = DisplayModes.SHADE
        Property Projection As ProjectionModes = ProjectionModes.PERSPECTIVE
        Property Color As Colors = Colors.TYPE
        Property RoomsVisible As Boolean
        Property SelectedOnlyVisible As Boolean
    End Class
    ''' <summary>
    ''' Pairs a request name with its reply text. It is used both for names still waiting for a
    ''' reply and for replies waiting to be collected.
    ''' </summary>
    Private Class RequestInfo
        Property RequestName As String
        Property Result As String
        Public Sub New(pRequestName As String, Optional pResult As String = "")
            RequestName = pRequestName
            Result = pResult
        End Sub
    End Class
    ''' <summary>
    ''' Queued outgoing request: the root element name, used later to match replies, and the XML
    ''' still to be wrapped and sent.
    ''' </summary>
    Private Class PendigRequest
        Property RequestName As String
        Property RequestXML As XElement
        Public Sub New(pRequestName As String, pRequestXML As XElement)
            RequestName = pRequestName
            RequestXML = pRequestXML
        End Sub
    End Class
    ''' <summary>
    ''' Names of ClientSendWaitResult requests that are still waiting. HandleResponse stores a reply
    ''' only when its name is here, so replies to ClientSend calls are dropped.
    ''' </summary>
    Private PendingResults As List(Of RequestInfo)
    ''' <summary>
    ''' Replies that arrived for waited-on requests; WaitForResponse removes each one when it
    ''' collects it. Both lists are guarded by ResultLock.
    ''' </summary>
    Private Results As List(Of RequestInfo)
    ''' <summary>
    ''' First-in, first-out queue of outgoing requests, guarded by SendLock.
    ''' </summary>
    Private PendingRequests As List(Of PendigRequest)
    ''' <summary>
    ''' True while a sent request has not been answered. DoSend sends nothing while it is set, and
    ''' ClientRecieveAsync clears it after handling incoming data.
    ''' </summary>
    Private RequestPending As Boolean
    ''' <summary>
    ''' Shared read buffer for the asynchronous receive loop. It holds 1025 bytes, since ReDim gives
    ''' it an upper bound of 1024.
    ''' </summary>
    Dim ReceiveBufferBuffer() As Byte
    Private ReadOnly SendLock As New Object
    Private ReadOnly ResultLock As New Object

    ''' <summary>
    ''' Creates the lists and the buffer before any connection exists. The DummyForm is created here
    ''' so GetDummyHandle has a panel to return a handle from.
    ''' </summary>
    Public Sub New()
        PendingRequests = New List(Of PendigRequest)
        PendingResults = New List(Of RequestInfo)
        Results = New List(Of RequestInfo)
        CurrentViewerState = New ViewerState
        ReDim ReceiveBufferBuffer(1024)
        LocalAddr = System.Net.IPAddress.Parse(LocalIp)
        DummyForm = New ContainerForm
        bppost = New bp_Runtime.bp_Post
    End Sub

    Function GetPort() As Integer
        Return MyPort
    End Function
    ''' <summary>
    ''' Tries a real connection: True if something accepts on the port, False on a SocketException.
    ''' Any other exception propagates to the caller, and the probe connection is closed either way.
    ''' </summary>
    Private Function IsPortOpen(ByVal Host As String, ByVal PortNumber As Integer) As Boolean
        Dim client As Net.Sockets.TcpClient = Nothing
        Try
            client = New Net.Sockets.TcpClient(Host, PortNumber)
            Return True
        Catch ex As Net.Sockets.SocketException
            Return False
        Finally
            If client IsNot Nothing Then
                client.Close()
            End If
        End Try
    End Function
    'aqui iniciar ZENNOMEXViewer
    Function StartZENNOMEXViewer() As Boolean
        ' Returns True only when a port was found, the viewer was started, its login was read and
        ' the command connection succeeded. Other outcomes, including exceptions, give False. The
        ' call blocks inside GetPort until the viewer connects.
        Try

            ' The executable path comes from Calletra_Eintrag, with a location under the common
            ' application data folder as its last argument. The start port is read the same way,
            ' with 49000.
            Dim path = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("ZENNOMEXViewer", "Pfad", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZENNOMEXViewer\ZENNOMEXViewer.exe")
            Dim InitialPort = CInt(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("ZENNOMEXViewer", "InitialPort", 49000))
            If Qualevia.Allgemein.Base.FunktionenNET.File_IsExist(path, False) Then
                ' Scans 51 ports inclusive and keeps the first one that refuses a connection.
                ' Example: with InitialPort 49000, if 49000 accepts and 49001 refuses, MyPort
                ' becomes 49001. If every port accepts, MyPort keeps its previous value, which is
                ' zero on a first call.
                For i As Integer = InitialPort To InitialPort + 50
                    If Not IsPortOpen(LocalIp, i) Then
                        MyPort = i
                        Exit For
                    End If
                Next
                If MyPort > 0 Then
                    ' The viewer gets MyPort so that it can connect back to the listener that
                    ' GetPort opens next.
                    Process.Start(path, "/replyport=" & MyPort)
                    ' The viewer's login reply names the port to send commands to. Zero leaves
                    ' ConnectToZENNOMEX without a connection.
                    CommunicationPort = GetPort(MyPort)
                    ConnectToZENNOMEX()

                    ' ZENNOMEXStream stays Nothing when ConnectToZENNOMEX failed, and that gives a
                    ' False result.
                    Return ZENNOMEXStream IsNot Nothing
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Asks the viewer to close, waiting at most 1000 ms, then closes both streams, both clients
    ''' and the listener. Each step has its own Try, so a failure or a Nothing field in one step
    ''' does not skip the rest.
    ''' </summary>
    Sub StopServer()
        Try
            Dim xe As XElement = New XElement(XName.Get("CloseApplication", ""))
            ' Sent before anything is closed, because the request needs the command channel and
            ' its reply needs the receive channel.
            ClientSendWaitResult(xe, 1000)
        Catch ex As Exception

        End Try
        Try
            ZENNOMEXStreamReceive.Close()
        Catch ex As Exception

        End Try
        Try
            CadClientReceive.Close()
            CadClientReceive = Nothing
        Catch ex As Exception

        End Try
        Try
            ZENNOMEXStream.Close()
            ZENNOMEXStream = Nothing
        Catch ex As Exception

        End Try
        Try
            CadClient.Close()
            CadClient = Nothing
        Catch ex As Exception

        End Try
        Try
            TcpServerZENNOMEX.Stop()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps a view keyword, compared without regard to case, to viewer commands. Display, color and
    ''' room commands are sent as toggles, so the method checks CurrentViewerState, sends only what
    ''' changes the state and then records the new state. An unknown keyword changes nothing, and
    ''' the result is True unless an exception propagates.
    ''' </summary>
    Function SetView(View As String)
        Select Case View.ToUpper()
            Case "SHADE"
                ' Edges are switched off first by sending SHOWEDGES again. Example: from
                ' SHOWEDGES, a request for SHADE sends SHOWEDGES and then SHADE, because the
                ' recorded mode is not SHADE.
                If Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.SHOWEDGES Then
                    SetCommand(CommandIds.ID_GLVIEW_SHOWEDGES)
                End If
                If Me.CurrentViewerState.DisplayMode <> ViewerState.DisplayModes.SHADE Then
                    SetCommand(CommandIds.ID_GLVIEW_SHADE)
                End If
                Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.SHADE
            Case "WIREFRAME"
                If Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.SHOWEDGES Then
                    SetCommand(CommandIds.ID_GLVIEW_SHOWEDGES)
                    System.Threading.Thread.Sleep(100)
                End If
                If Me.CurrentViewerState.DisplayMode <> ViewerState.DisplayModes.WIREFRAME Then
                    SetCommand(CommandIds.ID_GLVIEW_WIREFRAME)
                End If
                Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.WIREFRAME
            Case "HIDDENLINE"
                If Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.SHOWEDGES Then
                    SetCommand(CommandIds.ID_GLVIEW_SHOWEDGES)
                    System.Threading.Thread.Sleep(100)
                End If
                If Me.CurrentViewerState.DisplayMode <> ViewerState.DisplayModes.HIDDENLINE Then
                    SetCommand(CommandIds.ID_GLVIEW_HiddenLine)
                End If
                Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.HIDDENLINE
            Case "SHOWEDGES"
                ' SHOWEDGES is applied on top of shading. From WIREFRAME or HIDDENLINE it first
                ' sends SHADE, waits 100 ms and then sends SHOWEDGES; from SHADE it sends only
                ' SHOWEDGES. When SHOWEDGES is already active, nothing is sent.
                If Me.CurrentViewerState.DisplayMode <> ViewerState.DisplayModes.SHOWEDGES Then
                    If Me.CurrentViewerState.DisplayMode <> ViewerState.DisplayModes.SHADE Then
                        SetCommand(CommandIds.ID_GLVIEW_SHADE)
                        System.Threading.Thread.Sleep(100)
                    End If
                    SetCommand(CommandIds.ID_GLVIEW_SHOWEDGES)
                    Me.CurrentViewerState.DisplayMode = ViewerState.DisplayModes.SHOWEDGES
                End If

            Case "PERSPECTIVE"
                If Me.CurrentViewerState.Projection <> ViewerState.ProjectionModes.PERSPECTIVE Then
                    SetCommand(CommandIds.ID_GLVIEW_PERSPECTIVE)
                End If
                Me.CurrentViewerState.Projection = ViewerState.ProjectionModes.PERSPECTIVE
            Case "PARALLEL"
                If Me.CurrentViewerState.Projection <> ViewerState.ProjectionModes.PARALLEL Then
                    SetCommand(CommandIds.ID_GLVIEW_PARALLEL)
                End If
                Me.CurrentViewerState.Projection = ViewerState.ProjectionModes.PARALLEL
            Case "TYPECOLOR"
                If Me.CurrentViewerState.Color <> ViewerState.Colors.TYPE Then
                    SetCommand(CommandIds.ID_GLVIEW_TypeColor)
                End If
                Me.CurrentViewerState.Color = ViewerState.Colors.TYPE
            Case "ELEMENTCOLOR"
                If Me.CurrentViewerState.Color <> ViewerState.Colors.ELEMENT Then
                    SetCommand(CommandIds.ID_GLVIEW_ElementColor)
                End If
                Me.CurrentViewerState.Color = ViewerState.Colors.ELEMENT
            Case "ROOMS"
                ' Rooms are switched through ToggleRoomsView, so the recorded flag decides whether
                ' a toggle is needed at all.
                If Not Me.CurrentViewerState.RoomsVisible Then
                    ToggleRoomsView()
                End If
                Me.CurrentViewerState.RoomsVisible = True
            Case "NOROOMS"
                If Me.CurrentViewerState.RoomsVisible Then
                    ToggleRoomsView()
                End If
                Me.CurrentViewerState.RoomsVisible = False
            Case "SELECTION"
                ' Switching to selection-only display resends the last selection so that it is
                ' applied as SetDisplayObjects. The selection is copied first because
                ' ClearSelection empties LastSelection. The flag is set only after the clear, so
                ' the clear still goes out as SetSelection.
                If Not Me.CurrentViewerState.SelectedOnlyVisible Then
                    If Me.LastSelection <> "" Then
                        Dim CurrentSelection As String = Me.LastSelection
                        Me.ClearSelection()
                        System.Threading.Thread.Sleep(100)
                        Me.CurrentViewerState.SelectedOnlyVisible = True
                        SetSelection(CurrentSelection)
                    End If
                End If
                ' With no stored selection only the flag changes, and the next SetSelection uses
                ' the new mode.
                Me.CurrentViewerState.SelectedOnlyVisible = True
            Case "EVERYTHING"
                ' The reverse of the sequence above: the clear goes out as SetDisplayObjects with
                ' the project guid while the flag is still set, and the saved selection is then
                ' resent as a normal SetSelection.
                If Me.CurrentViewerState.SelectedOnlyVisible Then
                    If Me.LastSelection <> "" Then
                        Dim CurrentSelection As String = Me.LastSelection
                        Me.ClearSelection()
                        System.Threading.Thread.Sleep(100)
                        Me.CurrentViewerState.SelectedOnlyVisible = False
                        SetSelection(CurrentSelection)
                    End If
                End If
                Me.CurrentViewerState.SelectedOnlyVisible = False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Reparents the viewer window to the given handle, or to DummyForm's panel when none is given,
    ''' and then moves the window. The handle is sent as an uppercase hex string, e.g. 1234 becomes
    ''' "4D2". Each of the two requests waits up to ReceiveTimeout for an Ok reply.
    ''' </summary>
    Function ShowWindow(Optional Handle As Integer = 0)
        Try
            'associate the Viewer Window to your object
            Dim Result = True
            If Not FallBack Then
                If Handle <= 0 Then
                    Handle = GetDummyHandle()
                End If
                Dim hw As String = Convert.ToString(Handle, 16).ToUpper()
                Dim xe As XElement = New XElement(XName.Get("SetParentWindow", ""))
                xe.Add(New XAttribute(XName.Get("hWnd", ""), hw))
                ' The result is later combined with And, which does not short-circuit, so the
                ' position request is sent even when reparenting failed.
                Result = IsOk(ClientSendWaitResult(xe, ReceiveTimeout))
            End If
            'move the window to an invisible coordinate
            Return Result And IsOk((ClientSendWaitResult(<SetWindowPosition x="100" y="-50" width="10" height="40"/>, ReceiveTimeout)))
        Catch
            Return False
        End Try

    End Function
    Function ToggleRoomsView()
        Try
            ' Sends a visibility toggle for IfcSpace objects without waiting for a reply, which is
            ' why SetView tracks RoomsVisible itself.
            Dim xe = <SetObjectTypeVisibility objectType="IfcSpace"/>
            ClientSend(xe)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works like ToggleRoomsView for any object type name. True means only that the request was
    ''' queued and sent without an exception.
    ''' </summary>
    Function ToggleObjectTypeVisibility(ObjectTypeVisibility As String)
        Try
            Dim xe = <SetObjectTypeVisibility/>
            xe.Add(New XAttribute(XName.Get("objectType", ""), ObjectTypeVisibility))
            ClientSend(xe)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Waits for the viewer to answer Ok; a timeout gives False.
    ''' </summary>
    Function HideWindow()
        Try
            Return IsOk(ClientSendWaitResult(<HideApplicationWindow/>, ReceiveTimeout))
        Catch
            Return False
        End Try
    End Function
    Private Delegate Function DelegateGetDummyHandle() As Integer
    ''' <summary>
    ''' Window handles are read on the thread that owns the form, so calls from other threads are
    ''' marshalled through Invoke and re-enter this method on that thread.
    ''' </summary>
    Private Function GetDummyHandle() As Integer
        If Me.DummyForm.Panel2.InvokeRequired Then
            Return Me.DummyForm.Invoke(New DelegateGetDummyHandle(AddressOf GetDummyHandle))
        Else
            Return Me.DummyForm.Panel2.Handle
        End If
    End Function
    ''' <summary>
    ''' Does the same reparenting as ShowWindow but does not move the window. With FallBack set, it
    ''' reports True without contacting the viewer.
    ''' </summary>
    Function HideAndDisconnectWindow(Optional Handle As Integer = 0)
        Try
            If Not FallBack Then
                If Handle <= 0 Then
                    Handle = GetDummyHandle()
                End If
                Dim hw As String = Convert.ToString(Handle, 16).ToUpper()
                Dim xe  As XElement = New XElement(XName.Get("SetParentWindow", ""))
                xe.Add(New XAttribute(XName.Get("hWnd", ""), hw))
                Return IsOk(ClientSendWaitResult(xe, ReceiveTimeout))
            Else
                Return True
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Blocking form: returns the parsed reply, or Nothing on a timeout (the empty reply fails to
    ''' parse) or on any other error.
    ''' </summary>
    Function GetObjectList() As XElement
        Try
            Return XElement.Parse(ClientSendWaitResult(<GetObjectList/>, ReceiveTimeout))
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends the request without waiting. The reply is posted onward by AnalyzeResponse through
    ''' SendObjectList instead of being returned.
    ''' </summary>
    Sub GetObjectListAsync()
        Try
            ClientSend(<GetObjectList/>)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Splits the string on SepChar, trims each piece and builds one ObjectId per piece. Example:
    ''' "a; b" gives &lt;ObjectId&gt;a&lt;/ObjectId&gt;&lt;ObjectId&gt;b&lt;/ObjectId&gt;. Empty
    ''' pieces still produce empty ObjectId elements.
    ''' </summary>
    Function GetObjectData(Guids As String) As XElement
        Try
            Dim GuidsArray() As String = Guids.Split(SepChar)
            Dim xe  As New XElement(XName.Get("GetObjectData", ""))
            ' Adding an empty string makes the element non-empty, so it serializes with an
            ' explicit end tag instead of closing itself.
            xe.Add("")
            With xe
                For Each c As String In GuidsArray
                    .Add(<ObjectId><%= c.Trim() %></ObjectId>)
                Next
            End With
            Return XElement.Parse(ClientSendWaitResult(xe, ReceiveTimeout))
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends the same request as GetObjectData without waiting; the reply reaches other components
    ''' through SendObjectData.
    ''' </summary>
    Sub GetObjectDataAsync(Guids As String)
        Try
            Dim GuidsArray() As String = Guids.Split(SepChar)
            Dim xe As XElement = New XElement(XName.Get("GetObjectData", ""))
            xe.Add("")
            With xe
                For Each c As String In GuidsArray
                    .Add(<ObjectId><%= c.Trim() %></ObjectId>)
                Next
            End With
            ClientSend(xe)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' The project guid is looked up once per document. The first call makes a blocking
    ''' GetObjectList round trip and takes the guid attribute of the first element whose type
    ''' attribute is IfcProject. If the list cannot be fetched or holds no project, the empty cache
    ''' is returned and the next call tries again.
    ''' </summary>
    Function GetProjectGuid() As String
        If ProjectGuid = "" Then
            Dim ObjectList As XElement = GetObjectList()
            If ObjectList Is Nothing Then
                Return ProjectGuid
            End If
            Dim Result = From item In ObjectList.Descendants Where item.@<type> = "IfcProject" Select item
            If Result IsNot Nothing AndAlso Result.Count > 0 Then
                ProjectGuid = Result(0).Attribute("guid").Value
            End If
            Return ProjectGuid
        Else
            Return ProjectGuid
        End If
    End Function
    ''' <summary>
    ''' Stores the guids in LastSelection before sending and does not wait for a reply. In
    ''' selection-only mode the guids go out as SetDisplayObjects, otherwise as SetSelection.
    ''' </summary>
    Function SetSelection(Guids As String) As Boolean
        Try
            LastSelection = Guids
            Dim GuidsArray() As String = Guids.Split(SepChar)
            If CurrentViewerState.SelectedOnlyVisible Then
                Dim xe As XElement = New XElement(XName.Get("SetDisplayObjects", ""))
                xe.Add("")
                With xe
                    ' An empty string is replaced by the single guid from GetProjectGuid, which
                    ' may block on a GetObjectList round trip the first time.
                    If Guids = "" Then
                        GuidsArray = {GetProjectGuid()}
                    End If
                    For Each c As String In GuidsArray
                        .Add(<ObjectId><%= c.Trim() %></ObjectId>)
                    Next
                End With
                ClientSend(xe)
                Return True
            Else
                Dim xe As XElement = New XElement(XName.Get("SetSelection", ""))
                xe.Add("")
                With xe
                    ' An empty string is sent as one ObjectId with a fixed value rather than as an
                    ' element with no children.
                    If Guids = "" Then
                        GuidsArray = {"xxxxx"}
                    End If
                    For Each c As String In GuidsArray
                        .Add(<ObjectId><%= c.Trim() %></ObjectId>)
                    Next
                End With
                ClientSend(xe)
                Return True
            End If
        Catch
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Clears through SetSelection, so it also empties LastSelection and follows the current
    ''' display mode.
    ''' </summary>
    Function ClearSelection() As Boolean
        Try
            Return SetSelection("")
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The reply is the hex text with the "&amp;H" prefix that AnalyzeResponse builds, and CInt
    ''' accepts that form. On a timeout the reply is empty and zero is returned.
    ''' </summary>
    Function GetWindowHandle() As Integer
        Dim Response As String = ClientSendWaitResult(<GetHandleWindow3D/>, ReceiveTimeout)
        If Response <> "" Then
            Return CInt(Response)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' The handle arrives later through AnalyzeResponse and is posted onward by SendHandle.
    ''' </summary>
    Sub GetWindowHandleAsync()

        ClientSend(<GetHandleWindow3D/>)


    End Sub
    ''' <summary>
    ''' Waits up to 60 s for the viewer to confirm the load. It then sends the coordinates command
    ''' and toggles IfcGrid and IfcAnnotation visibility without waiting. The result reflects only
    ''' the load reply, and a missing file returns False without contacting the viewer.
    ''' </summary>
    Function OpenFile(Name As String) As Boolean
        Try
            If Qualevia.Allgemein.Base.FunktionenNET.File_IsExist(Name, False) Then
                Dim xe As XElement = New XElement(XName.Get("OpenDocument", ""))
                xe.Add(New XAttribute(XName.Get("file", ""), Name))
                Dim Ret As Boolean = IsOk(ClientSendWaitResult(xe, 60000))
                SetCommand(CommandIds.ID_GLVIEW_COORDINATES)
                ClientSend(<SetObjectTypeVisibility objectType="IfcGrid"/>)
                ClientSend(<SetObjectTypeVisibility objectType="IfcAnnotation"/>)
                ' The new document makes the stored selection and the cached project guid invalid.
                LastSelection = ""
                ProjectGuid = ""
                Return Ret
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the same sequence as OpenFile without the file check and without waiting. The follow-up
    ''' commands stay queued behind OpenDocument, so DoSend sends each one only after a reply has
    ''' been handled.
    ''' </summary>
    Sub OpenFileAsync(Name As String)
        Dim xe As XElement = New XElement(XName.Get("OpenDocument", ""))
        xe.Add(New XAttribute(XName.Get("file", ""), Name))
        ClientSend(xe)
        SetCommand(CommandIds.ID_GLVIEW_COORDINATES)
        ClientSend(<SetObjectTypeVisibility objectType="IfcGrid"/>)
        ClientSend(<SetObjectTypeVisibility objectType="IfcAnnotation"/>)
        LastSelection = ""
        ProjectGuid = ""

    End Sub

    ''' <summary>
    ''' The resource id is sent as a decimal attribute, e.g. ID_GLVIEW_SHADE (&amp;HA2A6) goes out
    ''' as resourceId="41638". No reply is awaited.
    ''' </summary>
    Function SetCommand(CommandId As CommandIds) As Boolean
        Try
            Dim xe As XElement = New XElement(XName.Get("SetCommandByResourceId", ""))
            xe.Add(New XAttribute(XName.Get("resourceId", ""), CInt(CommandId)))
            ClientSend(xe)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends ShowApplicationWindow without waiting for a reply.
    ''' </summary>
    Function Refresh() As Boolean
        Try
            ClientSend(<ShowApplicationWindow/>)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Wraps a request in the &lt;P3_CMD&gt; envelope that every outgoing message uses. This
    ''' overload parses the inner XML first and throws on malformed input.
    ''' </summary>
    Private Function PrepareXML(InnerMessageXML As String) As XElement
        Dim ReturnValue As XElement = New XElement(XName.Get("P3_CMD", ""))
        ReturnValue.Add("")
        ReturnValue.Add(XElement.Parse(InnerMessageXML))
        Return ReturnValue
    End Function
    Private Function PrepareXML(InnerMessageXML As XElement) As XElement
        Dim ReturnValue As XElement = New XElement(XName.Get("P3_CMD", ""))
        ReturnValue.Add("")
        ReturnValue.Add(InnerMessageXML)
        Return ReturnValue
    End Function
    ''' <summary>
    ''' HandleResponse stores "Ok" only for replyOk messages. Anything else, including the empty
    ''' string returned on a timeout, gives False.
    ''' </summary>
    Private Function IsOk(Response As String) As Boolean
        Return (Response = "Ok")
    End Function
    ''' <summary>
    ''' Checks raw reply text on its own: it normalizes replyOk the way AnalyzeResponse does, strips
    ''' control characters and returns True if the parsed XML has any replyOk element. Empty or
    ''' unparsable text gives False.
    ''' </summary>
    Private Function CheckOk(Response As String) As Boolean
        Try
            Response = Response.Replace("><replyOk/>", "><replyOk>")
            Response = Text.RegularExpressions.Regex.Replace(Response, "\p{C}+", "")
            If Response <> "" Then
                If XElement.Parse(Response).Descendants("replyOk").Count > 0 Then
                    Return True
                End If
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Queues the request and tries to send it. If another request is still unanswered, this one
    ''' stays queued until ClientRecieveAsync calls DoSend again.
    ''' </summary>
    Private Sub ClientSend(RequestXML As XElement)
        Dim SendName = RequestXML.Name.ToString()
        SyncLock SendLock
            PendingRequests.Add(New PendigRequest(SendName, RequestXML))
        End SyncLock
        DoSend()
    End Sub
    ''' <summary>
    ''' The expected reply is registered under the root element name before sending, so a quick
    ''' reply is not dropped by HandleResponse. Replies are matched by name only, so two waits for
    ''' the same name cannot tell their replies apart.
    ''' </summary>
    Private Function ClientSendWaitResult(RequestXML As XElement, Optional Timeout As Integer = ReceiveTimeout) As String
        Dim SendName = RequestXML.Name.ToString()
        SyncLock SendLock
            PendingRequests.Add(New PendigRequest(SendName, RequestXML))
        End SyncLock
        SyncLock ResultLock
            PendingResults.Add(New RequestInfo(SendName, True))
        End SyncLock
        DoSend()
        Return WaitForResponse(SendName, Timeout)
    End Function
    ''' <summary>
    ''' Sends at most one request and marks it pending. The gate and the queue are checked and
    ''' changed under SendLock, so concurrent callers cannot send two requests at once.
    ''' </summary>
    Private Sub DoSend()
        SyncLock SendLock
        If Not RequestPending Then
            If PendingRequests.Count > 0 Then
                RequestPending = True
                Dim pendingcommand = PendingRequests.First()
                Dim rxml = pendingcommand.RequestXML
                PendingRequests.Remove(pendingcommand)
                ' Serialization writes self-closing tags as "<X />", and removing the space gives
                ' "<X/>", e.g. <P3_CMD><GetObjectList/></P3_CMD>.
                Dim RequestXML = PrepareXML(rxml).ToString().Replace(" /", "/")
                Dim sendbytes(1024) As Byte

                sendbytes = System.Text.Encoding.UTF8.GetBytes(RequestXML)
                ZENNOMEXStream.Write(sendbytes, 0, sendbytes.Length)
                ZENNOMEXStream.Flush()
            End If
        End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Callback of the asynchronous read on the receive channel. It collects one or more complete
    ''' &lt;P3_CMD&gt; messages and hands them to AnalyzeResponse. It then clears the buffer and
    ''' releases the send gate, so DoSend can send at most one queued request, and arms the next
    ''' read.
    ''' </summary>
    Private Sub ClientRecieveAsync(AsyncResults As IAsyncResult)
        Try
            ' The first decode covers the whole buffer, including the zero bytes after the data
            ' read, and AnalyzeResponse strips them as control characters.
            Dim ReceiveStr As String = ""
            'End the pending async read
            If ZENNOMEXStreamReceive.EndRead(AsyncResults) = 0 Then
                ' The viewer closed its connection, so the read is not armed again.
                Return
            End If
            'handle eventual message already read
            ReceiveStr += Text.Encoding.UTF8.GetString(ReceiveBufferBuffer)
            'are there any other pending bytes?
            While ZENNOMEXStreamReceive.DataAvailable OrElse Not ReceiveStr.TrimEnd(ChrW(0)).TrimEnd().EndsWith("</P3_CMD>")
                ' Drains whatever has already arrived, so replies that came together are handled
                ' in one pass, and waits for the rest of a reply that is still arriving in pieces.
                Dim CurrentCount = ZENNOMEXStreamReceive.Read(ReceiveBufferBuffer, 0, ReceiveBufferBuffer.Length)
                ' A zero-byte read means the connection closed; the text gathered so far is still
                ' analyzed.
                If CurrentCount = 0 Then Exit While
                ReceiveStr += Text.Encoding.UTF8.GetString(ReceiveBufferBuffer, 0, CurrentCount)
            End While
            AnalyzeResponse(ReceiveStr)
            ' The buffer must be zeroed because the next first decode reads the whole buffer, and
            ' stale bytes would otherwise be taken as new data.
            Array.Clear(ReceiveBufferBuffer, 0, ReceiveBufferBuffer.Length)
            RequestPending = False
            DoSend()
            ZENNOMEXStreamReceive.BeginRead(ReceiveBufferBuffer, 0, ReceiveBufferBuffer.Length, AddressOf ClientRecieveAsync, ZENNOMEXStreamReceive)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Runs on its own thread and posts the buttonState value from a MouseMessage onward to
    ''' bpZENNOMEXViewer receivers.
    ''' </summary>
    Private Sub HandleMouseMessage(Message As String)
        bppost.PostSend(0, AppName, MyPort, 0, "bpZENNOMEXViewer", 0, 0, 0, False, Nothing, Nothing, Message, 0, False, False)

    End Sub
    ''' <summary>
    ''' Splits received text into single messages and routes each by its content: handle replies,
    ''' mouse events, and ordinary replies with replyOk, Object or ObjectData elements. Matching
    ''' replies complete waiting requests through HandleResponse. Handles, lists and object data are
    ''' also posted onward on new threads. A message that fails to parse is skipped without
    ''' affecting the others.
    ''' </summary>
    Private Sub AnalyzeResponse(ReceivedXML As String)
        ' Turns <replyOk/> into an opening tag, then removes every control character, including
        ' buffer padding and line breaks.
        ReceivedXML = ReceivedXML.Replace("><replyOk/>", "><replyOk>")
        ReceivedXML = Text.RegularExpressions.Regex.Replace(ReceivedXML, "\p{C}+", "")
        ' The lookahead splits before each <P3_CMD> and keeps the tag. Example:
        ' "<P3_CMD>a</P3_CMD><P3_CMD>b</P3_CMD>" gives "", then the first message, then the
        ' second; the empty piece is skipped below.
        Dim ListOfLines() As String = Text.RegularExpressions.Regex.Split(ReceivedXML, "(?=\<P3_CMD\>)")
        For Each singlestring In ListOfLines
            Try
                If singlestring <> "" Then
                    ' Handle replies are recognized by the text hWnd= before any parsing. The
                    ' Handle element is tried first, then the hWnd text, whose pattern accepts
                    ' only lowercase hex digits. Example: hWnd=1a2b gives "&H1a2b".
                    If InStr(singlestring, "hWnd=") <> 0 Then
                        Dim [HandleS] As String = ""
                        Try
                            Dim MessageXml As XElement = XElement.Parse(singlestring)
                            [HandleS] = "&H" & MessageXml.Elements(XName.Get("Handle", "")).Value
                        Catch ex As Exception
                            Try
                                Dim match = Text.RegularExpressions.Regex.Match(singlestring, "hWnd=([0-9a-f]+)")

                                If (match.Groups(1).Value <> "") Then
                                    [HandleS] = "&H" & match.Groups(1).Value
                                End If
                            Catch
                            End Try
                        End Try
                        ' Completes a waiting GetWindowHandle and also forwards the handle to
                        ' SendHandle, whether or not anyone was waiting.
                        HandleResponse("GetHandleWindow3D", [HandleS])
                        Dim SendThread As New System.Threading.Thread(AddressOf SendHandle)
                        SendThread.Start([HandleS])
                    ElseIf InStr(singlestring, "MouseMessage") <> 0 Then 'handle Mouse Events from Viewer
                        Try
                            Dim Messagexml As XElement = XElement.Parse(singlestring)
                            Dim SendThread As New System.Threading.Thread(AddressOf HandleMouseMessage)
                            SendThread.Start(Messagexml.Descendants("MouseMessage").First().Attributes("buttonState").First().Value)
                        Catch ex As Exception

                        End Try
                    Else
                        Dim Messagexml As XElement = XElement.Parse(singlestring.ToString)
                        ' The text of each replyOk is taken as the name of the request it
                        ' confirms; e.g. <replyOk>OpenDocument</replyOk> completes a waiting
                        ' OpenFile with "Ok".
                        If Messagexml.Descendants("replyOk").Count > 0 Then
                            For Each resultsX As XElement In Messagexml.Descendants("replyOk")
                                HandleResponse(resultsX.Value, "Ok")
                            Next
                        End If
                        ' Object and ObjectData replies carry no request name, so they are matched
                        ' to GetObjectList and GetObjectData by their content. One message can
                        ' satisfy both checks.
                        If Messagexml.Descendants("Object").Count > 0 Then
                            HandleResponse("GetObjectList", Messagexml.ToString())
                            Dim SendThread As New System.Threading.Thread(AddressOf SendObjectList)
                            SendThread.Start(Messagexml)
                        End If
                        If Messagexml.Descendants("ObjectData").Count > 0 Then
                            HandleResponse("GetObjectData", Messagexml.ToString())
                            Dim SendThread As New System.Threading.Thread(AddressOf SendObjectData)
                            SendThread.Start(Messagexml)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Moves the oldest waiting entry with this name from PendingResults to Results, together with
    ''' the reply value. A reply that no one is waiting for, or one that arrives after
    ''' WaitForResponse gave up, is discarded.
    ''' </summary>
    Private Sub HandleResponse(RequestName As Object, ResponseValue As Object)
        SyncLock ResultLock
            Dim matches = From Result In PendingResults Where Result.RequestName = RequestName Select Result
            If matches IsNot Nothing AndAlso matches.Count > 0 Then
                PendingResults.Remove(matches.First())
                Results.Add(New RequestInfo(RequestName, ResponseValue))
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Polls Results every 50 ms until a reply with the name appears or the timeout elapses, so the
    ''' wait can run past the timeout by about one poll. Returns "" on a timeout.
    ''' </summary>
    Private Function WaitForResponse(RequestName As String, Optional Timeout As Integer = ReceiveTimeout) As String
        Dim sw As Stopwatch = New Stopwatch()
        sw.Start()
        Do
            SyncLock ResultLock
                Dim matches = From Result In Results Where Result.RequestName = RequestName Select Result
                If matches IsNot Nothing AndAlso matches.Count > 0 Then
                    Dim r = matches.First()
                    Results.Remove(matches.First())
                    Return r.Result
                End If
            End SyncLock
            Threading.Thread.Sleep(50)
        Loop While sw.ElapsedMilliseconds < Timeout
        SyncLock ResultLock
            ' A final check under the lock covers the gap with HandleResponse: either the wait is
            ' still registered and is withdrawn, or the reply came in after the last poll and is
            ' returned.
            Dim waiting = (From Result In PendingResults Where Result.RequestName = RequestName Select Result).FirstOrDefault()
            If waiting IsNot Nothing Then
                ' Withdraws the wait, so a later reply is not kept for the next caller.
                PendingResults.Remove(waiting)
            Else
                Dim arrived = (From Result In Results Where Result.RequestName = RequestName Select Result).FirstOrDefault()
                If arrived IsNot Nothing Then
                    Results.Remove(arrived)
                    Return arrived.Result
                End If
            End If
        End SyncLock
        Return ""
    End Function

    ''' <summary>
    ''' Opens the command connection. On failure the fields stay as they were and the exception is
    ''' swallowed.
    ''' </summary>
    Private Sub ConnectToZENNOMEX()
        Try

            If CommunicationPort > 0 Then
                CadClient = New Net.Sockets.TcpClient(LocalIp, CommunicationPort)
                If CadClient.Connected Then
                    'create networkstream for communication with server
                    ZENNOMEXStream = CadClient.GetStream
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the handshake. It opens the listener on the given port, blocks until the viewer
    ''' connects and reads the login message. It returns the login's replyport attribute, or zero if
    ''' that is not numeric or anything fails. The asynchronous reads that feed AnalyzeResponse are
    ''' armed only afterwards, so the handshake messages are consumed here.
    ''' </summary>
    Private Function GetPort(PortNumber As Integer) As Integer


        Try
            ' Listens on MyPort for the viewer's callback connection. This stream is only read
            ' from, while commands go over ZENNOMEXStream.
            TcpServerZENNOMEX = New Net.Sockets.TcpListener(LocalAddr, PortNumber)
            TcpServerZENNOMEX.Start()
            'create networkstream for communication with ZENNOMEXViewer
            Dim receiveBytes(1024) As Byte
            Dim receiveBuffer As String = Nothing
            ' Blocks without a time limit until the viewer connects.
            CadClientReceive = TcpServerZENNOMEX.AcceptTcpClient()
            ZENNOMEXStreamReceive = CadClientReceive.GetStream
            ' The login is decoded as ASCII from a single read of up to 1025 bytes and is parsed
            ' as <P3_CMD> with a login child that carries replyport.
            Dim receiveLength As Integer = ZENNOMEXStreamReceive.Read(receiveBytes, 0, receiveBytes.Length)
            receiveBuffer = System.Text.Encoding.ASCII.GetString(receiveBytes, 0, receiveLength)
            ' The second message can arrive in the same read; like every message it starts with <P3_CMD>.
            Dim secondStart As Integer = receiveBuffer.IndexOf("<P3_CMD>", 1)
            ' Example: for "<P3_CMD><login replyport="49100"/></P3_CMD><P3_CMD>...", the search
            ' starts at index 1, so it finds the second envelope; only the first is parsed, giving
            ' "49100".
            Dim returnPort = XElement.Parse(If(secondStart > 0, receiveBuffer.Substring(0, secondStart), receiveBuffer)).Element("login").Attribute("replyport").Value

            If secondStart > 0 Then
                receiveBuffer = receiveBuffer.Substring(secondStart)
            Else
                receiveLength = ZENNOMEXStreamReceive.Read(receiveBytes, 0, receiveBytes.Length)
                receiveBuffer = System.Text.Encoding.ASCII.GetString(receiveBytes, 0, receiveLength)
            End If
            MessageLog += receiveBuffer + vbNewLine
            ZENNOMEXStreamReceive.BeginRead(ReceiveBufferBuffer, 0, ReceiveBufferBuffer.Length, AddressOf ClientRecieveAsync, ZENNOMEXStreamReceive)
            If IsNumeric(returnPort) Then
                Return CInt(returnPort)
            Else
                Return 0
            End If
        Catch ex As Exception
            ' A failure is shown in a message box and reported as zero, which leaves
            ' ConnectToZENNOMEX without a connection.
            MsgBox(ex.Message)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Posts the viewer window handle together with a parent handle. GetParent is called only for
    ''' the first handle; later posts reuse that parent.
    ''' </summary>
    Private Sub SendHandle(Hwnd As Integer)
        If DefaultParentHandle = 0 Then
            DefaultParentHandle = GetParent(Hwnd)
        End If

        ' Example: handle 4660 with parent 1000 gives ConnectHwndToUserControl, 4660 and 1000
        ' joined by Chr(BP_SEP_ITEM).
        Dim sOut As String = "ConnectHwndToUserControl" + Chr(BP_SEP_ITEM) +
            Hwnd.ToString() + Chr(BP_SEP_ITEM) + DefaultParentHandle.ToString()
        bppost.PostSend(0, AppName, MyPort, 0, "bpZENNOMEXViewer", 0, 0, 0, False, Nothing, Nothing, sOut, 0, False, False)

    End Sub
    ''' <summary>
    ''' Posts the ObjectData reply as text after the GetObjectData item; a Nothing reply sends an
    ''' empty data part.
    ''' </summary>
    Private Sub SendObjectData(ObjectDataXml As XElement)
        Dim data As String = ""
        If Not ObjectDataXml Is Nothing Then
            data = ObjectDataXml.ToString()
        End If
        Dim so As String = "GetObjectData" + Chr(BP_SEP_ITEM) +
            data
        bppost.PostSend(0, AppName, MyPort, 0, "bpZENNOMEXViewer", 0, 0, 0, False, Nothing, Nothing, so, 0, False, False)
    End Sub
    ''' <summary>
    ''' Same as SendObjectData but for object lists, tagged GetObjectList.
    ''' </summary>
    Private Sub SendObjectList(ObjectXml As XElement)
        Dim data As String = ""
        If Not ObjectXml Is Nothing Then
            data = ObjectXml.ToString()
        End If
        Dim so As String = "GetObjectList" + Chr(BP_SEP_ITEM) +
            data
        bppost.PostSend(0, AppName, MyPort, 0, "bpZENNOMEXViewer", 0, 0, 0, False, Nothing, Nothing, so, 0, False, False)
    End Sub
    Private Const AppName = "bpCadZENNOMEXConnect"
    'communication between communication_engine and CadZENNOMEXConnect
    Private Sub clsPost_PostReceive(
        ByRef eSenderType As bp_Runtime.enumPOST_SenderType,
        ByRef sSenderSubType As String,
        ByRef lSenderID As Integer,
        ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType,
        ByRef sReceiverSubType As String,
        ByRef lReceiverID As Integer,
        ByRef eMessageType As bp_Runtime.enumPOST_MessageType,
        ByRef lMessageID As Integer,
        ByRef bMessageToNetwork As Boolean,
        ByRef sDB_Source As String,
        ByRef sDB_IDList As String,
        ByRef vTag As Object,
        ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea,
        ByRef bSendBack As Boolean) Handles bppost.PostReceive
        ' Handles only messages whose receiver subtype equals AppName, ignoring case, and whose
        ' receiver ID equals MyPort, so each running instance answers only to its own port. The
        ' tag is split on Chr(BP_SEP_ITEM): the first item names the action and the second, where
        ' needed, is its argument. A missing or non-numeric argument throws, and the message is
        ' then ignored.
        Try
            Dim msgarr() As String = Split(vTag.ToString(), Chr(BP_SEP_ITEM))
            'unpack the sent message to identify the proper handlers
            If sReceiverSubType.ToUpper() = AppName.ToUpper() AndAlso lReceiverID = MyPort Then
                ' Handles, lists and object data are not returned here; they arrive later through
                ' AnalyzeResponse and are posted back.
                Select Case msgarr(0)
                    Case "ShowWindow"
                        Dim h As Integer = Integer.Parse(msgarr(1))
                        ShowWindow(h)
                    Case "HideAndDisconnectWindow"
                        Dim h As Integer = Integer.Parse(msgarr(1))
                        HideAndDisconnectWindow(h)
                    Case "GetWindowHandle"
                        Me.GetWindowHandleAsync()
                    Case "Refresh"
                        Refresh()
                    Case "HideWindow"
                        HideWindow()
                    Case "SetSelection"
                        Dim g As String = msgarr(1)
                        SetSelection(g)
                    Case "GetObjectData"
                        Dim g As String = msgarr(1)
                        GetObjectDataAsync(g)
                    Case "GetObjectList"
                        GetObjectListAsync()
                    Case "SetCommand"
                        Dim c As Integer = Integer.Parse(msgarr(1))
                        ' The integer goes straight to SetCommand, so any resource id can be sent,
                        ' not only those listed in CommandIds.
                        SetCommand(c)
                    Case "OpenFile"
                        Dim f As String = msgarr(1)
                        OpenFile(f)
                    Case "SetView"
                        Dim f As String = msgarr(1)
                        SetView(f)
                    ' Answers only by setting the ByRef bSendBack flag; nothing is sent to the
                    ' viewer.
                    Case "CheckViewer"
                        bSendBack = True
                End Select
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Resource ids that SetCommand sends as resourceId. SetView uses SHADE, WIREFRAME, HiddenLine,
    ''' SHOWEDGES, PERSPECTIVE, PARALLEL, TypeColor and ElementColor, and OpenFile sends
    ''' COORDINATES.
    ''' </summary>
    Public Enum CommandIds
        ID_FILE_MERGE = &H8188
        ID_ADJUST_BOUNDINGSPHERE_SCENE = &HA2C9
        ID_GLVIEW_VIEW_ALL = &HA2B0
        ID_GLVIEW_WIREFRAME = &HA2B5
        ID_GLVIEW_SHADE = &HA2A6
        ID_GLVIEW_COORDINATES = &HA286
        ID_GLVIEW_SHOWEDGES = &HA2AA
        ID_GLVIEW_ROTATE = &HA2A0
        ID_GLVIEW_SELECT = &HA2A2
        ID_GLVIEW_PARALLEL = &HA298
        ID_GLVIEW_PERSPECTIVE = &HA299
        ID_GLVIEW_SELECTION_ZOOMTO = &HA2A3
        ID_GLVIEW_OrbitMode = &HA297
        ID_GLVIEW_WalkMode = &HA2B3
        ID_GLVIEW_HiddenLine = &HA28E
        ID_GLVIEW_ElementColor = &H8025
        ID_GLVIEW_TypeColor = &H8026
    End Enum


End Class
