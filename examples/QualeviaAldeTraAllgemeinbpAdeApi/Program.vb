' Example host of 005_QualeviaAldeTraAllgemeinbpAdeApi: opens the tendering portal, takes the
' positions the user marked when the portal's export callback comes, and closes the portal, as the
' AVA host does through COM. It starts the portal stand-in (stubs/AdePortal, data ade.xml) on this
' machine. The WebView2 runtime cannot run here, so StartAde reports it missing and opens no window;
' the page's part (marking positions, the export call on the host object AdeApi) is done here, on
' the scripting object that StartAde hands to the page.
' Usage: QualeviaAldeTraAllgemeinbpAdeApi.Example.exe
Imports System.Net
Imports System.Windows.Forms
Imports Qualevia.AldeTra.Allgemein.bp_AdeApi

Module Program
    Function Main() As Integer
        Using portal As New AdePortal.Portal("http://127.0.0.1:47005", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ade.xml"))
            Dim ade As New ClassAdeApi
            WebPage.Page.WhenOpen("MessageBoxForm", Sub(box)
                                                        Console.WriteLine("Meldung: " & box.Text)
                                                        box.Close()
                                                    End Sub)
            ade.StartAde()
            Console.WriteLine("Portal: " & portal.StartPageUrl)

            AddHandler ade.DataAvailable,
                Sub(tag)
                    Console.WriteLine("DataAvailable(" & tag & ")")
                    Console.WriteLine(ade.GetData(AdeExportFormat.GaebXml))
                    Console.WriteLine(ade.GetData(AdeExportFormat.Text))
                    Console.WriteLine("GAEB 2000: """ & ade.GetData() & """")
                End Sub

            ' The page: the user marks two positions, then the page script exports.
            Using client As New WebClient
                client.DownloadString(portal.StartPageUrl & "?mark=1")
                client.DownloadString(portal.StartPageUrl & "?mark=2")
            End Using
            Dim scripting As New AdeApiCallbackHandlerObjectForScripting
            AddHandler scripting.Export, CType([Delegate].CreateDelegate(GetType(EventHandler(Of AdeApiCallbackExportEventArgs)), ade, "ApiCallback_Export"), EventHandler(Of AdeApiCallbackExportEventArgs))
            scripting.Callback("export", "{""source"":""marked"",""position"":0}")

            ade.CloseAde()
            Console.WriteLine("calls: " & String.Join(", ", portal.Calls))
        End Using
        Return 0
    End Function
End Module
