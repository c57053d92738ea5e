' Example host of 034_bpCadZENNOMEXConnect: does the AVA host's part. It names the viewer in AldeTra.INI
' (the stand-in beside this program), starts it through CadZENNOMEXConnect, sends each command as a
' bp_Post message and prints the viewer's events that come back. Given a Revit drawing and element ids,
' it then has the elements shown in the running Revit example (examples/RevitHost).
' Usage: bpCadZENNOMEXConnect.Example.exe <ifc file> [<rvt file> <element ids, separated by ;>]
Imports bp_Runtime

Module Program
    Private WithEvents Post As New bp_Post
    Private ReadOnly Sep As String = Chr(158)

    Private Sub Received(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles Post.PostReceive
        If sReceiverSubType = "bpZENNOMEXViewer" Then Console.WriteLine("event: " & vTag.ToString.Replace(Sep, " | "))
    End Sub

    Private Function Command(port As Integer, ParamArray parts As String()) As Boolean
        Dim answered As Boolean = False
        Post.PostSend(enumPOST_SenderType.Modul, "Example", 0, enumPOST_ReceiverType.Modul, "bpCadZENNOMEXConnect", port, vTag:=String.Join(Sep, parts), bSendback:=answered)
        Threading.Thread.Sleep(300)
        Console.WriteLine("sent " & parts(0))
        Return answered
    End Function

    Function Main(args As String()) As Integer
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("ZENNOMEXViewer", "Pfad", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZENNOMEXViewer.exe"))
        Dim connect As New bpCadZENNOMEXConnect.CadZENNOMEXConnect
        If Not connect.StartZENNOMEXViewer() Then
            Console.WriteLine("viewer not started")
            Return 1
        End If
        Dim port As Integer = connect.GetPort()
        Console.WriteLine("viewer started, port " & port & ", alive: " & Command(port, "CheckViewer"))
        Command(port, "ShowWindow", "0")
        Command(port, "OpenFile", IO.Path.GetFullPath(args(0)))
        Command(port, "GetObjectList")
        Command(port, "SetSelection", "2O2Fr$t4X7Zf8NOew3FLOH;2O2Fr$t4X7Zf8NOew3FLOI")
        Command(port, "GetObjectData", "2O2Fr$t4X7Zf8NOew3FLOH")
        Command(port, "SetView", "SELECTION")
        Command(port, "SetView", "WIREFRAME")
        Command(port, "SetCommand", CInt(bpCadZENNOMEXConnect.CadZENNOMEXConnect.CommandIds.ID_GLVIEW_VIEW_ALL).ToString)
        Command(port, "GetWindowHandle")
        Command(port, "Refresh")
        Command(port, "HideWindow")
        Command(port, "HideAndDisconnectWindow", "0")
        connect.StopServer()
        Console.WriteLine("viewer stopped")
        If args.Length >= 3 Then
            Dim revit As New bpCadZENNOMEXConnect.CadRevitConnect
            Command(0, "Drawing", IO.Path.GetFullPath(args(1)))
            Command(0, "Highlight", args(2))
            revit.StopTCP()
        End If
        Return 0
    End Function
End Module
