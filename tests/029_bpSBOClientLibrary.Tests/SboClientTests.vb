Imports System.Net
Imports System.Windows.Forms
Imports bp_Runtime
Imports bp_SBOClientLibrary
Imports Xunit

''' <summary>
''' Each test gets a new instance of this class, so each test runs against its own local service at
''' Base, which Dispose stops.
''' </summary>
Public Class SboClientTests
    Implements IDisposable

    Private Const Base As String = "http://127.0.0.1:47129/sbo/"
    Private ReadOnly Server As New DBDServices.SboService(Base, "sbo.xml")

    Shared Sub New()
        ' The online address is a setting of the part (the host's configuration file); set here.
        Dim settings = CType(Type.GetType("bp_SBOClientLibrary.My.MySettings, bpSBOClientLibrary").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        settings("SBOServiceUrl") = Base & "soap"
        ' With a handler attached, WinForms calls it for UI-thread exceptions instead of showing
        ' its error dialog, which would block the run.
        AddHandler Application.ThreadException, Sub(s, e) Return
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub

    ''' <summary>
    ''' Only sets credentials and address; a session still needs BeginSession. The default password
    ''' is the one the service accepts, and "falsch" is refused.
    ''' </summary>
    Private Shared Function Login(Optional password As String = "sbo2024") As TSBOProxy
        Dim proxy As New TSBOProxy With {.FUser = "sbo.planer", .FPassword = password}
        proxy.SetServiceUrl(Base & "soap")
        Return proxy
    End Function

    ' The user picks group in the GUI page (when given) and takes it over, then closes the window.
    Private Sub TakeOver(proxy As TSBOProxy, group As String, Optional close As Boolean = True)
        ' Registers the handling before the proxy opens the window, so it must be called before
        ' StartGUI or SetDataGui.
        WebPage.Page.WhenOpen("TfrmGUI",
            Sub(form)
                If group <> "" Then
                    Using client As New WebClient
                        ' Tells the service which group to hand over. The query is joined with "&"
                        ' when GuiUrl already has one and with "?" otherwise.
                        client.DownloadString(Server.GuiUrl & If(Server.GuiUrl.Contains("?"), "&", "?") & "choose=" & group)
                    End Using
                    ' Leading the page in the window's WebView2 to the proxy's callback address is
                    ' what passes the choice back to the proxy.
                    Assert.True(WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form), proxy.CallBackUrl))
                End If
                If close Then form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SessionBeginsOnlineAndEnds()
        Dim proxy As New TSBOProxy
        proxy.SetLoginData("sbo.planer", "sbo2024")
        ' With an empty address, the session can reach the test server only through the
        ' SBOServiceUrl setting written in the shared constructor.
        proxy.SetServiceUrl("")
        Assert.True(proxy.BeginSession(1))
        Assert.True(proxy.SetCurrentRegion("DE"))
        Assert.False(proxy.SetCurrentRegion("XX"))
        Assert.True(proxy.EndSession())
        Dim refused = Login("falsch")
        Assert.False(refused.BeginSession(1))
        ' A refused login leaves the session ID at the empty Guid.
        Assert.Equal(Guid.Empty.ToString, refused.SessionID)
    End Sub

    <Fact>
    Public Sub TakeOverRaisesDataAvailableAndGetDataReadsTheGroup()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim data As TGetDataData = Nothing
        Dim choice As New TSetDataGuiData
        ' The asserts below rely on this handler filling data before SetDataGui returns.
        AddHandler choice.DataAvailable, Sub(available) proxy.GetData(data)
        TakeOver(proxy, "4711")
        ' The expected result is False, while the group still arrives through DataAvailable.
        Assert.False(proxy.SetDataGui(choice))
        Assert.Equal("STLB-Bau 2024-04", data.CatalogName)
        Assert.Equal(2024, data.CatalogVersionYear)
        Dim group = data.GroupItem(0)
        Assert.Equal({"012.0100.0010", "m2"}, {group.Identifier, group.Unit})
        ' The description's lines are joined with vbCrLf.
        Assert.Equal("Mauerwerk der Innenwand" & vbCrLf & "Kalksandstein, Dicke 17,5 cm.", group.DetailDescriptionToString())
        Assert.Contains("Kalksandstein", group.DetailDescriptionToRtfString())
        ' Part 2 of the description is the numeric one; the cast throws if it is not.
        Dim numeric = CType(group.DetailDescription(2), IBPSBONumericTextPart)
        Assert.Equal("17,5", numeric.EditableText.ToString())
        Assert.Equal(17.5, CType(numeric.GetPropertyItem(), IBPSBONumericProperty).NumericValue)
        Assert.Equal(TBPSBOTaxonomyType.DIN276_18, group.TaxonomyItem(0).Type)
        Assert.Equal(62.6, group.Price.UnitPrice.Value)
        ' Commas become points so the check does not depend on the culture's decimal separator.
        Assert.Equal({"Lohn: 38.5", "Material: 24.1"}, group.Price.UnitPrice.PriceParts.Select(Function(p) p.ToString().Replace(",", ".")).ToArray())
        Assert.True(group.IsLicensed)
    End Sub

    <Fact>
    Public Sub EditModeClosesWithOkAndAnUnknownGroupShowsNothing()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim edit As New TSetDataGuiData With {.Edit = True}
        edit.GroupDescription.ID = 4712
        ' close:=False, because in edit mode the window is expected to close by itself after the
        ' takeover.
        TakeOver(proxy, "4712", close:=False)
        Assert.True(proxy.StartGUI(edit))
        Dim data As TGetDataData = Nothing
        Assert.True(proxy.GetData(data))
        Assert.Equal("Bewehrung nach Statik", data.GroupItem(0).DetailDescriptionToString())
        Dim unknown As New TSetDataGuiData With {.Edit = True}
        unknown.GroupDescription.ID = 9999
        ' The window closes by itself: no window is left open for the user to close.
        Dim offen As Boolean = False
        ' The registration holds only inside this Using block.
        Using WebPage.Page.WhenOpen("TfrmGUI", Sub(form)
                                                   offen = True
                                                   form.Close()
                                               End Sub)
            Assert.False(proxy.SetDataGui(unknown))
        End Using
        ' False proves that no window opened for the unknown ID.
        Assert.False(offen)
    End Sub

    ''' <summary>
    ''' Filled by PostReceive; a new list for each test.
    ''' </summary>
    Private Received As New List(Of String)

    ''' <summary>
    ''' The signature, all ByRef, matches the PostReceive event of bp_Post. Each message is kept as
    ''' "sender subtype&gt;receiver subtype:tag".
    ''' </summary>
    Private Sub PostReceive(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean)
        Received.Add(sSenderSubType & ">" & sReceiverSubType & ":" & CStr(vTag))
    End Sub

    <Fact>
    Public Sub WithoutHandlerTheTakeOverGoesOutThroughBpPost()
        Dim host As New bp_Post
        AddHandler host.PostReceive, AddressOf PostReceive
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        TakeOver(proxy, "4711")
        ' This choice has no DataAvailable handler, so the takeover is expected to go out as a
        ' bp_Post message.
        proxy.SetDataGui(New TSetDataGuiData)
        Assert.Equal({"SBOCLIENTLIBRARY>SBOCLIENT:DATAAVAILABLE"}, Received.ToArray())
    End Sub

    <Fact>
    Public Sub BatchComputeCompletesOnlyWhenAsked()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim input As New TBatchComputeInputData
        Dim description As New TBPSBOGroupDescription With {.ID = 4711, .ExternalId = "1.10"}
        description.AddPropertyItem(New TBPSBODomainProperty With {.Id = 10, .Idx = 1, .ValueId = 3})
        input.AddGroupDescriptionItem(description)
        Dim output As TBatchComputeOutputData = Nothing
        ' Without WithCompletion the group comes back incomplete, with its ExternalId returned
        ' unchanged.
        Assert.True(proxy.BatchCompute(input, output))
        Dim group = CType(output.GroupItem(0), TBPSBOGroup)
        Assert.Equal({"1.10", "False"}, {group.ExternalId, group.IsComplete.ToString})
        input.WithCompletion = True
        Assert.True(proxy.BatchCompute(input, output))
        Assert.True(output.GroupItem(0).IsComplete)
        ' One unknown ID among the descriptions makes the whole batch return False.
        input.AddGroupDescriptionItem(New TBPSBOGroupDescription With {.ID = 9999})
        Assert.False(proxy.BatchCompute(input, output))
    End Sub
End Class
