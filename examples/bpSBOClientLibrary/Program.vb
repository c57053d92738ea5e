' Example host of 029_bpSBOClientLibrary: logs into STLB-Bau (SBO), opens its GUI and takes a group
' over, reads the group's texts and price, and lets the service compute a described group, as the
' host does. It starts the SBO stand-in (stubs/DBDServices, data sbo.xml) on this machine; the GUI
' page's part (the user picks group 4711 and takes it over) is done through stubs/WebPage, as the
' WebView2 runtime cannot run here.
' Usage: bpSBOClientLibrary.Example.exe
Imports System.Net
Imports System.Windows.Forms
Imports bp_SBOClientLibrary

Module Program
    Function Main() As Integer
        ' The WebView2 runtime is not installed here: its start-up failure is reported, not fatal.
        AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("WebView2: " & e.Exception.Message)
        Using server As New DBDServices.SboService("http://127.0.0.1:47029/sbo/", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sbo.xml"))
            Dim proxy As New TSBOProxy
            proxy.SetLoginData("sbo.planer", "sbo2024")
            proxy.SetServiceUrl("")
            If Not proxy.BeginSession(1) Then Return 1
            Console.WriteLine("Sitzung " & proxy.SessionID)

            Dim choice As New TSetDataGuiData
            AddHandler choice.DataAvailable,
                Sub(available)
                    Dim data As TGetDataData = Nothing
                    If proxy.GetData(data) Then Show(data.CatalogName, data.Groups)
                End Sub
            WebPage.Page.WhenOpen("TfrmGUI",
                Sub(form)
                    Using client As New WebClient
                        client.DownloadString(server.GuiUrl & "?choose=4711")
                    End Using
                    WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form), proxy.CallBackUrl)
                    form.Close()
                End Sub)
            proxy.SetDataGui(choice)

            Dim input As New TBatchComputeInputData With {.WithCompletion = False}
            Dim description As New TBPSBOGroupDescription With {.ID = 4711, .ExternalId = "Pos. 1.10"}
            description.AddPropertyItem(New TBPSBODomainProperty With {.Id = 10, .Idx = 1, .ValueId = 3})
            input.AddGroupDescriptionItem(description)
            Dim output As TBatchComputeOutputData = Nothing
            If proxy.BatchCompute(input, output) Then Show("berechnet", output.Groups)
            Console.WriteLine("Sitzung beendet: " & proxy.EndSession())
        End Using
        Return 0
    End Function

    Private Sub Show(title As String, groups As IBPSBOGroup())
        For Each group As TBPSBOGroup In groups
            Console.WriteLine(title & ": " & group.Identifier & " " & group.BriefDescription & " [" & group.ExternalId & "] vollständig=" & group.IsComplete)
            Console.WriteLine("  " & group.DetailDescriptionToString().Replace(vbCrLf, " / "))
            Console.WriteLine("  EP " & group.Price.UnitPrice.Value & " = " & String.Join(" + ", group.Price.UnitPrice.PriceParts.Select(Function(p) p.ToString())))
        Next
    End Sub
End Module
