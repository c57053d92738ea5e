' Example host of 053_NetDBDonline: edits a GAEB text in the STLB-Bau online dialog, as the host
' program would. It starts the service stand-in (stubs/DBDServices) on this machine; the page's part
' (the user takes text 012-100 and confirms) is done through stubs/WebPage, as no browser engine runs here.
' Usage: NetDBDonline.Example.exe [user] [password]
Imports System.Net
Imports System.Windows.Forms

Module Program
    Function Main(args As String()) As Integer
        Using server As New DBDServices.StlbBauOnline("http://127.0.0.1:47053/stlbbau/", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stlbbau.xml"))
            Dim dialog As New NetDBDonline.clss_start
            dialog.DBD_UserName = If(args.Length > 0, args(0), "planer")
            dialog.DBD_UserPassWD = If(args.Length > 1, args(1), "bau2024")
            dialog.DBD_InTextString = "<GAEB xmlns=""http://www.gaeb.de/GAEB_DA_XML/DA84/3.1""><Award><BoQ><BoQBody><Itemlist>" &
                "<Item RNoPart=""1""><Qty>1</Qty><QU>psch</QU></Item></Itemlist></BoQBody></BoQ></Award></GAEB>"
            dialog.sOKExitUrl = "http://127.0.0.1:47053/stlbbau/ok"
            dialog.sCancelExitUrl = "http://127.0.0.1:47053/stlbbau/cancel"

            WebPage.Page.WhenOpen("FormDBDBrowser",
                Sub(form)
                    Dim browser = WebPage.Page.Find(Of WebBrowser)(form)
                    ' The editor page is shown once the dialog has logged in.
                    Do Until browser.Visible OrElse Not form.Visible
                        Application.DoEvents()
                        Threading.Thread.Sleep(10)
                    Loop
                    If Not form.Visible Then Return
                    Using client As New WebClient
                        client.DownloadString(server.EditorUrl & "?choose=012-100")
                    End Using
                    WebPage.Page.Navigated(browser, dialog.sOKExitUrl, "STLB-Bau Online")
                End Sub)

            Dim ok As Boolean = dialog.Start()
            Console.WriteLine("Start: " & ok & " " & dialog.ReturnString)
            Console.WriteLine("calls: " & String.Join(", ", server.Calls))
            Console.WriteLine(dialog.DBD_OutTextString)
            Return If(ok, 0, 1)
        End Using
    End Function
End Module
