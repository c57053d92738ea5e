Imports System.Net
Imports bp_Runtime
Imports Qualevia.AldeTra.Allgemein.bp_AdeApi
Imports Xunit

Public Class AdeApiTests
    Implements IDisposable

    ''' <summary>
    ''' The local address the Portal serves on. The Shared constructor also sets it as the address
    ''' the API calls.
    ''' </summary>
    Private Const Base As String = "http://127.0.0.1:47105"
    ''' <summary>
    ''' Each test instance gets its own Portal, disposed in Dispose. Calls records the paths the API
    ''' requested, in order, and StartPageUrl is where Export marks positions.
    ''' </summary>
    Private ReadOnly Portal As New AdePortal.Portal(Base, "ade.xml")
    Private ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' A Shared constructor runs once, before the first instance. The Settings type is found by its
    ''' assembly-qualified name, and GetValue(Nothing) reads its static Default property.
    ''' </summary>
    Shared Sub New()
        ' The API address is a setting of the part (the host's configuration file); set here.
        Dim settings = CType(Type.GetType("Qualevia.AldeTra.Allgemein.bp_AdeApi.Settings, QualeviaAldeTraAllgemeinbpAdeApi").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        settings("AdeApiUrl") = Base
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Portal.Dispose()
    End Sub

    ' Opens the portal: the window itself cannot open (no WebView2 runtime), its message is answered.
    Private Function Started() As ClassAdeApi
        Dim ade As New ClassAdeApi
        ' Registered before StartAde because the box opens during that call. The handler records
        ' the first control text containing WebView2 (or Nothing) and closes the box so StartAde
        ' can return.
        WebPage.Page.WhenOpen("MessageBoxForm", Sub(box)
                                                    Messages.Add(box.Controls.Cast(Of Windows.Forms.Control).Select(Function(c) c.Text).FirstOrDefault(Function(t) t.Contains("WebView2")))
                                                    box.Close()
                                                End Sub)
        ade.StartAde()
        Return ade
    End Function

    ' The page: the user marks positions, then the page script calls the host object's export.
    Private Sub Export(ade As ClassAdeApi, ParamArray marked As String())
        Using client As New WebClient
            For Each id In marked
                ' One GET on the start page per position ID. With no IDs, as in the failed-export
                ' test, nothing is marked.
                client.DownloadString(Portal.StartPageUrl & "?mark=" & id)
            Next
        End Using
        Dim scripting As New AdeApiCallbackHandlerObjectForScripting
        ' ade's ApiCallback_Export is bound by name as the Export handler. CreateDelegate throws
        ' if the name or signature does not match.
        AddHandler scripting.Export, CType([Delegate].CreateDelegate(GetType(EventHandler(Of AdeApiCallbackExportEventArgs)), ade, "ApiCallback_Export"), EventHandler(Of AdeApiCallbackExportEventArgs))
        ' The payload asks for the marked positions. This leads either to DataAvailable or, with
        ' no subscriber, to a bp_Post message.
        scripting.Callback("export", "{""source"":""marked"",""position"":0}")
    End Sub

    <Fact>
    Public Sub StartAdeOpensASessionAndReportsTheMissingBrowser()
        Dim ade = Started()
        ' Exactly one call is expected: the session start, with three callbacks registered.
        Assert.Equal({"startsession/software/<YOUR-SOFTWARE-ID>/location/startpage/registercallbacks/dragstart,export,locationchanged"}, Portal.Calls.ToArray())
        Assert.NotNull(Portal.StartPageUrl)
        Assert.Single(Messages)
        ade.CloseAde()
    End Sub

    <Fact>
    Public Sub ExportCallbackRaisesDataAvailableAndGetDataFetchesEachFormat()
        Dim ade = Started()
        Dim results As New List(Of String)
        AddHandler ade.DataAvailable, Sub(tag)
                                          results.Add(tag)
                                          ' GetData runs inside the DataAvailable handler, once
                                          ' per format. The last portal call recorded is the GAEB
                                          ' XML export with type 82.
                                          results.Add(ade.GetData(AdeExportFormat.GaebXml))
                                          results.Add(ade.GetData(AdeExportFormat.Pdf))
                                          results.Add(ade.GetData(AdeExportFormat.Gaeb2000))
                                      End Sub
        Export(ade, "2")
        Assert.Equal("ausschreiben.de", results(0))
        Dim gaeb As New Xml.XmlDocument
        gaeb.LoadXml(results(1))
        Assert.Equal("82", gaeb.GetElementsByTagName("DP")(0).InnerText)
        Assert.Equal("350", gaeb.GetElementsByTagName("Qty")(0).InnerText)
        Assert.Equal("pdf" & vbCrLf & "2;Oberboden abtragen;350;m2" & vbCrLf, results(2))
        ' GAEB 2000 is converted locally from GAEB XML; the tool box stand-in has no converter.
        Assert.Equal("", results(3))
        Assert.Equal("export/source/marked/format/gaebxml/type/82", Portal.Calls.Last())
    End Sub

    ''' <summary>
    ''' The bp_Post messages, each kept as "sender&gt;receiver:tag".
    ''' </summary>
    Private Received As New List(Of String)

    Private Sub PostReceive(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean)
        Received.Add(sSenderSubType & ">" & sReceiverSubType & ":" & CStr(vTag))
    End Sub

    <Fact>
    Public Sub WithoutSubscriberTheExportGoesOutThroughBpPost()
        Dim host As New bp_Post
        AddHandler host.PostReceive, AddressOf PostReceive
        Dim ade = Started()
        Export(ade, "1")
        ' No handler is attached to DataAvailable, so the export goes from bp_AdeApi to AVA as a
        ' post message carrying the tag.
        Assert.Equal({"bp_AdeApi>AVA:ausschreiben.de"}, Received.ToArray())
    End Sub

    <Fact>
    Public Sub FailedExportShowsThePortalsMessageAndGivesNothing()
        Dim ade = Started()
        Dim result As String = Nothing
        AddHandler ade.DataAvailable, Sub(tag)
                                          WebPage.Page.WhenOpen("MessageBoxForm", Sub(box)
                                                                                      Messages.Add(box.Text)
                                                                                      box.Close()
                                                                                  End Sub)
                                          result = ade.GetData(AdeExportFormat.Text)
                                      End Sub
        ' Nothing is marked, so the export fails. GetData returns "", and the message box is
        ' answered by the handler registered inside DataAvailable.
        Export(ade)
        Assert.Equal("", result)
        Assert.Equal("ausschreiben.de", Messages.Last())
    End Sub

    <Fact>
    Public Sub CallbackPayloadsAndAddressesAreParsed()
        Dim location As AdeLocation = 0
        Dim scripting As New AdeApiCallbackHandlerObjectForScripting
        AddHandler scripting.LocationChanged, Sub(s, e) location = e.Location
        scripting.Callback("locationchanged", "{""location"":""news""}")
        Assert.Equal(AdeLocation.News, location)
        ' As these URLs show, the type is taken from the segment after /callback/, and a path
        ' without /callback/ gives None.
        Assert.Equal(AdeCallbackType.DragStart, AdeApi.GetCallbackType(New Uri("http://x/v2/callback/dragstart/source/marked")))
        Assert.Equal(AdeCallbackType.None, AdeApi.GetCallbackType(New Uri("http://x/v2/other/export")))
        Dim navigation As New AdeApiCallbackHandlerUrlNavigation
        ' Navigation reports true only for callback URLs; the portal path gives false.
        Assert.True(navigation.Callback(New Uri("http://x/v2/callback/export")))
        Assert.False(navigation.Callback(New Uri("http://x/v2/portal")))
    End Sub
End Class
