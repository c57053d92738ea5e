Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Positions and elements from their sources. The sources are outside programs (AVA, the element
''' catalogue); their answers arrive through bp_Post and bp_Clip, here sent as they send them.
''' </summary>
Public Class SourceTests

    ''' <summary>A message of another program of the suite to this one, through bp_Post.</summary>
    Private Shared Sub Senden(senderTyp As bp_Runtime.enumPOST_SenderType, sender As String, empfaenger As String, tag As String)
        Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
        post.PostSend(senderTyp, sender, 0, bp_Runtime.enumPOST_ReceiverType.Modul, empfaenger, 0, bp_Runtime.enumPOST_MessageType.POST_MESSAGE, 0, False, "", "", tag,
                      bp_Runtime.enumCLIP_StorageArea.BP_CLIP_STORAGE_ALL, False, False)
    End Sub

    Private Shared Iterator Function Alle(control As Control) As IEnumerable(Of Control)
        For Each kind As Control In control.Controls
            Yield kind
            For Each enkel As Control In Alle(kind)
                Yield enkel
            Next
        Next
    End Function

    ''' <summary>Runs the action while the runtime's question box of that title is answered with the button of that text.</summary>
    Private Shared Sub MitFrage(titel As String, knopf As String, action As Action)
        Using timer As New Timer With {.Interval = 60}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If open.Visible AndAlso open.Text = titel Then
                            timer.Stop()
                            Alle(open).OfType(Of Button).First(Function(b) b.Text = knopf).PerformClick()
                            Exit For
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>
    ''' Positions from an LV: AVA is started to choose them; its choice arrives as the LV file and
    ''' its IDs in the clip and a bp_Post message. The positions go below the current cost group with
    ''' their quantities (as chosen) and prices.
    ''' </summary>
    <Fact>
    Public Sub LvPositionsArriveFromAva()
        Strukturen()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(311, "Q-311", 3110)
        Dim lv As String = WinPfad("LV") & "Q-311__01.BP3LV"
        NeueDatenbank(lv)
        Call New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseLV With {.ID = -1, .FullDatabaseName = lv}.Laden_NoMsg()
        Dim ids As New List(Of String)
        For Each lvPosition In {("01.0030", "Mauerwerk", 12.5, 80D), ("01.0010", "Innenputz", 30.0, 20D), ("01.0020", "Estrich", 45.0, 25D)}
            Dim zeile As New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseLV With {.FullDatabaseName = lv, .PosNr = lvPosition.Item1.Replace(".", ""), .PosNrForm = lvPosition.Item1, .LfdNr = ids.Count + 1, .sHierStufe = "P",
                                           .PosKZ = "", .GAEBPosKZ = "", .Kurztext = lvPosition.Item2, .Dimension = "m2", .LVMenge = lvPosition.Item3, .EPInklZu = lvPosition.Item4}
            zeile.Speichern()
            ids.Add(CStr(zeile.ID))
        Next

        Dim reihe As New List(Of Integer)
        Dim messages = MitSchaetzung(311, 3110,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Klick(form, "popmnuPositionEinfuegenAVA")
                Dim clip As bp_Runtime.bp_Clip = New bp_Runtime.bp_Clip With {.sFile = lv, .sIDList = String.Join(Chr(158), ids)}
                clip.SetData(bp_Runtime.enumCLIP_StorageArea.bp_Clip_AllProjects)
                MitFrage("Mengenübernahme", "Menge", Sub() Senden(bp_Runtime.enumPOST_SenderType.Dokument, "LV", "KOSNET", "TAKE_POSITIONEN_OLE"))
                ' Into the empty cost group in the LV's order, though their numbers are not ascending.
                reihe.AddRange({"01.0030", "01.0010", "01.0020"}.Select(Function(n) MainWindowUser.RowOf(grid, n)))
            End Sub)
        Assert.Equal(reihe.OrderBy(Function(r) r), reihe)

        ' AVA is an outside program: its call is shown.
        Assert.Contains(messages, Function(m) m.EndsWith("ava.exe"))
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT Bezeichnung, Menge, EP FROM BKBNetDetail WHERE ParentID = " & kg.ID & " ORDER BY LfdNr")
        Assert.Equal({"Mauerwerk", "Innenputz", "Estrich"}, zeilen.Select(Function(z) CStr(z("BEZEICHNUNG"))))
        Assert.Equal({12.5, 30.0, 45.0}, zeilen.Select(Function(z) CDbl(z("MENGE"))))
        Assert.Equal({80D, 20D, 25D}, zeilen.Select(Function(z) CDec(z("EP"))))
    End Sub

    ''' <summary>An element as the element catalogue sends it (its XML, one rough element of KG 340).</summary>
    Private Shared Function Element(nummer As String, kurztext As String) As String
        Return "<Elemente><Element><Data><Nummer>" & nummer & "</Nummer><Kurztext>" & kurztext & "</Kurztext><Faktor>1</Faktor><Preis>85.5</Preis><GesamtPreis>85.5</GesamtPreis>" &
            "<Preisspalte>0</Preisspalte><PosStatus></PosStatus><Typ>GROBELEMENT</Typ><KG276>340</KG276><KG276_2018>340</KG276_2018><Einheit>m2</Einheit><Hinweistext></Hinweistext>" &
            "<KomplexBeschreibung></KomplexBeschreibung><Langtext></Langtext><PreisHinweis></PreisHinweis><StammID></StammID><StammLB></StammLB><StammTextquelle></StammTextquelle>" &
            "<StammSelektionsNr></StammSelektionsNr><StammKey></StammKey><ZeitWert>0</ZeitWert><GUID>c-" & nummer & "</GUID><InnerGUID>i-" & nummer & "</InnerGUID></Data></Element></Elemente>"
    End Function

    ''' <summary>
    ''' Elements from the element catalogue: its starter is asked through bp_Post (it answers that it
    ''' runs), then the chosen element arrives as the catalogue's XML through bp_Post and becomes an
    ''' element of the current cost group.
    ''' </summary>
    <Fact>
    Public Sub ElementsOfTheCatalogueArriveThroughThePost()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(312, "Q-312", 3120)
        Dim starter As New List(Of String)
        Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
        Dim receiver As bp_Runtime.__bp_Post_PostReceiveEventHandler =
            Sub(ByRef eSenderType, ByRef sSenderSubType, ByRef lSenderID, ByRef eReceiverType, ByRef sReceiverSubType, ByRef lReceiverID, ByRef eMessageType, ByRef lMessageID,
                ByRef bMessageToNetwork, ByRef sDB_Source, ByRef sDB_IDList, ByRef vTag, ByRef eCLIP_StorageArea, ByRef bSendBack)
                If sReceiverSubType = "BPELESTARTER" Then
                    starter.Add(CStr(vTag))
                    bSendBack = True
                End If
            End Sub
        AddHandler post.PostReceive, receiver
        Dim messages As List(Of String)
        Try
            messages = MitSchaetzung(312, 3120,
                Sub(form, grid)
                    grid.Row = GridZeile(grid, kg)
                    Klick(form, "mnuElementeEinfuegenElementkatalog")
                    Senden(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", "kostenplanung", Element("E-340.1", "Innenwand"))
                End Sub)
        Finally
            RemoveHandler post.PostReceive, receiver
        End Try

        Assert.Single(starter)
        Assert.Contains(messages, Function(m) m.EndsWith(": 1 Stück"))
        Dim zeile = Assert.Single(Lies(kg.FullDatabaseName, "SELECT Nr, Bezeichnung, EP FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID))
        Assert.Equal("Innenwand", CStr(zeile("BEZEICHNUNG")))
        Assert.Equal("E-340.1", CStr(zeile("NR")))
    End Sub

    ''' <summary>Lets the main window take messages until the condition holds (half a minute at most).</summary>
    Private Shared Sub Bis(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' The catalogue's data as the installation gives it, with an empty element catalogue; the cost
    ''' groups of DPOOL stay the main window's.
    ''' </summary>
    Private Shared Sub KatalogDaten()
        Dim dpool As String = WinPfad("SYSTEM") & "DPOOL.BP3DB"
        Dim kostengruppen As Byte() = File.ReadAllBytes(dpool)
        Directory.CreateDirectory(WinPfad("ELEMENTE"))
        EleKatDaten.EleKatDaten.Make()
        File.WriteAllBytes(dpool, kostengruppen)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Struktur.bp3db", New bpEleKatDB.cBaseElementKatalog_Elemente().FullDatabaseName, True)
    End Sub

    ''' <summary>
    ''' Elements from the installation's element catalogue: "Elementkatalog ..." starts the real
    ''' bpEleStarter where the program looks for it (below PROGRAMM); two elements taken there (asked
    ''' for by their GUIDs, as a drop of them asks) arrive through the post below the current cost
    ''' group, each with its price: the sum of its positions as the catalogue holds them (1012.110's
    ''' eventual position adds nothing). A second request reaches the running catalogue instead of
    ''' starting another.
    ''' </summary>
    <Fact>
    Public Sub ElementsTakenInTheRunningCatalogueArrive()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(315, "Q-315", 3150)
        Dim programm As String = Installiert("bpEleStarter.exe")
        KatalogDaten()
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Cache_Struktur.bp3db", New bpEleKatDB.cBaseElkat_Cache().FullDatabaseName, True)
        Dim katalog As New bpEleKatBase.bpEleKat.ClassElementKatalog(True)
        katalog.ImportFromMDIFile(katalog.CreateElementCacheByNumber(), EleKatDaten.EleKatDaten.MdiFile(), katalog.StartElement.Item, 2, "HOC")
        katalog.CreateElementCache(katalog.StartElement)
        katalog.CreateContainerCache()
        katalog.SaveElementeToDB()
        Dim guids As String = String.Join(";", {"1012.110", "1012.120"}.Select(Function(nummer) katalog.GetElementByNumber(nummer).GUID))
        Dim elemente As String = "SELECT Nr, Bezeichnung, EP FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID & " ORDER BY Nr"
        Dim kataloge As Integer = 0
        Dim messages As List(Of String)
        Try
            messages = MitSchaetzung(315, 3150,
                Sub(form, grid)
                    grid.Row = GridZeile(grid, kg)
                    Klick(form, "mnuElementeEinfuegenElementkatalog")
                    ' The catalogue takes messages once the installation's post folder names it; then it loads.
                    Bis(Function() Directory.GetFiles(Path.Combine(TestSetup.IniFolder, "bp_Post")).Length > 1)
                    Dim geladen As Date = Now.AddSeconds(8)
                    Bis(Function() Now > geladen)
                    Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
                    post.PostSend(0, "kostenplanung", 0, 0, "BPELESTARTER", 0, 0, 0, False, Nothing, Nothing, "getelements=" & guids, 0, False, False)
                    Bis(Function() Lies(kg.FullDatabaseName, elemente).Count = 2)

                    Klick(form, "mnuElementeEinfuegenElementkatalog")
                    Dim ende As Date = Now.AddSeconds(5)
                    Bis(Function()
                            kataloge = Math.Max(kataloge, Laufend(programm).Count)
                            Return Now > ende
                        End Function)
                End Sub)
        Finally
            Deinstalliert(programm)
        End Try

        Assert.Contains(messages, Function(m) m.EndsWith(": 2 Stück"))
        Assert.Equal({"KS-Mauerwerk 17,5 cm", "Porenbeton 24 cm"}, Lies(kg.FullDatabaseName, elemente).Select(Function(z) CStr(z("BEZEICHNUNG"))))
        Assert.Equal({58D, 70D}, Lies(kg.FullDatabaseName, elemente).Select(Function(z) CDec(z("EP"))))
        Assert.Equal(1, kataloge)
    End Sub

    ''' <summary>
    ''' Elements of a catalogue made by its Sirados MDI import whose prices stand on the elements
    ''' themselves (the file gives them no positions): the import gives each its placeholder
    ''' position, and the elements, as the catalogue hands them over, arrive with their prices.
    ''' </summary>
    <Fact>
    Public Sub ElementsPricedInTheMdiFileArriveWithTheirPrices()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(316, "Q-316", 3160)
        KatalogDaten()
        Dim mdi As String = Path.Combine(TestSetup.IniFolder, "Waende.MDI")
        File.WriteAllLines(mdi, {"#BEGIN[OBJECT]0", "[EINTRAG]1012.1;UEBERSCHRIFT[END]",
                                 "#BEGIN[OBJECT]1", "[EINTRAG]E140;ELEMENT[END]", "[ELEMENTTYP]1;GROBELEMENT[END]", "[KURZTEXT]1;Wand 140[END]", "[MITTELPREIS]1;140[END]",
                                 "#BEGIN[OBJECT]1", "[EINTRAG]E190;ELEMENT[END]", "[ELEMENTTYP]1;GROBELEMENT[END]", "[KURZTEXT]1;Wand 190[END]", "[MITTELPREIS]1;190[END]", "[EMDIE]"})
        Using import As New bpEleKatBase.bpEleKat.FormSiradosMDIImport
            import.Show()
            TestSetup.Find(Of TextBox)(import, "TextBoxPath").Text = mdi & vbCrLf
            TestSetup.Find(Of ComboBox)(import, "ComboBoxName").Text = "Sirados Wände"
            TestSetup.Find(Of RadioButton)(import, "RadioButtonUeberschreiben2").Checked = True
            TestSetup.Find(Of RadioButton)(import, "RadioButtonPreis2").Checked = True
            TestSetup.Find(Of Button)(import, "ButtonOk").PerformClick()
        End Using
        Dim katalog As New bpEleKatBase.bpEleKat.ClassElementKatalog
        katalog.LoadElementeFromDB()
        Dim xml As String = katalog.SerializeElementsToXML({"E140", "E190"}.Select(Function(nummer) katalog.GetElementByNumber(nummer)).ToList())

        MitSchaetzung(316, 3160,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Senden(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", "kostenplanung", xml)
            End Sub)
        Assert.Equal({140D, 190D}, Lies(kg.FullDatabaseName, "SELECT EP FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID & " ORDER BY Nr").Select(Function(z) CDec(z("EP"))))
    End Sub

    ''' <summary>
    ''' Ersetzen of an element: the catalogue is started for it, and the element chosen there takes
    ''' its place.
    ''' </summary>
    <Fact>
    Public Sub ReplacedElementGivesWayToTheChosenOne()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(313, "Q-313", 3130)
        MitSchaetzung(313, 3130,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Senden(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", "kostenplanung", Element("E-340.1", "Innenwand"))
                ' The new element is the current row; the user opens the context menu on it.
                GetType(frmStart).GetMethod("popmnuElementeEinfuegen_DropDownOpening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {Feld(form, "popmnuElementeEinfuegen"), EventArgs.Empty})
                Klick(form, "mnuElementErsetzenToolStripMenuItem")
                Senden(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", "kostenplanung", Element("E-340.2", "Trockenbauwand"))
            End Sub)
        Dim zeile = Assert.Single(Lies(kg.FullDatabaseName, "SELECT Nr, Bezeichnung FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID))
        Assert.Equal("Trockenbauwand", CStr(zeile("BEZEICHNUNG")))
    End Sub

    ''' <summary>Bearbeiten on an element opens its details (frmElemente) on it.</summary>
    <Fact>
    Public Sub ElementDetailsShowTheElement()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(314, "Q-314", 3140)
        Dim titel As String = ""
        Dim dimension As String = ""
        MitSchaetzung(314, 3140,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Senden(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", "kostenplanung", Element("E-340.1", "Innenwand"))
                Klick(form, "popmnuBearbeiteAktuellePosition")
                Dim details As frmElemente = Application.OpenForms.OfType(Of frmElemente).Single()
                titel = details.Text
                dimension = TestSetup.Find(Of Label)(details, "lblELERootDimension").Text
                details.Close()
            End Sub)
        Assert.EndsWith(": E-340.1 Innenwand", titel)
        Assert.Equal("m2", dimension)
    End Sub

    ''' <summary>Runs the action in the program's German number format (the DBD catalogue's amounts are read so).</summary>
    Private Shared Sub AufDeutsch(action As Action)
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            action()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The asked variable of a DBD element gets the value that the user types over the one shown; gives
    ''' the value shown.
    ''' </summary>
    Private Shared Function MitVariable(wert As String, action As Action) As String
        Dim gezeigt As String = Nothing
        MitDialog(Of bpDBDElemente.frmAskForVar)(
            Sub(frage)
                Dim eingabe As TextBox = TestSetup.Find(Of TextBox)(frage, "txtVariblenWert")
                Do While eingabe.Tag Is Nothing
                    Application.DoEvents()
                Loop
                gezeigt = eingabe.Text
                eingabe.Text = wert
                TestSetup.Find(Of Button)(frage, "btnOk").PerformClick()
            End Sub, action)
        Return gezeigt
    End Function

    ''' <summary>
    ''' DBD cost elements: the DBD catalogue browser (an outside program; its stand-in answers from its
    ''' data beside the program) opens for the current cost group, the user gives the element's
    ''' variable, and the chosen element goes below the cost group with its positions, their
    ''' quantities from the variable and their prices.
    ''' </summary>
    <Fact>
    Public Sub DbdCostElementArrivesWithItsPositions()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2401, "H4-01", 24010)
        AufDeutsch(Sub() MitSchaetzung(2401, 24010,
                                       Sub(form, grid)
                                           grid.Row = GridZeile(grid, kg)
                                           MitVariable("12,5", Sub() Klick(form, "mnuElementeEinfuegenDBDKostenelemente"))
                                       End Sub))
        Dim element = Assert.Single(Lies(kg.FullDatabaseName, "SELECT ID, Bezeichnung, ELENRTyp, TextQuelle, EP FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID))
        Assert.Equal({"Innenwand Kalksandstein 17,5 cm, verputzt", "FEINELEMENT", "DBD-KOSELE"}, {CStr(element("BEZEICHNUNG")), CStr(element("ELENRTYP")), CStr(element("TEXTQUELLE"))})
        Dim positionen = Lies(kg.FullDatabaseName, "SELECT Nr, Bezeichnung, ELEFaktor, ELEPreis FROM BKBNetDetail WHERE ParentID = " & CInt(element("ID")) & " ORDER BY LfdNr")
        Assert.Equal({"DBD0001", "DBD0002"}, positionen.Select(Function(p) CStr(p("NR"))))
        Assert.Equal({"Mauerwerk KS 17,5 cm", "Innenputz Kalkgips"}, positionen.Select(Function(p) CStr(p("BEZEICHNUNG"))))
        Assert.Equal({13.125, 25.0}, positionen.Select(Function(p) CDbl(p("ELEFAKTOR"))))
        Assert.Equal({62.6D, 18.4D}, positionen.Select(Function(p) CDec(p("ELEPREIS"))))
        ' Only the first position carries a DIN 276:2018 cost group in the catalogue.
        Assert.Equal({"342", ""}, Lies(kg.FullDatabaseName, "SELECT DIN18Nr FROM BKBNetDetail WHERE ParentID = " & CInt(element("ID")) & " ORDER BY LfdNr").Select(Function(p) If(TypeOf p("DIN18NR") Is String, CStr(p("DIN18NR")), "")))
        ' The element's unit price is that of its positions (13.125 * 62.60 + 25 * 18.40).
        Assert.Equal(1281.63D, CDec(element("EP")))
    End Sub

    ''' <summary>
    ''' DBD-BIM elements: the program opens a session at the DBD-BIM service (its stand-in on this
    ''' machine, at the address that the program's configuration names), asking the user for the DBD-BIM login,
    ''' which it keeps; then its page. The page's takeover of an element (done here as the page does it)
    ''' brings the element, its quantity asked from the user and its work item below the current cost
    ''' group.
    ''' </summary>
    <Fact>
    Public Sub DbdBimElementArrivesAfterTheLoginWithTheAskedQuantity()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2402, "H4-02", 24020)
        Dim settings = CType(Type.GetType("bp_DBDBimClientLibraryV2.My.MySettings, bpDBDBimClientLibraryV2").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        ' The program's configuration names the service's address (the test process's own is the test's).
        Dim programm = Configuration.ConfigurationManager.OpenExeConfiguration(GetType(frmStart).Assembly.Location)
        Dim adresse As String = CType(programm.GetSection("applicationSettings/bp_DBDBimClientLibraryV2.My.MySettings"), Configuration.ClientSettingsSection).Settings.Get("BIMServiceUrl").Value.ValueXml.InnerText
        settings("BIMServiceUrl") = adresse
        ' No DBD-BIM login is stored yet.
        Calletra_Schreiben("DBD-BIM", "OnlineUser", "")
        Calletra_Schreiben("DBD-BIM", "UseOffline", "0")
        ' The page's browser window has no engine here; its paint calls fail and are passed over.
        ' Meanwhile no other failure handler is asked: the application framework's (there once
        ' anything reads My.Application) would end the program.
        Dim handler As Reflection.FieldInfo = GetType(Application).GetField("ThreadException", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim vorher As Object = handler.GetValue(Nothing)
        handler.SetValue(Nothing, New Threading.ThreadExceptionEventHandler(Sub(s, e) Return))
        Try
            Using server As New DBDServices.BimService(adresse.Substring(0, adresse.LastIndexOf("/"c) + 1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bim.xml"))
                Using WebPage.Page.WhenOpen("TfrmGUI",
                    Sub(seite)
                        Using client As New Net.WebClient
                            client.DownloadString(server.GuiUrl & "?choose=BIM-IW-175")
                        End Using
                        WebPage.Page.Navigate(WebPage.Page.Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(seite), "http://localhost/bp_DBDBIMClientLibrary/callback")
                        seite.Close()
                    End Sub)
                    AufDeutsch(Sub() MitSchaetzung(2402, 24020,
                        Sub(form, grid)
                            grid.Row = GridZeile(grid, kg)
                            MitDialog(Of bpDBDElemente.frmDBDBIMLogin)(
                                Sub(login)
                                    TestSetup.Find(Of TextBox)(login, "txtBenutzername").Text = "bim.planer"
                                    TestSetup.Find(Of TextBox)(login, "txtPasswort").Text = "bim2024"
                                    TestSetup.Find(Of Button)(login, "btnOK").PerformClick()
                                End Sub,
                                Sub() MitVariable("4", Sub() Klick(form, "RibbonButtonElementeDBDBIMEinfSchaetzungStruktur")))
                        End Sub))
                End Using
                Assert.Contains("BeginSession", server.Calls)
            End Using
        Finally
            handler.SetValue(Nothing, vorher)
        End Try
        Assert.Equal({"bim.planer", "bim2024"}, {bpDBDElemente.DBDCatalog.DBDBIMOnlineUser, bpDBDElemente.DBDCatalog.DBDBIMOnlineUserPW})
        Dim element = Assert.Single(Lies(kg.FullDatabaseName, "SELECT ID, Bezeichnung, TextQuelle, Dimension, Menge FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID))
        Assert.Equal({"Innenwand KS 17,5", "DBD-BIMELE", "m2"}, {CStr(element("BEZEICHNUNG")), CStr(element("TEXTQUELLE")), CStr(element("DIMENSION"))})
        Assert.Equal(4.0, CDbl(element("MENGE")))
        Dim position = Assert.Single(Lies(kg.FullDatabaseName, "SELECT Bezeichnung, ELEPreis FROM BKBNetDetail WHERE ParentID = " & CInt(element("ID"))))
        Assert.Equal(62.6D, CDec(position("ELEPREIS")))
    End Sub

    ''' <summary>
    ''' A DBD cost element is worked on again from its details: the catalogue opens on its ident with its
    ''' variable as it was given, and the element given back takes the old one's place.
    ''' </summary>
    <Fact>
    Public Sub DbdCostElementIsWorkedOnAgainFromItsDetails()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2403, "H4-03", 24030)
        Dim gezeigt As String = Nothing
        AufDeutsch(Sub() MitSchaetzung(2403, 24030,
                                       Sub(form, grid)
                                           grid.Row = GridZeile(grid, kg)
                                           MitVariable("12,5", Sub() Klick(form, "mnuElementeEinfuegenDBDKostenelemente"))
                                           ' The new element is the current row; the user opens its details.
                                           Klick(form, "popmnuBearbeiteAktuellePosition")
                                           Dim details As frmElemente = Application.OpenForms.OfType(Of frmElemente).Single()
                                           gezeigt = MitVariable("20", Sub() TestSetup.Find(Of Button)(details, "btnDBDKostenelemente").PerformClick())
                                           details.Close()
                                       End Sub))
        Assert.Equal("12,5", gezeigt)
        Dim element = Assert.Single(Lies(kg.FullDatabaseName, "SELECT ID, TextQuelle FROM BKBNetDetail WHERE Kennung = 'ELENR' AND ParentID = " & kg.ID))
        Assert.Equal("DBD-KOSELE", CStr(element("TEXTQUELLE")))
        Dim positionen = Lies(kg.FullDatabaseName, "SELECT ELEFaktor FROM BKBNetDetail WHERE ParentID = " & CInt(element("ID")) & " ORDER BY LfdNr")
        Assert.Equal({21.0, 40.0}, positionen.Select(Function(p) CDbl(p("ELEFAKTOR"))))
    End Sub

    ''' <summary>A master-text file of the LB folder (LB_source.BP3LB): its texts, positions with a price of column 1.</summary>
    Private Shared Function Stammtexte(name As String, ParamArray texte As (Key As String, PosKZ As String, Kurztext As String, Preis As Decimal)()) As String
        Dim datei As String = WinPfad("LB") & name
        NeueDatenbank(datei)
        For Each eintrag In texte
            Dim zeile As New cBaseTEXTE With {.FullDatabaseName = datei, .Key = eintrag.Key, .SelNr = Array.IndexOf(texte, eintrag) + 1, .PosKZ = eintrag.PosKZ, .Kurztext = eintrag.Kurztext, .Dimension = "m2"}
            zeile.Speichern()
            If eintrag.PosKZ = "N" Then Call New bpEleKatDB.cBasePreise With {.FullDatabaseName = datei, .POSID = zeile.ID, .SpaltenNummer = 1, .Preis = eintrag.Preis}.Speichern()
        Next
        Return datei
    End Function

    ''' <summary>
    ''' Positions from the master texts: the browser opens on a master-text file; the heading and
    ''' position chosen there and taken over go below the current cost group, the position with its
    ''' price.
    ''' </summary>
    <Fact>
    Public Sub MasterTextsAreTakenOverFromTheBrowser()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2300, "H3-01", 23000)
        Dim datei As String = Stammtexte("012_H301.BP3LB", ("", "", "Mauerarbeiten", 0D), ("012.0010", "N", "Mauerwerk der Innenwand", 85.5D), ("012.0020", "N", "Mauerwerk der Außenwand", 120D))
        MitSchaetzung(2300, 23000,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Klick(form, "mnuStammtextePosition")
                Dim browser As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "Stammtexte" AndAlso f.Visible)
                MitDatei(datei, Sub() TestSetup.Find(Of Button)(browser, "btnOeffnen").PerformClick())
                Dim liste = TestSetup.Find(Of ListView)(browser, "lvTexte")
                liste.Items(0).Selected = True
                liste.Items(1).Selected = True
                TestSetup.Find(Of Button)(browser, "btnUebernehmen").PerformClick()
                TestSetup.Find(Of Button)(browser, "btnSchliessen").PerformClick()
                Assert.False(browser.Visible)
            End Sub)
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT Nr, Bezeichnung, EP, FRENRTyp FROM BKBNetDetail WHERE ParentID = " & kg.ID & " ORDER BY LfdNr")
        Assert.Equal({"Mauerarbeiten", "Mauerwerk der Innenwand"}, zeilen.Select(Function(z) CStr(z("BEZEICHNUNG"))))
        Assert.Equal({"UEBERSCHRIFT", "POSITION"}, zeilen.Select(Function(z) CStr(z("FRENRTYP"))))
        Assert.Equal("012.0010", CStr(zeilen(1)("NR")))
        Assert.Equal(85.5D, CDec(zeilen(1)("EP")))
    End Sub

    ''' <summary>
    ''' Master texts dragged from the browser onto a cost group of the estimate (the browser names
    ''' them in the clip's drag area): they go first below it.
    ''' </summary>
    <Fact>
    Public Sub MasterTextsDroppedOnACostGroupGoFirstBelowIt()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2301, "H3-02", 23010)
        Position(kg, "0010", "Fassade", 40, 90D)
        Dim datei As String = Stammtexte("012_H302.BP3LB", ("012.0010", "N", "Mauerwerk der Innenwand", 85.5D), ("012.0020", "N", "Mauerwerk der Außenwand", 120D))
        Dim id As Integer = CInt(Lies(datei, "SELECT ID FROM TEXTE WHERE Kurztext = 'Mauerwerk der Außenwand'")(0)("ID"))
        MitSchaetzung(2301, 23010,
            Sub(form, grid)
                Dim clip As bp_Runtime.bp_Clip = New bp_Runtime.bp_Clip With {.sModul = "LBS", .sFile = datei, .sIDList = CStr(id)}
                clip.SetData(bp_Runtime.enumCLIP_StorageArea.CLIP_SYS)
                MainWindowUser.DropText(grid, GridZeile(grid, kg), CStr(id), DragDropEffects.Copy)
            End Sub)
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT Bezeichnung FROM BKBNetDetail WHERE ParentID = " & kg.ID & " ORDER BY LfdNr")
        Assert.Equal({"Mauerwerk der Außenwand", "Fassade"}, zeilen.Select(Function(z) CStr(z("BEZEICHNUNG"))))
    End Sub

    ''' <summary>
    ''' Positions from STLB, STLK, STL-By: the position picked in the catalogue picker goes below
    ''' the current cost group with its texts, unit and price; its LB is the catalogue's.
    ''' </summary>
    <Fact>
    Public Sub StlbPositionIsPickedInTheCatalogue()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2302, "H3-03", 23020)
        Dim user As New MainWindowUser
        user.OnForm(Of Form)(
            Sub(picker)
                MainWindowUser.Named(Of TextBox)(picker, "txtKatalog").Text = WinPfad("LB") & "012_STL.BP3LB"
                MainWindowUser.Named(Of TextBox)(picker, "txtStlbNr").Text = "01201020304"
                MainWindowUser.Named(Of TextBox)(picker, "txtKurztext").Text = "Mauerwerk der Innenwand"
                MainWindowUser.Named(Of TextBox)(picker, "txtLangtext").Text = "Mauerwerk der Innenwand aus Kalksandstein, d = 17,5 cm"
                MainWindowUser.Named(Of TextBox)(picker, "txtEinheit").Text = "m2"
                MainWindowUser.Named(Of TextBox)(picker, "txtPreis").Text = "95"
                MainWindowUser.ClickCaption(picker, "Übernehmen")
            End Sub)
        user.Run(
            Sub(form)
                MainWindowUser.OpenEstimate(form, 2302, "DIN06", 23020)
                MainWindowUser.Grid(form).Row = GridZeile(MainWindowUser.Grid(form), kg)
                MainWindowUser.Click(form, "popmnuSTLBSTLKSTLByPosition")
            End Sub)
        Dim zeile = Assert.Single(Lies(kg.FullDatabaseName, "SELECT Bezeichnung, Dimension, EP, LBNr, TextQuelleHistory FROM BKBNetDetail WHERE ParentID = " & kg.ID))
        Assert.Equal("Mauerwerk der Innenwand", CStr(zeile("BEZEICHNUNG")))
        Assert.Equal("m2", CStr(zeile("DIMENSION")))
        Assert.Equal(95D, CDec(zeile("EP")))
        Assert.Equal("012", CStr(zeile("LBNR")))
        Assert.Contains("01201020304", CStr(zeile("TEXTQUELLEHISTORY")))
    End Sub

    ''' <summary>
    ''' Positions from STLB-Bau: no catalogue is installed, so the user opens STLB-Bau online; the
    ''' position chosen there arrives through the post and goes below the current cost group with
    ''' its texts, unit, price and STLB-Bau ident.
    ''' </summary>
    <Fact>
    Public Sub StlbBauPositionArrivesFromTheOnlineCatalogue()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2303, "H3-04", 23030)
        Dim abfrage As String = "SELECT Bezeichnung, Dimension, EP, LBNr, DIN06Nr, TextQuelle, TextQuelleHistory FROM BKBNetDetail WHERE ParentID = " & kg.ID
        Dim user As New MainWindowUser
        user.Answer("Yes", "STLB-BAU ONLINE")
        user.OnForm(Of Form)(
            Sub(chooser)
                MainWindowUser.Named(Of TextBox)(chooser, "txtMonat").Text = "10"
                MainWindowUser.Named(Of TextBox)(chooser, "txtJahr").Text = "2024"
                MainWindowUser.Named(Of TextBox)(chooser, "txtIdent").Text = "012-345-678"
                MainWindowUser.Named(Of TextBox)(chooser, "txtKurztext").Text = "Mauerwerk der Innenwand"
                MainWindowUser.Named(Of TextBox)(chooser, "txtLangtext").Text = "Mauerwerk der Innenwand, Kalksandstein, d = 17,5 cm"
                MainWindowUser.Named(Of TextBox)(chooser, "txtEinheit").Text = "m2"
                MainWindowUser.Named(Of TextBox)(chooser, "txtPreis").Text = "110"
                MainWindowUser.Named(Of TextBox)(chooser, "txtLB").Text = "012"
                MainWindowUser.Named(Of TextBox)(chooser, "txtDIN276").Text = "331"
                MainWindowUser.ClickCaption(chooser, "Übernehmen")
            End Sub)
        user.Run(
            Sub(form)
                MainWindowUser.OpenEstimate(form, 2303, "DIN06", 23030)
                MainWindowUser.Grid(form).Row = GridZeile(MainWindowUser.Grid(form), kg)
                MainWindowUser.Click(form, "popmnuSTLBBauPosition")
                ' The catalogue is chosen from a thread of the program's own.
                Dim bis As Date = Now.AddSeconds(30)
                While Lies(kg.FullDatabaseName, abfrage).Count = 0 AndAlso Now < bis
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            End Sub)
        Dim zeile = Assert.Single(Lies(kg.FullDatabaseName, abfrage))
        Assert.Equal("Mauerwerk der Innenwand", CStr(zeile("BEZEICHNUNG")))
        Assert.Equal("m2", CStr(zeile("DIMENSION")))
        Assert.Equal(110D, CDec(zeile("EP")))
        Assert.Equal("012", CStr(zeile("LBNR")))
        Assert.Equal("331", CStr(zeile("DIN06NR")))
        Assert.Equal("STLB-BAU", CStr(zeile("TEXTQUELLE")))
        Assert.Contains("012-345-678", CStr(zeile("TEXTQUELLEHISTORY")))
    End Sub

    ''' <summary>
    ''' Positions from SIRADOS: SIRADOS LIVE can't be started here (its desktop program is outside,
    ''' and the online version would open in the default browser, which this machine does not name:
    ''' the code's message shows it). The building data dragged from SIRADOS (its MDI text) onto a
    ''' cost group go first below it in the order they came, each with its unit and from-price.
    ''' </summary>
    <Fact>
    Public Sub SiradosPositionsDroppedOnACostGroupGoBelowIt()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2304, "H3-05", 23040)
        Position(kg, "0010", "Fassade", 40, 90D)
        Dim baudaten As String = String.Join(vbCrLf, "[FORMAT]a;ASCII;Format[END]", "#BEGIN[OBJECT]0", "[EINTRAG]01;UEBERSCHRIFT[END]", "[KURZTEXT]a;Rohbau[END]",
            "#BEGIN[OBJECT]1", "[EINTRAG]012.0010;POSITION[END]", "[KURZTEXT]a;Mauerwerk der Innenwand[END]", "[LANGTEXT]a;Mauerwerk der Innenwand aus Kalksandstein,",
            "d = 17,5 cm[END]", "[EINHEIT]a;m2[END]", "[VONPREIS]a;70[END]", "[MITTELPREIS]a;80[END]", "[BISPREIS]a;95[END]", "#END[OBJECT]1",
            "#BEGIN[OBJECT]1", "[EINTRAG]012.0020;POSITION[END]", "[KURZTEXT]a;Mauerwerk der Außenwand[END]", "[EINHEIT]a;m2[END]", "[VONPREIS]a;110[END]", "#END[OBJECT]1",
            "#END[OBJECT]0", "[EMDIE]")
        Dim leer = Zeile(kg.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 23040, .Kennung = "DINNR", .ParentID = kg.ParentID, .Nr = "400",
                                                                        .Bezeichnung = "Technische Anlagen", .LfdNr = 2, .HierStufe = 1, .MWSt = 19, .GPSchaetzErrechnet = True})
        Dim nummern = {"025.0010", "024.0010", "026.0010"}
        Dim reihe As New List(Of Integer)
        Dim messages = MitSchaetzung(2304, 23040,
            Sub(form, grid)
                Klick(form, "RibbonButtonPosEinfSirados")
                MainWindowUser.DropText(grid, GridZeile(grid, kg), baudaten, DragDropEffects.Copy)
                ' On an empty cost group, numbers that are not ascending keep the order they came in.
                MainWindowUser.DropText(grid, GridZeile(grid, leer), String.Join(vbCrLf, "[FORMAT]a;ASCII;Format[END]",
                    String.Join(vbCrLf, nummern.Select(Function(n) "#BEGIN[OBJECT]1" & vbCrLf & "[EINTRAG]" & n & ";POSITION[END]" & vbCrLf & "[KURZTEXT]a;Wand " & n & "[END]" & vbCrLf & "[EINHEIT]a;m2[END]" & vbCrLf & "#END[OBJECT]1")),
                    "[EMDIE]"), DragDropEffects.Copy)
                reihe.AddRange(nummern.Select(Function(n) MainWindowUser.RowOf(grid, n)))
            End Sub)
        Assert.Contains(messages, Function(m) m.StartsWith("SIRADOS LIVE konnte nicht gestartet werden"))
        Assert.Equal(reihe.OrderBy(Function(r) r), reihe)
        Assert.Equal(nummern, Lies(kg.FullDatabaseName, "SELECT Nr FROM BKBNetDetail WHERE ParentID = " & leer.ID & " ORDER BY LfdNr").Select(Function(z) CStr(z("NR"))))
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT Nr, Bezeichnung, Dimension, EP FROM BKBNetDetail WHERE ParentID = " & kg.ID & " ORDER BY LfdNr")
        Assert.Equal({"012.0010", "012.0020", "0010"}, zeilen.Select(Function(z) CStr(z("NR"))))
        Assert.Equal("Mauerwerk der Innenwand", CStr(zeilen(0)("BEZEICHNUNG")))
        Assert.Equal({"m2", "m2"}, zeilen.Take(2).Select(Function(z) CStr(z("DIMENSION"))))
        Assert.Equal({70D, 110D}, zeilen.Take(2).Select(Function(z) CDec(z("EP"))))
    End Sub
End Class
