Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports bpDBDElemente
Imports Xunit

''' <summary>
''' xUnit tests that drive the DBD and DBD-BIM connections through their dialogs under a German
''' culture. Each test first prepares its input, either a catalogue file for the browser or a local
''' BIM service, and registers handlers that answer or close forms as they open. The test then opens
''' the GUI interface and checks the element that arrives through DBDElementeDataAvailable. OpenDBD
''' holds the shared sequence for the DBD cases: answer the variable dialog, expect exactly one
''' event, then disconnect.
''' </summary>
Public Class DBDElementeTests
    ''' <summary>
    ''' Tests build a full ident by appending Chr(158) and an element part to this, and expect
    ''' getDBDIdent to give that string back unchanged.
    ''' </summary>
    Private Const Ident As String = "DBD|Kostenelemente 04/2024"

    ''' <summary>
    ''' Runs once before the first test. It points the BIM client's BIMServiceUrl setting at port
    ''' 47102, where the last test starts its BimService. The empty ThreadException handler keeps
    ''' WinForms from showing its exception dialog for errors on the UI thread.
    ''' </summary>
    Shared Sub New()
        ' The host is a German program; the DBD-BIM online address is a setting of 010, set here.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim settings = CType(Type.GetType("bp_DBDBimClientLibraryV2.My.MySettings, bpDBDBimClientLibraryV2").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        settings("BIMServiceUrl") = "http://127.0.0.1:47102/bim/soap"
        AddHandler Application.ThreadException, Sub(s, e) Return
    End Sub

    Public Sub New()
        ' CurrentCulture belongs to a thread, so each test instance sets it again for the thread
        ' it is built on.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub

    ' The browser stand-in reads nsHTMLBrowserFramework.xml when it connects; each test writes its own.
    Private Shared Sub Catalogue(Optional change As Func(Of String, String) = Nothing)
        Dim text = File.ReadAllText("catalogue.xml")
        File.WriteAllText("nsHTMLBrowserFramework.xml", If(change Is Nothing, text, change(text)))
    End Sub

    ''' <summary>
    ''' A reused connection gains one more handler per call, but each call counts only in its own
    ''' locals, so the check that exactly one event arrived stays per call. The result is Nothing
    ''' when the event delivers Nothing.
    ''' </summary>
    Private Shared Function OpenDBD(dbdIdent As String, preset As String, Optional answer As String = Nothing, Optional dbd As DBDConnect = Nothing) As DBDElement
        If dbd Is Nothing Then dbd = New DBDConnect("DBD")
        Dim taken As DBDElement = Nothing
        Dim raised As Integer = 0
        AddHandler dbd.DBDElementeDataAvailable, Sub(element)
                                                     taken = element
                                                     raised += 1
                                                 End Sub
        ' The registration is held in a Using block and disposed once OpenDBDGUIInterface has
        ' returned, unlike the WhenOpen calls in the other tests.
        Using WebPage.Page.WhenOpen("frmAskForVar", Sub(form)
                                                  Dim value = form.Controls.Find("txtVariblenWert", True)(0)
                                                  ' The dialog fills in the current value when shown; the user types over it.
                                                  Do While value.Tag Is Nothing
                                                      ' DoEvents keeps the message loop running so the
                                                      ' dialog can set Tag. The loop does not end if Tag
                                                      ' is never set.
                                                      Application.DoEvents()
                                                  Loop
                                                  ' Without an answer the value the dialog filled in
                                                  ' is accepted, as in the first test with its preset.
                                                  If answer IsNot Nothing Then value.Text = answer
                                                  WebPage.Page.Click(form, "btnOk")
                                              End Sub)
            Assert.True(dbd.OpenDBDGUIInterface(dbdIdent, "", preset, False))
        End Using
        Assert.Equal(1, raised)
        dbd.Disconnect()
        Return taken
    End Function

    <Fact>
    Public Sub DbdElementIsTakenOverWithPresetVariable()
        Catalogue()
        ' Quantities follow from the preset area 12.5: 12.5 × 1.05 = 13.125 and 12.5 × 2 = 25. The
        ' variable also comes back renamed and with a decimal point.
        Dim element = OpenDBD(Ident & Chr(158) & "E-4711||10|20|30||", "Fläche=A=m2=12,5")
        Assert.Equal({"E-4711", "DBD-BT 2024", "Innenwand KS 17,5"}, {element.ID, element.CatalogName, element.Caption})
        Assert.Equal("Area=A=m2=12.5", element.GetStringOfDBDVars())
        Assert.Equal(Ident & Chr(158) & "E-4711||10|20|30||", element.getDBDIdent())
        Dim positions = element.Positions.Cast(Of DBDPosition).ToArray()
        Assert.Equal({"13.125", "25"}, positions.Select(Function(p) p.Qty).ToArray())
        Assert.Equal({"012", "023"}, positions.Select(Function(p) p.WCtg).ToArray())
        Assert.Equal("62.60", positions(0).BasisPrice)
        Assert.Equal("342", positions(0).Catalogs.Cast(Of DBDCatalog).Single().CtlgCode)
        Assert.Equal("4711||10|1|3||20|0|0||", positions(0).getStlbIdent())
    End Sub

    <Fact>
    Public Sub AskedVariableTakesTheUsersValueAndWithoutIdentTheBrowsersChoice()
        Catalogue()
        Dim dbd As New DBDConnect("DBD")
        ' With no ident and no preset, the element chosen in the catalogue file is taken. The
        ' answer 4 gives 4 × 1.05 = 4.2 and 4 × 2 = 8.
        Dim element = OpenDBD("", "", "4", dbd)
        Assert.Equal("E-4711", element.ID)
        Assert.Equal({"4.2", "8"}, element.Positions.Cast(Of DBDPosition).Select(Function(p) p.Qty).ToArray())
        ' After its Disconnect the same connection takes the next element; a mistyped value keeps the variable's 1.
        element = OpenDBD("", "", "abc", dbd)
        ' The fallback value 1 gives 1 × 1.05 = 1.05 and 1 × 2 = 2.
        Assert.Equal({"1.05", "2"}, element.Positions.Cast(Of DBDPosition).Select(Function(p) p.Qty).ToArray())
    End Sub

    <Fact>
    Public Sub IncompleteOrAbortedElementArrivesAsNothing()
        Catalogue(Function(text) text.Replace("IsComplete=""Yes""", "IsComplete=""No"""))
        ' This registration has no Using block and stays in place for both opens below.
        WebPage.Page.WhenOpen("MessageBoxForm", Sub(box) box.Close())
        Assert.Null(OpenDBD("", ""))
        ' Catalogue starts again from catalogue.xml, so IsComplete is back to its original value
        ' and only UserAbort differs.
        Catalogue(Function(text) text.Replace("UserAbort=""No""", "UserAbort=""Yes"""))
        Assert.Null(OpenDBD("", ""))
    End Sub

    <Fact>
    Public Sub BimLoginClosedByTheTitleBarIsNoLogin()
        ' The "bleibt" values show that a cancelled login leaves the ByRef arguments untouched.
        Dim user As String = "bleibt", password As String = "bleibt", save As Boolean = False
        WebPage.Page.WhenOpen("frmDBDBIMLogin", Sub(form) form.Close())
        Assert.False(DBDCatalog.AskForDBDBIMLoginData(False, user, password, save))
        Assert.Equal({"bleibt", "bleibt"}, {user, password})
    End Sub

    <Fact>
    Public Sub BimLoginIsStoredEncryptedAndTheTakenElementArrives()
        Assert.True(DBDCatalog.SetDBDBIMOnlineUserInfo("bim.planer", "bim2024"))
        ' The ini entry must not hold the plain user name, while the properties read back the
        ' plain values.
        Assert.NotEqual("bim.planer", Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("DBD-BIM", "OnlineUser", ""))
        Assert.Equal({"bim.planer", "bim2024"}, {DBDCatalog.DBDBIMOnlineUser, DBDCatalog.DBDBIMOnlineUserPW})
        Assert.True(DBDCatalog.SetDBDBIMOfflineToUse(True))
        Assert.True(DBDCatalog.DBDBIMOfflineIsToUse)
        Assert.True(DBDCatalog.SetDBDBIMOfflineToUse(False))
        Assert.True(DBDCatalog.DBDBIMOnlineIsToUse)

        ' Port and path match the BIMServiceUrl set in the shared constructor.
        Using server As New DBDServices.BimService("http://127.0.0.1:47102/bim/", "bim.xml")
            Dim bim As New DBDConnect("BIM")
            Dim taken As DBDElement = Nothing
            AddHandler bim.DBDElementeDataAvailable, Sub(element) taken = element
            WebPage.Page.WhenOpen("TfrmGUI",
                Sub(form)
                    Using client As New WebClient
                        ' The choice is sent to the service before the WebView2 is sent to the
                        ' callback address; the form is then closed.
                        client.DownloadString(server.GuiUrl & "?choose=BIM-IW-175")
                    End Using
                    WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(form), "http://localhost/bp_DBDBIMClientLibrary/callback")
                    form.Close()
                End Sub)
            Assert.True(bim.OpenDBDGUIInterface("", "", "", False))
            Assert.Equal({"BIM-IW-175", "DBD-BIM", "Innenwand KS 17,5"}, {taken.BIMKey, taken.CatalogName, taken.OutlTxt})
            Assert.Equal("area=BaseQuantities=m2=1", taken.GetStringOfDBDVars())
            Dim position = taken.Positions.Cast(Of DBDPosition).Single()
            ' Under de-DE this BIM price keeps its comma, while the DBD path in the first test
            ' gives 62.60.
            Assert.Equal({"012", "62,60"}, {position.WCtg, position.BasisPrice})
            Assert.Equal("342", position.Catalogs.Cast(Of DBDCatalog).Single().CtlgCode)
            Assert.Equal({"PLANER", "BIDDER"}, position.StlbBauIdent.Cast(Of DBDStlbBauIdent).Skip(1).Select(Function(i) i.PLANERorBIDDER).ToArray())

            ' The STLB ident with its text completions parses back into the same parts.
            Dim copy As New DBDPosition
            Assert.True(copy.setStlbIdent(position.getStlbIdent(), copy.StlbBauIdent))
            Assert.Equal(position.getStlbIdent(), copy.getStlbIdent())

            ' Long texts through bp_dXML: only positions with an STLB ident go there.
            position.Langtext = "Mauerwerk"
            Dim positions As New Collection From {position, New DBDPosition}
            ' Of the two positions only the first has an STLB ident, so the count is 1. A
            ' collection with only a new position gives 0.
            Assert.Equal(1, bim.GetLangtexteOfPosCollection(positions, IntPtr.Zero))
            Assert.Equal(0, bim.GetLangtexteOfPosCollection(New Collection From {New DBDPosition}, IntPtr.Zero))
            bim.Disconnect()
        End Using
    End Sub
End Class
