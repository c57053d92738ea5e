Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Xunit

Public Class OnlineDialogTests
    ''' <summary>
    ''' A local loopback address where the test's service listens; its paths carry the SOAP endpoint
    ''' and the OK and cancel exit pages.
    ''' </summary>
    Private Const Base As String = "http://127.0.0.1:47153/stlbbau/"
    ' The service address is a setting of the part (the host's configuration file); the tests set it here.
    Shared Sub New()
        ' The settings type sits in the NetDBDonline assembly and is reached by reflection; the
        ' shared constructor sets the service address once, before any test uses it.
        Dim settings = CType(Type.GetType("NetDBDonline.My.MySettings, NetDBDonline").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        settings("NetDBDonline_WS_DBD_TSTLBBau_WSDL_V1") = Base & "soap"
    End Sub

    ''' <summary>
    ''' A GAEB DA84 text with one lump-sum item, to be uploaded to the service.
    ''' </summary>
    Private Const InText As String = "<GAEB xmlns=""http://www.gaeb.de/GAEB_DA_XML/DA84/3.1""><Award><BoQ><BoQBody><Itemlist>" &
        "<Item RNoPart=""1""><Qty>1</Qty><QU>psch</QU></Item></Itemlist></BoQBody></BoQ></Award></GAEB>"

    ' Opens the dialog; once the editor page is up, the user takes textId and confirms.
    Private Shared Function Edit(server As DBDServices.StlbBauOnline, password As String, inText As String, textId As String, Optional confirmed As Boolean = True) As NetDBDonline.clss_start
        Dim dialog As New NetDBDonline.clss_start With {.DBD_UserName = "planer", .DBD_UserPassWD = password,
            .DBD_InTextString = inText, .sOKExitUrl = Base & "ok", .sCancelExitUrl = Base & "cancel"}
        ' The handler runs when the browser form opens, while Start is still running.
        WebPage.Page.WhenOpen("FormDBDBrowser",
            Sub(form)
                Dim browser = WebPage.Page.Find(Of WebBrowser)(form)
                ' Messages are pumped until the browser shows the editor page, or until the form
                ' has closed, e.g. after a refused login.
                Do Until browser.Visible OrElse Not form.Visible
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                Loop
                ' A form that has already closed gets no choice and no confirmation.
                If Not form.Visible Then Return
                Using client As New WebClient
                    ' The user's pick of a text is sent straight to the service's editor page.
                    client.DownloadString(server.EditorUrl & "?choose=" & textId)
                End Using
                ' Navigating to the OK exit address is how the dialog learns that the user
                ' confirmed.
                WebPage.Page.Navigated(browser, dialog.sOKExitUrl, "STLB-Bau Online")
            End Sub)
        ' Start returns True only when the user confirmed and the password is the right one.
        Assert.Equal(confirmed AndAlso password = "bau2024", dialog.Start())
        Return dialog
    End Function

    <Fact>
    Public Sub LoginUploadEditDownloadLogout()
        Using server As New DBDServices.StlbBauOnline(Base, "stlbbau.xml")
            Dim dialog = Edit(server, "bau2024", InText, "013-200")
            ' Login, clearing, upload, editing, download and logout are called in exactly this
            ' order.
            Assert.Equal({"Login", "Clear", "GAEBIn", "Edit", "GAEBOut", "Logout"}, server.Calls.ToArray())
            Dim result As New Xml.XmlDocument
            result.LoadXml(dialog.DBD_OutTextString)
            Dim items = result.GetElementsByTagName("Item")
            ' The downloaded text holds the uploaded lump-sum item followed by the chosen one.
            Assert.Equal(2, items.Count)
            Assert.Equal("psch", items(0)("QU").InnerText)
            Assert.Contains("Bodenplatte C25/30", items(1).InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTextNothingIsUploaded()
        Using server As New DBDServices.StlbBauOnline(Base, "stlbbau.xml")
            ' With an empty text the dialog skips the upload and still downloads the chosen text.
            Dim dialog = Edit(server, "bau2024", "", "012-100")
            Assert.DoesNotContain("GAEBIn", server.Calls)
            Assert.Contains("Innenwand KS 17,5 cm", dialog.DBD_OutTextString)
        End Using
    End Sub

    ' A service whose download of the edited text fails.
    Private Class DownloadFails
        Inherits DBDServices.StlbBauOnline
        Public Sub New()
            MyBase.New(Base, "stlbbau.xml")
        End Sub
        Protected Overrides Function Page(request As HttpListenerRequest, body As String, ByRef contentType As String) As String
            ' Only the download of the edited text fails; every other page is answered as usual.
            If request.Url.AbsolutePath.Contains("/gaebout/") Then Throw New IOException("Download gestört")
            Return MyBase.Page(request, body, contentType)
        End Function
    End Class

    <Fact>
    Public Sub AFailedDownloadIsNoConfirmedText()
        Using server As New DownloadFails
            Dim dialog = Edit(server, "bau2024", InText, "013-200", confirmed:=False)
            ' The failure leaves a message in ReturnString, and the session is still logged out.
            Assert.NotEqual("", dialog.ReturnString)
            Assert.Contains("Logout", server.Calls)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedLoginAbortsWithTheServiceMessage()
        Using server As New DBDServices.StlbBauOnline(Base, "stlbbau.xml")
            Dim dialog = Edit(server, "falsch", InText, "012-100")
            Assert.Contains("Kennwort falsch", dialog.ReturnString)
            Assert.Equal("", dialog.DBD_OutTextString)
            ' After a refused login no other call reaches the service.
            Assert.Equal({"Login"}, server.Calls.ToArray())
        End Using
    End Sub
End Class
