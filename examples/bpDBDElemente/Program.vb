' Example host of 002_bpDBDElemente: takes a cost element over from the DBD catalogue browser (with
' its variable asked and preset) and from DBD-BIM, and fills the long texts of its positions through
' bp_dXML, as the cost-planning program does. The browser is the stand-in stubs/nsHTMLBrowserFramework
' (data nsHTMLBrowserFramework.xml), DBD-BIM the stand-in server stubs/DBDServices (data bim.xml) on
' this machine; the dialogs and the DBD-BIM page are answered here (stubs/WebPage).
' Usage: bpDBDElemente.Example.exe
Imports System.Net
Imports System.Windows.Forms
Imports bpDBDElemente

Module Program
    Function Main() As Integer
        AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("WebView2: " & e.Exception.Message)
        ' The host is a German program: numbers are read and shown in German.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")

        ' DBD: element E-4711 with its variable A preset to 12,5 m2; the user confirms the value.
        Dim dbd As New DBDConnect("DBD")
        Dim taken As DBDElement = Nothing
        AddHandler dbd.DBDElementeDataAvailable, Sub(element) taken = element
        WebPage.Page.WhenOpen("frmAskForVar", Sub(form) WebPage.Page.Click(form, "btnOk"))
        dbd.OpenDBDGUIInterface("DBD|Kostenelemente 04/2024" & Chr(158) & "E-4711||10|20|30||", "", "Fläche=A=m2=12,5", False)
        Show(taken)
        dbd.Disconnect()

        ' DBD-BIM: the login is stored, the user takes element BIM-IW-175 over in the DBD-BIM page.
        Using server As New DBDServices.BimService("http://127.0.0.1:47002/bim/", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bim.xml"))
            DBDCatalog.SetDBDBIMOnlineUserInfo("bim.planer", "bim2024")
            Dim bim As New DBDConnect("BIM")
            AddHandler bim.DBDElementeDataAvailable, Sub(element) taken = element
            WebPage.Page.WhenOpen("TfrmGUI",
                Sub(form)
                    Using client As New WebClient
                        client.DownloadString(server.GuiUrl & "?choose=BIM-IW-175")
                    End Using
                    WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form), "http://localhost/bp_DBDBIMClientLibrary/callback")
                    form.Close()
                End Sub)
            bim.OpenDBDGUIInterface("", "", "", False)
            Show(taken)

            ' Long texts of the positions through bp_dXML (its stand-in has no catalogue texts and
            ' hands back the texts the positions carry).
            Dim positions As New Collection
            For Each position As DBDPosition In taken.Positions
                position.Langtext = position.DescriptionText
                positions.Add(position)
            Next
            Console.WriteLine("Langtexte versorgt: " & bim.GetLangtexteOfPosCollection(positions, IntPtr.Zero))
            bim.Disconnect()
        End Using
        Return 0
    End Function

    Private Sub Show(element As DBDElement)
        If element Is Nothing Then
            Console.WriteLine("kein Element")
            Return
        End If
        Console.WriteLine(element.CatalogName & " " & element.ID & " " & element.Caption & " " & element.BIMKey & " [" & element.GetStringOfDBDVars() & "]")
        Console.WriteLine("  Ident: " & element.getDBDIdent().Replace(Chr(158), "¶"))
        For Each position As DBDPosition In element.Positions
            Console.WriteLine("  " & position.DescriptionText & ": " & position.Qty & " " & position.QU & " à " & position.BasisPrice & ", STLB " & position.getStlbIdent())
        Next
    End Sub
End Module
