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
        For Each lvPosition In {("01.0010", "Mauerwerk", 12.5, 80D), ("01.0020", "Innenputz", 30.0, 20D)}
            Dim zeile As New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseLV With {.FullDatabaseName = lv, .PosNr = lvPosition.Item1.Replace(".", ""), .PosNrForm = lvPosition.Item1, .LfdNr = ids.Count + 1, .sHierStufe = "P",
                                           .PosKZ = "", .GAEBPosKZ = "", .Kurztext = lvPosition.Item2, .Dimension = "m2", .LVMenge = lvPosition.Item3, .EPInklZu = lvPosition.Item4}
            zeile.Speichern()
            ids.Add(CStr(zeile.ID))
        Next

        Dim messages = MitSchaetzung(311, 3110,
            Sub(form, grid)
                grid.Row = GridZeile(grid, kg)
                Klick(form, "popmnuPositionEinfuegenAVA")
                Dim clip As bp_Runtime.bp_Clip = New bp_Runtime.bp_Clip With {.sFile = lv, .sIDList = String.Join(Chr(158), ids)}
                clip.SetData(bp_Runtime.enumCLIP_StorageArea.bp_Clip_AllProjects)
                MitFrage("Mengenübernahme", "Menge", Sub() Senden(bp_Runtime.enumPOST_SenderType.Dokument, "LV", "KOSNET", "TAKE_POSITIONEN_OLE"))
            End Sub)

        ' AVA is an outside program: its call is shown.
        Assert.Contains(messages, Function(m) m.EndsWith("ava.exe"))
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT Bezeichnung, Menge, EP FROM BKBNetDetail WHERE ParentID = " & kg.ID & " ORDER BY LfdNr")
        Assert.Equal({"Mauerwerk", "Innenputz"}, zeilen.Select(Function(z) CStr(z("BEZEICHNUNG"))))
        Assert.Equal({12.5, 30.0}, zeilen.Select(Function(z) CDbl(z("MENGE"))))
        Assert.Equal({80D, 20D}, zeilen.Select(Function(z) CDec(z("EP"))))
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
End Class
