Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The exports: the bill of quantities for AVA (frmBKBNet2LV with erstelleLV) and Exportieren nach.
''' </summary>
Public Class ExportTests

    ''' <summary>The messages that the suite's programs get through bp_Post meanwhile.</summary>
    Private Shared Function Nachrichten(action As Action) As List(Of String)
        Dim gehoert As New List(Of String)
        Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
        Dim receiver As bp_Runtime.__bp_Post_PostReceiveEventHandler =
            Sub(ByRef eSenderType, ByRef sSenderSubType, ByRef lSenderID, ByRef eReceiverType, ByRef sReceiverSubType, ByRef lReceiverID, ByRef eMessageType, ByRef lMessageID,
                ByRef bMessageToNetwork, ByRef sDB_Source, ByRef sDB_IDList, ByRef vTag, ByRef eCLIP_StorageArea, ByRef bSendBack)
                gehoert.Add(sSenderSubType & ">" & sReceiverSubType & ":" & CStr(vTag) & ":" & sDB_Source)
            End Sub
        AddHandler post.PostReceive, receiver
        Try
            action()
        Finally
            RemoveHandler post.PostReceive, receiver
        End Try
        Return gehoert
    End Function

    ''' <summary>
    ''' The LV of an estimate: KG titles in the order of the estimate, the positions numbered from 1
    ''' within their title (the OZ is the title's number and the position's, padded to the mask),
    ''' equal positions joined, a KG with a value but no position as one lump sum, the LV's head
    ''' with its mask in the project file; AVA is told of the new LV.
    ''' </summary>
    <Fact>
    Public Sub LvForAvaNumbersItsPositionsWithinTheirTitles()
        Strukturen()
        Dim kg300 As cKoBKBNetDetail = NeuesProjekt(710, "V-71", 7100)
        Position(kg300, "0010", "Mauerwerk", 10, 50D)
        Position(kg300, "0020", "Beton", 4, 120D, "m3")
        Position(kg300, "0030", "Mauerwerk", 5, 50D)
        Dim root As New cKoBKBNetDetail With {.ID = kg300.ParentID}
        CType(root, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = kg300.FullDatabaseName
        root.Laden()
        Zeile(kg300.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 7100, .Kennung = "DINNR", .ParentID = root.ID, .Nr = "400", .Bezeichnung = "Technische Anlagen",
                                                                 .LfdNr = 2, .HierStufe = 1, .GPSchaetz = 8000D, .MWSt = 19})
        Call New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cBaseLVHeader With {.ID = -1}.Laden_NoMsg()

        Dim post As List(Of String) = Nothing
        Dim messages = MitSchaetzung(710, 7100,
            Sub(form, grid)
                post = Nachrichten(
                    Sub() MitDialog(Of frmBKBNet2LV)(
                        Sub(dialog)
                            TestSetup.Find(Of TextBox)(dialog, "txtLVNr").Text = "01"
                            TestSetup.Find(Of TextBox)(dialog, "txtLVBez").Text = "Rohbau"
                            TestSetup.Find(Of CheckBox)(dialog, "chkErstelleKeineDummyPos").Checked = False
                            TestSetup.Find(Of Button)(dialog, "btnLVErstellen").PerformClick()
                        End Sub,
                        Sub() Klick(form, "RibbonButtonLVErstellenExportSchnitt")))
            End Sub)

        ' AVA is told, and started on the project (outside program: its call is shown).
        Assert.Contains("KOSNET>LV:KPL2LV:V-71", post)
        Assert.Contains(messages, Function(m) m.Contains("ava.exe 1 V-71"))

        Dim kopf = Assert.Single(Lies(WinPfad("PROJEKT") & "PROJEKT.BP3DB", "SELECT ID, LVBezeichnung, OZMaske, nHierLb, Startwert, Schrittweite FROM LVHeader WHERE ProjektID = 710 AND LVNr = '01'"))
        Assert.Equal({"Rohbau", "111PPPP", "1", "1", "1"}, {CStr(kopf("LVBEZEICHNUNG")), CStr(kopf("OZMASKE")), CStr(kopf("NHIERLB")), CStr(kopf("STARTWERT")), CStr(kopf("SCHRITTWEITE"))})
        Dim lv = Lies(WinPfad("LV") & "V-71__01.BP3LV", "SELECT PosNr, PosNrForm, sHierStufe, Kurztext, LVMenge, Preis, GP FROM LV ORDER BY LfdNr")
        Assert.Equal({"300|300|1|Bauwerk - Baukonstruktionen", "3000001|300.0001|P|Mauerwerk", "3000002|300.0002|P|Beton",
                      "400|400|1|Technische Anlagen", "4000001|400.0001|P|Technische Anlagen"},
                     lv.Select(Function(z) CStr(z("POSNR")) & "|" & CStr(z("POSNRFORM")) & "|" & CStr(z("SHIERSTUFE")) & "|" & CStr(z("KURZTEXT"))))
        ' The two walls are one position of 15 m2; the KG without positions one lump sum.
        Assert.Equal({0, 15, 4, 0, 1}, lv.Select(Function(z) CDbl(z("LVMENGE"))))
        Assert.Equal({0D, 750D, 480D, 0D, 8000D}, lv.Select(Function(z) CDec(z("GP"))))
    End Sub

    ''' <summary>
    ''' Exportieren nach: the estimate's grid, with the kind of each row and the fields a reimport
    ''' needs, is saved and handed to the export dialog (bp_Export7).
    ''' </summary>
    <Fact>
    Public Sub ExportierenNachHandsTheGridToTheExportDialog()
        Dim kg300 As cKoBKBNetDetail = NeuesProjekt(720, "V-72", 7200)
        Position(kg300, "0010", "Estrich", 30, 25D)
        Dim temp As String = Directory.CreateDirectory(Path.Combine(TestSetup.IniFolder, "Temp72")).FullName
        Dim tmp As String = Environment.GetEnvironmentVariable("tmp")
        Environment.SetEnvironmentVariable("tmp", temp)
        Dim messages As List(Of String)
        Try
            messages = MitSchaetzung(720, 7200, Sub(form, grid) Klick(form, "RibbonButtonExpNachExportSchnitt"))
        Finally
            Environment.SetEnvironmentVariable("tmp", tmp)
        End Try
        ' The question whether the export is meant for a reimport (answered OK: with its fields).
        Assert.Contains(messages, Function(m) m.Contains("Reimport"))
        Dim gespeichert As String = Directory.GetFiles(temp).Select(Function(f) File.ReadAllText(f, System.Text.Encoding.Default)).Last(Function(t) t.Contains("Estrich"))
        Assert.Contains("ZEILENART", gespeichert.ToUpper())
        Assert.Contains("750", gespeichert)
    End Sub

    ''' <summary>
    ''' Exportieren nach after a click on the tab of the project tree exports the estimate shown, as
    ''' the quick print does.
    ''' </summary>
    <Fact>
    Public Sub ExportierenNachFromTheTreeTabExportsTheEstimate()
        Dim kg300 As cKoBKBNetDetail = NeuesProjekt(730, "V-73", 7300)
        Position(kg300, "0010", "Parkett", 20, 40D)
        Dim temp As String = Directory.CreateDirectory(Path.Combine(TestSetup.IniFolder, "Temp73")).FullName
        Dim tmp As String = Environment.GetEnvironmentVariable("tmp")
        Environment.SetEnvironmentVariable("tmp", temp)
        Dim messages As List(Of String)
        Try
            messages = MitSchaetzung(730, 7300,
                Sub(form, grid)
                    form.ActiveControl = TestSetup.Find(Of TabControl)(form, "TabControlTrees")
                    Klick(form, "RibbonButtonExpNachExportSchnitt")
                End Sub)
        Finally
            Environment.SetEnvironmentVariable("tmp", tmp)
        End Try
        Assert.DoesNotContain(messages, Function(m) m.Contains("No Active Control"))
        Assert.Contains(Directory.GetFiles(temp), Function(f) File.ReadAllText(f, System.Text.Encoding.Default).Contains("Parkett"))
    End Sub
End Class
