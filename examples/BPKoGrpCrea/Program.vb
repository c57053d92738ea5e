' Example host of 024_QualeviaAldeTraAllgemeinBPKoGrpC: starts the cost-group catalogue wizard as the
' cost planning does, on the catalogues of DPOOL.BP3DB and the estimates of PROJEKT.BP3DB (folders of the
' AldeTra.INI beside the program), and prints what the cost planning hears through bp_Post.
' Usage: BPKoGrpCrea.Example.exe [catalogue name]
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        ' The installation's part: the databases, empty at first.
        For Each database In {WinPfad("SYSTEM") & "DPOOL.BP3DB", WinPfad("PROJEKT") & "PROJEKT.BP3DB"}
            If Not File.Exists(database) Then File.WriteAllBytes(database, New Byte() {})
        Next
        Dim kostenplanung As New bp_Runtime.bp_Post
        AddHandler kostenplanung.PostReceive, AddressOf PostReceive

        Dim wizard As New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.clsBPKoGrpCrea With {.InKGToEdit = If(args.Length > 0, args(0), "")}
        wizard.Start()
        Console.WriteLine(wizard.OutAnzCreatedKGs & " new catalogue(s): " & wizard.OutNewCreatedKGsSepBySemikolon)
        Return 0
    End Function

    Private Sub PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean)
        If sReceiverSubType = "kostenplanung" Then Console.WriteLine("kostenplanung received """ & CStr(vTag) & """ from " & sSenderSubType)
    End Sub
End Module
