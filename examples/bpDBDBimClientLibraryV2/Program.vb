' Example host of 010_bpDBDBimClientLibraryV2: logs into DBD-BIM, opens its GUI and takes an element
' over, reads the element's data, formats its description and updates its BIM key, as the host does.
' It starts the DBD-BIM stand-in (stubs/DBDServices, data bim.xml) on this machine; the GUI page's part
' (the user picks element BIM-IW-175 and takes it over) is done through stubs/WebPage, as the WebView2
' runtime cannot run here.
' Usage: bpDBDBimClientLibraryV2.Example.exe
Imports System.Net
Imports System.Windows.Forms
Imports bp_DBDBimClientLibraryV2

Module Program
    Function Main() As Integer
        ' The WebView2 runtime is not installed here: its start-up failure is reported, not fatal.
        AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("WebView2: " & e.Exception.Message)
        Using server As New DBDServices.BimService("http://127.0.0.1:47010/bim/", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bim.xml"))
            Dim proxy As New TBIMProxy
            proxy.SetLoginData("bim.planer", "bim2024")
            proxy.SetServiceUrl("")
            If Not proxy.BeginSession(1) Then Return 1
            Console.WriteLine("Sitzung " & proxy.SessionID)

            Dim choice As New TBPBIMSetData
            AddHandler choice.DataAvail,
                Sub(available)
                    Dim data As TBPBIMGetData = Nothing
                    If proxy.GetData(data) Then Show(data)
                End Sub
            WebPage.Page.WhenOpen("TfrmGUI",
                Sub(form)
                    Dim view = WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form)
                    Using client As New WebClient
                        client.DownloadString(server.GuiUrl & "?choose=BIM-IW-175")
                    End Using
                    WebPage.Page.Navigate(view, proxy.CallBackUrl)
                    form.Close()
                End Sub)
            proxy.OpenGUI(choice)

            Dim update As New TBPBIMUpdateBIMKeyData With {.DoAsk = True}
            WebPage.Page.WhenOpen("frmUpdateWarnings", Sub(form) WebPage.Page.Click(form, "Button1"))
            If proxy.IsBIMKeyUpdateAvailable("BIM-IW-175") AndAlso proxy.UpdateBIMKey("BIM-IW-175", update) Then
                Console.WriteLine("neuer BIM-Key: " & update.UpdatedBIMKey & " (" & String.Join("; ", update.Warnings) & ")")
                Dim updated As TBPBIMGetData = Nothing
                If proxy.GetDataByBimKey(update.UpdatedBIMKey, updated) Then Console.WriteLine(updated.ShortDescription)
            End If
            Console.WriteLine("Sitzung beendet: " & proxy.EndSession())
        End Using
        Return 0
    End Function

    Private Sub Show(data As TBPBIMGetData)
        Console.WriteLine("übernommen: " & data.BIMKey & " – " & data.ShortDescription)
        Console.WriteLine(data.FormatDescription.AsString())
        For Each taxonomy In data.Taxonomies
            Console.WriteLine("  " & taxonomy.ToString())
        Next
        For Each item In data.ElementDetailPricing.WorkItems
            Console.WriteLine("  " & item.CaptionShort & ": " & item.Price & " je " & item.QuantityUnit & ", Gruppe " & item.Group.GroupID)
        Next
        Console.WriteLine("  Region " & data.CurrentRegionID & ", RTF " & data.FormatDescription.AsRtf().Length & " Zeichen")
    End Sub
End Module
