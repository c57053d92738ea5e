Imports System.Net
Imports System.Windows.Forms
Imports bp_DBDBimClientLibraryV2
Imports Xunit

''' <summary>
''' xUnit makes a new instance of this class for each test. Each test therefore starts its own
''' BimService on Base, answering from bim.xml, and Dispose stops it at the end of the test.
''' </summary>
Public Class BimClientTests
    Implements IDisposable

    ''' <summary>
    ''' Both the local service and the client's SOAP address are built from Base; the SOAP endpoint
    ''' is Base &amp; "soap".
    ''' </summary>
    Private Const Base As String = "http://127.0.0.1:47110/bim/"
    Private ReadOnly Server As New DBDServices.BimService(Base, "bim.xml")

    ''' <summary>
    ''' The shared constructor runs once, before the first test. The library's settings class is
    ''' reached through reflection by its type name and the Default property. BIMServiceUrl is set
    ''' so that a proxy whose service URL is empty, as in SessionBeginsOnlineAndEnds, still reaches
    ''' the local service.
    ''' </summary>
    Shared Sub New()
        ' The online address is a setting of the part (the host's configuration file); set here.
        Dim settings = CType(Type.GetType("bp_DBDBimClientLibraryV2.My.MySettings, bpDBDBimClientLibraryV2").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        settings("BIMServiceUrl") = Base & "soap"
        ' With a ThreadException handler attached, WinForms passes unhandled UI-thread exceptions
        ' to it instead of showing its own error dialog, which would block the test.
        AddHandler Application.ThreadException, Sub(s, e) Return
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub

    ''' <summary>
    ''' Login builds a proxy with the test account and points it at the local service. Passing a
    ''' different password lets a test check that a login is refused.
    ''' </summary>
    Private Shared Function Login(Optional password As String = "bim2024") As TBIMProxy
        Dim proxy As New TBIMProxy("bim.planer", password)
        proxy.SetServiceUrl(Base & "soap")
        Return proxy
    End Function

    ' The user picks key in the GUI page and takes it over, then closes the window.
    Private Sub TakeOver(proxy As TBIMProxy, key As String, Optional close As Boolean = True)
        ' TakeOver must be called before the call that opens TfrmGUI. It only registers what
        ' happens once that window is open. There it sends the choice to the service's GUI page,
        ' appending "choose=" with "&" or "?" depending on whether GuiUrl already has a query.
        ' Then it steers the form's WebView2 to the proxy's callback address, which hands the
        ' choice over.
        WebPage.Page.WhenOpen("TfrmGUI",
            Sub(form)
                Using client As New WebClient
                    client.DownloadString(Server.GuiUrl & If(Server.GuiUrl.Contains("?"), "&", "?") & "choose=" & key)
                End Using
                Assert.True(WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form), proxy.CallBackUrl))
                ' In edit mode the window is expected to close by itself after the takeover, so
                ' the caller passes close:=False.
                If close Then form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SessionBeginsOnlineAndEnds()
        Dim proxy As New TBIMProxy
        proxy.SetLoginData("bim.planer", "bim2024")
        proxy.SetServiceUrl("")
        Assert.True(proxy.BeginSession(1))
        ' While a session is open, SessionID is a real Guid. After EndSession it is the empty Guid
        ' again.
        Assert.NotEqual(Guid.Empty.ToString, proxy.SessionID)
        Assert.Equal("DE", proxy.GetCurrentRegion())
        Assert.True(proxy.SetCurrentRegion("DE-BY"))
        ' An unknown region is refused, and the current region is not changed.
        Assert.False(proxy.SetCurrentRegion("XX"))
        Assert.True(proxy.EndSession())
        Assert.Equal(Guid.Empty.ToString, proxy.SessionID)
    End Sub

    <Fact>
    Public Sub RefusedLoginLeavesNoSession()
        Dim proxy = Login("falsch")
        ' A refused login leaves SessionID at the empty Guid.
        Assert.False(proxy.BeginSession(1))
        Assert.Equal(Guid.Empty.ToString, proxy.SessionID)
        ' With 3 instead of 1 as the argument, BeginSession fails even with the right password.
        Assert.False(Login().BeginSession(3))
    End Sub

    <Fact>
    Public Sub GuiTakeOverRaisesDataAvailable()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim taken As New List(Of String)
        Dim choice As New TBPBIMSetData
        ' DataAvail only signals that data is ready; the handler fetches the data itself through
        ' GetData.
        AddHandler choice.DataAvail, Sub(available)
                                         Dim data As TBPBIMGetData = Nothing
                                         If proxy.GetData(data) Then taken.Add(data.BIMKey & " " & data.ElementDescription.Caption)
                                     End Sub
        TakeOver(proxy, "BIM-IW-175")
        ' OpenGUI returns False here, yet the takeover has raised DataAvail exactly once with the
        ' chosen key.
        Assert.False(proxy.OpenGUI(choice))
        Assert.Equal({"BIM-IW-175 Innenwand"}, taken.ToArray())
    End Sub

    <Fact>
    Public Sub EditModeClosesWithOkAndRejectsUnknownKeys()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        TakeOver(proxy, "BIM-IW-175-2024", close:=False)
        ' The window opens on the old key and the user takes over the newer one; GetData then
        ' returns the key that was taken over.
        Assert.True(proxy.SetBIMKeyAndShowGUI("BIM-IW-175"))
        Dim data As TBPBIMGetData = Nothing
        Assert.True(proxy.GetData(data))
        Assert.Equal("BIM-IW-175-2024", data.BIMKey)
        ' An unknown key makes SetBIMKeyAndShowGUI return False.
        Assert.False(proxy.SetBIMKeyAndShowGUI("BIM-GIBT-ES-NICHT"))
    End Sub

    <Fact>
    Public Sub GetDataByBimKeyLoadsTaxonomiesDescriptionAndPricing()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim data As TBPBIMGetData = Nothing
        Assert.True(proxy.GetDataByBimKey("BIM-IW-175", data))
        Assert.Equal({"BaseQuantities area", "DIN276-2018 342"}, data.Taxonomies.Select(Function(t) t.ToString).ToArray())
        ' Taxonomy(1) is the second entry of the same list, the DIN 276 one.
        Assert.Equal(TBPBIMTaxonomyTypeEnum.DIN276_2018, data.Taxonomy(1).Type.Enum)
        Assert.Equal("m2", data.ElementDetailPricing.QuantityUnit)
        Assert.True(data.IsLicenced)
        Dim item = data.ElementDetailPricing.WorkItems(0)
        Assert.Equal(62.6D, item.Price)
        Assert.Equal(0.85D, item.TimeValue)
        Assert.Equal({"Lohn", "Material"}, item.PriceParts.Select(Function(p) p.Name).ToArray())
        Assert.Equal({"WorkCategory", "DIN276"}, item.Taxonomies.Select(Function(t) t.Type.Name).ToArray())
        Dim properties = item.Group.Properties
        Assert.Equal(3, CType(properties(0), IBPSTLBDomainProperty).ValueId)
        Assert.Equal(17.5D, CType(properties(1), IBPSTLBNumericProperty).NumericValue)
        Dim complement = CType(properties(2), IBPSTLBComplementProperty)
        Assert.Equal(TBPSTLBComplementPropertyType.bidder, complement.Type)
        Assert.IsAssignableFrom(Of IBPSTLBSpan)(complement.EditableText(0))
        Assert.IsAssignableFrom(Of IBPSTLBBreak)(complement.EditableText(1))
        Assert.Equal(17.5D, CType(data.DinSpecFeatureSet.FeatureValues(0), IBPDINSPECNumericFeatureValueIdentification).Value)
        Assert.Equal("DE", data.CurrentRegionID)
        ' An unknown key delivers nothing.
        Dim unknown As TBPBIMGetData = Nothing
        ' For an unknown key the call still returns True, but description and pricing stay
        ' Nothing. True only means the request was answered.
        Assert.True(proxy.GetDataByBimKey("BIM-GIBT-ES-NICHT", unknown))
        Assert.Null(unknown.ElementDescription)
        Assert.Null(unknown.ElementDetailPricing)
    End Sub

    <Fact>
    Public Sub BimKeyUpdateShowsWarningsAndMayBeCancelled()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        ' An update is offered only for the old key, not for the key it is updated to.
        Assert.True(proxy.IsBIMKeyUpdateAvailable("BIM-IW-175"))
        Assert.False(proxy.IsBIMKeyUpdateAvailable("BIM-IW-175-2024"))
        Dim cancelled As New TBPBIMUpdateBIMKeyData With {.DoAsk = True}
        ' With DoAsk set to True, frmUpdateWarnings opens; Button2 cancels it. The cancelled
        ' update returns False, sets Break and leaves UpdatedBIMKey empty.
        WebPage.Page.WhenOpen("frmUpdateWarnings", Sub(form) WebPage.Page.Click(form, "Button2"))
        Assert.False(proxy.UpdateBIMKey("BIM-IW-175", cancelled))
        Assert.True(cancelled.Break)
        Assert.Equal("", cancelled.UpdatedBIMKey)
        Dim updated As New TBPBIMUpdateBIMKeyData With {.DoAsk = False}
        ' With DoAsk set to False, the update runs without the dialog and returns the warnings and
        ' the new key.
        Assert.True(proxy.UpdateBIMKey("BIM-IW-175", updated))
        Assert.Equal({"Die Festigkeitsklasse wurde ersetzt."}, updated.Warnings)
        Assert.True(updated.BIMKeyUpdated)
        Assert.Equal("BIM-IW-175-2024", updated.UpdatedBIMKey)
    End Sub

    <Fact>
    Public Sub DescriptionFormatsAsTextRtfAndShortText()
        Dim proxy = Login()
        Assert.True(proxy.BeginSession(1))
        Dim data As TBPBIMGetData = Nothing
        proxy.GetDataByBimKey("BIM-IW-175", data)
        Dim format = data.FormatDescription
        ' The text's line ends are made uniform before comparing. First every LF becomes CRLF,
        ' then CR followed by CRLF collapses to CRLF. For example, "a" & vbCrLf becomes "a" & vbCr
        ' & vbCrLf and then "a" & vbCrLf again, and "a" & vbLf also ends as "a" & vbCrLf.
        Assert.Equal("+Innenwand" & vbCrLf & "_Innenwand KS 17,5" & vbCrLf & "    -Dicke: 17,5 cm" & vbCrLf & vbCrLf &
                     "   +Mauerwerk" & vbCrLf & "   _Kalksandstein" & vbCrLf & "       -Festigkeit: SFK 12" & vbCrLf, format.AsString().Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
        Assert.Equal("Innenwand KS 17,5 Kalksandstein", data.ShortDescription)
        Dim rtf = format.AsRtf()
        Assert.StartsWith("{\rtf", rtf)
        Assert.Contains("Festigkeit: SFK 12", rtf)
        ' A formatter with no description gives an empty string.
        Assert.Equal("", New TFormatBPBIMDescription().AsString())
    End Sub
End Class
