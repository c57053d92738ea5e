Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The imports of the Import menu and ribbon: each is run from frmStart as a user does it, with its
''' file chosen in the open-file dialog.
''' </summary>
Public Class ImportTests

    Friend Shared Function Datei(name As String, text As String, Optional encoding As System.Text.Encoding = Nothing) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(TestSetup.IniFolder, "Import", Path.GetRandomFileName())).FullName
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllText(file, text, If(encoding, System.Text.Encoding.UTF8))
        Return file
    End Function

    ''' <summary>
    ''' The program's German number format (the imports read amounts as German users write them).
    ''' </summary>
    Private Shared Sub Deutsch(action As Action)
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            action()
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Const Amadeus As String =
        "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<Kostenpositionen><Identifikation><Projekt>" &
        "<Projekt_Nr>AMA-7</Projekt_Nr><Projekt_Suchcode>Kita Nord</Projekt_Suchcode><Projekt_Anschrift_Ort>Ulm</Projekt_Anschrift_Ort>" &
        "<Projekt_GUID>p-guid</Projekt_GUID>" &
        "<Kostenposition><KoPos_Nummer>5</KoPos_Nummer><KoPos_Bezeichnung>Rohbau</KoPos_Bezeichnung><KoPos_GUID>k1</KoPos_GUID>" &
        "<KoPos_Kosten_Schaetzwert>1,234.50</KoPos_Kosten_Schaetzwert><KoPos_Kosten_Budget>1,300.00</KoPos_Kosten_Budget>" &
        "<Handwerkervertrag><HwVertrag_MwSt_proz>7.5</HwVertrag_MwSt_proz></Handwerkervertrag></Kostenposition>" &
        "<Kostenposition><KoPos_Nummer>120</KoPos_Nummer><KoPos_Bezeichnung>Ausbau</KoPos_Bezeichnung><KoPos_GUID>k2</KoPos_GUID>" &
        "<KoPos_Kosten_Schaetzwert>800</KoPos_Kosten_Schaetzwert><KoPos_Kosten_Budget>0</KoPos_Kosten_Budget></Kostenposition>" &
        "</Projekt></Identifikation></Kostenpositionen>"

    ''' <summary>
    ''' AMADEUS (Datex): the file's project is made, with a cost-group catalogue of its positions and an
    ''' estimate after it, which the tree then shows. The mapping: numbers padded to the longest,
    ''' amounts read with "." as decimal point and "," between thousands, the VAT of the first
    ''' contract, a budget of 0 left as it is while the estimate's total has one.
    ''' </summary>
    <Fact>
    Public Sub AmadeusFileBecomesProjectWithEstimate()
        Strukturen()
        Dim file As String = Datei("kita.xml", Amadeus)
        Deutsch(
            Sub()
                Dim messages = TestSetup.ShowMainWindow(
                    Sub(form)
                        MitDatei(file, Sub() Klick(form, "RibbonButtonAMADEUSDatexImportExtSchnitt"))

                        ' The tree shows the new estimate of the new project.
                        Dim tree = TestSetup.Find(Of TreeView)(form, "tvProjekte")
                        Assert.StartsWith("K", tree.SelectedNode.Name)
                        Assert.StartsWith("AMA-7", tree.SelectedNode.Parent.Parent.Text)
                        Assert.EndsWith("aus AMADEUS", tree.SelectedNode.Text)
                    End Sub)
                Assert.All(messages, Sub(m) Assert.Contains("Lizenz", m))
            End Sub)

        Dim projekt As New cKoProjekt With {.ProNr = "AMA-7"}
        projekt.Laden()
        Assert.Equal("Kita Nord", projekt.ProBez)
        Assert.Equal("AMA", projekt.Projekt_Coop)
        Dim zeilen = Lies(WinPfad("BKB") & "AMA-7.BP3KS", "SELECT Nr, Bezeichnung, GPSchaetz, GPBudget, MWSt FROM BKBNetDetail WHERE Kennung <> 'PRONR' ORDER BY Nr")
        Assert.Equal({"005", "120"}, zeilen.Select(Function(z) CStr(z("NR"))))
        Assert.Equal({1234.5D, 800D}, zeilen.Select(Function(z) CDec(z("GPSCHAETZ"))))
        Assert.Equal({1300D, 0D}, zeilen.Select(Function(z) CDec(z("GPBUDGET"))))
        Assert.Equal({7.5, 0.0}, zeilen.Select(Function(z) CDbl(z("MWST"))))
    End Sub

    ''' <summary>
    ''' The cost state of the project's LVs as the AVA component leaves it in KG_Projekt.BP3DB (the
    ''' stand-in of that component writes none: the version passed, 0, is the one filled here).
    ''' </summary>
    Friend Shared Sub Kostenstand(proID As Integer, ParamArray summen As Object())
        ' An LV of the project without lots and parts (its table class completes the table first).
        Call New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cBaseLVHeader With {.ID = -1}.Laden_NoMsg()
        Call New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cBaseLVHeader With {.ProjektID = proID, .LVNr = "01", .LVBezeichnung = "Rohbau"}.Speichern()
        Dim kg As String = WinPfad("PROJEKT") & "KG_Projekt.BP3DB"
        If Not File.Exists(kg) Then
            File.WriteAllBytes(kg, New Byte() {})
            For Each statement As String In {"CREATE TABLE [KG_tblKosSummen]", "ALTER TABLE [KG_tblKosSummen] ADD [VersionId] Long", "ALTER TABLE [KG_tblKosSummen] ADD [sLos] Text(20)",
                                             "ALTER TABLE [KG_tblKosSummen] ADD [sLosBez] Text(60)", "ALTER TABLE [KG_tblKosSummen] ADD [sBT] Text(20)", "ALTER TABLE [KG_tblKosSummen] ADD [sBtBez] Text(60)",
                                             "ALTER TABLE [KG_tblKosSummen] ADD [sDin] Text(20)", "ALTER TABLE [KG_tblKosSummen] ADD [sDINText] Text(100)", "ALTER TABLE [KG_tblKosSummen] ADD [sLB] Text(20)",
                                             "ALTER TABLE [KG_tblKosSummen] ADD [sLBBez] Text(100)", "ALTER TABLE [KG_tblKosSummen] ADD [cyGPSchaetz] Currency", "ALTER TABLE [KG_tblKosSummen] ADD [cyGPGes] Currency",
                                             "ALTER TABLE [KG_tblKosSummen] ADD [cyAngGPGes] Currency", "ALTER TABLE [KG_tblKosSummen] ADD [cyGPRechGes] Currency", "ALTER TABLE [KG_tblKosSummen] ADD [cyGPKS] Currency"}
                Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(kg, statement)
            Next
        End If
        For i As Integer = 0 To summen.Length - 1 Step 2
            TestSetup.Execute(kg, "INSERT INTO KG_tblKosSummen (VersionId, sDin, sDINText, cyGPGes) VALUES (0, ?, ?, ?)", summen(i), "KG " & CStr(summen(i)), summen(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' "aus Projekt / LVs", new estimate: the cost state of the chosen project's LVs becomes a new
    ''' estimate of the current project, which the tree then shows.
    ''' </summary>
    <Fact>
    Public Sub FromLvsIntoNewEstimate()
        Strukturen()
        NeuesProjekt(410, "L-41", 4100)
        Kostenstand(410, "300", 2000D)
        Dim neu As String = ""
        MitSchaetzung(410, 4100,
            Sub(form, grid)
                MitDialog(Of frmNeuOrVorhanden)(
                    Sub(dialog) TestSetup.Find(Of Button)(dialog, "OK_Button").PerformClick(),
                    Sub() MitDialog(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmSchaetzungAusLVsErstellen)(
                        Sub(dialog)
                            TestSetup.Find(Of TextBox)(dialog, "txtBezeichnung").Text = "Aus den LVs"
                            Dim art = TestSetup.Find(Of ComboBox)(dialog, "cobKGArt")
                            art.SelectedItem = Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.GetAnzeigeNameFromName("DIN06")
                            TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                        End Sub,
                        Sub() Klick(form, "mnuAusLVs")))
                neu = TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text
            End Sub)
        Assert.Equal("Aus den LVs", neu)
        Dim werte = Lies(WinPfad("BKB") & "L-41.BP3KS", "SELECT d.Nr, d.GPSchaetz FROM BKBNetDetail d WHERE d.KoID <> 4100 AND d.Kennung = 'DINNR'")
        Assert.Equal("300", CStr(Assert.Single(werte)("NR")))
        Assert.Equal(2000D, CDec(werte(0)("GPSCHAETZ")))
    End Sub

    ''' <summary>
    ''' "aus Projekt / LVs" into the current estimate: its cost groups take the LVs' values.
    ''' </summary>
    <Fact>
    Public Sub FromLvsIntoExistingEstimate()
        Dim kg300 As cKoBKBNetDetail = NeuesProjekt(420, "L-42", 4200)
        Dim kg400 = Zeile(kg300.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 4200, .Kennung = "DINNR", .ParentID = kg300.ParentID, .Nr = "400",
                                                                           .Bezeichnung = "Technische Anlagen", .LfdNr = 2, .HierStufe = 1, .MWSt = 19, .GPSchaetzErrechnet = True})
        Dim leuchte = Position(kg400, "0010", "Leuchte", 6, 700D)
        Kostenstand(420, "300", 3500D)
        MitSchaetzung(420, 4200,
            Sub(form, grid)
                ' The long form of a position is open beside the grid; afterwards it takes clicks again.
                grid.Row = GridZeile(grid, leuchte)
                Klick(form, "popmnuBearbeiteAktuellePosition")
                Dim langform = CType(Feld(form, "globFrmPosLangform"), frmPosLangform)
                MitDialog(Of frmNeuOrVorhanden)(
                    Sub(dialog)
                        dialog.NeueSchaetzung = False
                        TestSetup.Find(Of Button)(dialog, "OK_Button").PerformClick()
                    End Sub,
                    Sub() MitDialog(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmToSchaetzungAusLVsImport)(
                        Sub(dialog)
                            TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                        End Sub,
                        Sub() Klick(form, "mnuAusLVs")))
                Dim zeile As Integer = grid.FindRow("300", grid.FixedRows, grid.ColIndex("NR"), True)
                Assert.Equal(3500D, CDec(grid(zeile, grid.ColIndex("GPSCHAETZ"))))
                Assert.True(langform.Enabled, "the long form stays disabled")
            End Sub)
    End Sub

    ''' <summary>
    ''' "aus Projekt / LVs" from another project, chosen in the project selection: its values come
    ''' over scaled by the reference quantities that the user gives for both projects.
    ''' </summary>
    <Fact>
    Public Sub FromLvsOfAnotherProjectScaledByReferenceQuantity()
        Strukturen()
        Dim fenster = Position(NeuesProjekt(430, "L-43", 4300), "0010", "Fenster", 6, 700D)
        NeuesProjekt(431, "L-44", 4310)
        ' The current project has an LV without lots too (the dialog takes the lot outline from its LVs).
        Kostenstand(430)
        Kostenstand(431, "300", 2000D)
        KplTestData.Kenngroesse("BGF", "Brutto-Grundfläche")
        Dim user As New MainWindowUser
        user.OnForm(Of frmNeuOrVorhanden)(Sub(dialog) MainWindowUser.Named(Of Button)(dialog, "OK_Button").PerformClick()) _
            .OnForm(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmSchaetzungAusLVsErstellen)(
                Sub(dialog)
                    ' Windows activates the shown dialog, which fills itself then (Mono without a window manager does not).
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, {EventArgs.Empty})
                    MainWindowUser.Named(Of Button)(dialog, "btnPRJAuswahl").PerformClick()
                End Sub) _
            .OnForm(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmAuswahl)(
                Sub(auswahl)
                    Dim list = MainWindowUser.Named(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(auswahl, "FlexAuswahl")
                    list.Row = MainWindowUser.RowWith(list, "L-44")
                    MainWindowUser.ClickTool(auswahl, "TSBOk")
                End Sub) _
            .OnForm(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmSchaetzungAusLVsErstellen)(
                Sub(dialog)
                    Assert.Equal("L-44", MainWindowUser.Named(Of TextBox)(dialog, "txtProNr").Text)
                    MainWindowUser.Named(Of TextBox)(dialog, "txtBezeichnung").Text = "Aus L-44"
                    MainWindowUser.Named(Of ComboBox)(dialog, "cobKGArt").SelectedItem = Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.GetAnzeigeNameFromName("DIN06")
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub) _
            .OnForm(Of Qualevia.AldeTra.Kostenplanung.BPNetKPL.frmBezugsgroessenAbfrage)(
                Sub(dialog)
                    MainWindowUser.Named(Of TextBox)(dialog, "txtQuellBezugsgroesseWert").Text = "1000"
                    MainWindowUser.Named(Of TextBox)(dialog, "txtZielBezugsgroesseWert").Text = "500"
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                End Sub) _
            .Run(Sub(form)
                     MainWindowUser.OpenEstimate(form, 430, "DIN06", 4300)
                     ' The long form of a position is open beside the grid; afterwards it takes clicks again
                     ' (it is hidden once the new estimate shows, and shown as it is for the next position).
                     MainWindowUser.Grid(form).Row = GridZeile(MainWindowUser.Grid(form), fenster)
                     MainWindowUser.Click(form, "popmnuBearbeiteAktuellePosition")
                     Dim langform = MainWindowUser.Member(Of frmPosLangform)(form, "globFrmPosLangform")
                     MainWindowUser.Click(form, "mnuAusLVs")
                     Assert.True(langform.Enabled, "the long form stays disabled")
                 End Sub)
        Dim werte = Lies(WinPfad("BKB") & "L-43.BP3KS", "SELECT d.Nr, d.GPSchaetz FROM BKBNetDetail d WHERE d.KoID <> 4300 AND d.Kennung = 'DINNR'")
        Assert.Equal("300", CStr(Assert.Single(werte)("NR")))
        Assert.Equal(1000D, CDec(werte(0)("GPSCHAETZ")))
    End Sub

    ''' <summary>
    ''' BKI (XML): the cost groups of the file (art "E") become an estimate of the current project
    ''' after the catalogue chosen in the options; "300000" is cost group 300, with the net amount.
    ''' </summary>
    <Fact>
    Public Sub BkiFileBecomesEstimateOfTheProject()
        Strukturen()
        NeuesProjekt(510, "B-51", 5100)
        Dim file As String = Datei("bki.xml",
            "<?xml version=""1.0"" encoding=""utf-8""?><BKIData>" &
            "<bkikp_projekt><projektnummer>1</projektnummer><projektname>Halle</projektname><bruttonetto>netto</bruttonetto><mwstsatz>19</mwstsatz></bkikp_projekt>" &
            "<bkikp_kosten><projektnummer>1</projektnummer><id>1</id><parent>0</parent><art>E</art><code>000</code><code_bezeichnung>Gesamt</code_bezeichnung><menge>0</menge><netto>0</netto><brutto>0</brutto></bkikp_kosten>" &
            "<bkikp_kosten><projektnummer>1</projektnummer><id>2</id><parent>1</parent><art>E</art><code>300000</code><code_bezeichnung>Bauwerk</code_bezeichnung><menge>0</menge><netto>4200</netto><brutto>4998</brutto></bkikp_kosten>" &
            "</BKIData>")
        MitSchaetzung(510, 5100,
            Sub(form, grid)
                MitDialog(Of frmBKIOptions)(
                    Sub(dialog)
                        TestSetup.Find(Of CheckBox)(dialog, "ckbLBSchaetzungErstellen").Checked = False
                        TestSetup.Find(Of ComboBox)(dialog, "cboNachLBoderDIN").SelectedItem = Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.GetAnzeigeNameFromName("DIN06")
                        TestSetup.Find(Of Button)(dialog, "btnOK").PerformClick()
                    End Sub,
                    Sub() MitDatei(file, Sub() Klick(form, "mnuAusBKI")))
                Assert.EndsWith("aus BKI", TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text)
            End Sub)
        Dim werte = Lies(WinPfad("BKB") & "B-51.BP3KS", "SELECT Nr, GPSchaetz FROM BKBNetDetail WHERE KoID <> 5100 AND Kennung = 'DINNR'")
        Assert.Equal("300", CStr(Assert.Single(werte)("NR")))
        Assert.Equal(4200D, CDec(werte(0)("GPSCHAETZ")))
    End Sub

    ''' <summary>
    ''' Excel: the catalogue comes from the file name (after "__"), the rows from their grouping (level 1 the
    ''' project, one level deeper per group) and their kind (a cost group number, POS a position).
    ''' </summary>
    <Fact>
    Public Sub ExcelFileBecomesEstimateAfterItsGrouping()
        Strukturen()
        NeuesProjekt(520, "X-52", 5200)
        Dim file As String = Path.Combine(Path.GetDirectoryName(Datei("leer.txt", "")), "X-52__DIN276-2008.xlsx")
        GruppierteMappe(file, {New String() {"Nummer", "Bezeichnung", "Schätzwert Netto", "Zeilenart"},
                               New String() {"X-52", "Projekt", "0", "PRO"},
                               New String() {"300", "Bauwerk", "1500", "KG"},
                               New String() {"1", "Mauerwerk", "1500", "POS"}})
        MitSchaetzung(520, 5200,
            Sub(form, grid)
                MitDatei(file, Sub() Klick(form, "mnuAusExcel"))
                Assert.EndsWith("EXCEL", TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text)
                ' The user opens the file choice once more and closes it without a file: nothing is imported.
                Using abbruch As New Windows.Forms.Timer With {.Interval = 60}
                    AddHandler abbruch.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm").ToList().ForEach(Sub(f) f.Close())
                    abbruch.Start()
                    Klick(form, "mnuAusExcel")
                End Using
            End Sub)
        Dim werte = Lies(WinPfad("BKB") & "X-52.BP3KS", "SELECT Kennung, Nr, Bezeichnung, GPSchaetz FROM BKBNetDetail WHERE KoID <> 5200 AND Kennung <> 'PRONR' ORDER BY ID")
        Assert.Equal({"DINNR 300", "FRENR 1"}, werte.Select(Function(z) CStr(z("KENNUNG")) & " " & CStr(z("NR"))))
        Assert.Equal(1500D, CDec(werte(1)("GPSCHAETZ")))
    End Sub

    ''' <summary>Excel: a sheet with unit price, factor and surcharge keeps the unit price; the surcharge is EP × factor.</summary>
    <Fact>
    Public Sub ExcelSurchargeColumnKeepsTheUnitPrice()
        Strukturen()
        NeuesProjekt(521, "X-521", 5210)
        Dim file As String = Path.Combine(Path.GetDirectoryName(Datei("leer.txt", "")), "X-521__DIN276-2008.xlsx")
        GruppierteMappe(file, {New String() {"Nummer", "Bezeichnung", "Menge", "EP", "EP-Faktor", "EP-Zuschlag", "Schätzwert Netto", "Zeilenart"},
                               New String() {"X-521", "Projekt", "", "", "", "", "0", "PRO"},
                               New String() {"300", "Bauwerk", "", "", "", "", "100", "KG"},
                               New String() {"1", "Mauerwerk", "5", "10", "2", "20", "100", "POS"}})
        MitSchaetzung(521, 5210, Sub(form, grid) MitDatei(file, Sub() Klick(form, "mnuAusExcel")))
        Dim pos = Assert.Single(Lies(WinPfad("BKB") & "X-521.BP3KS", "SELECT EP, EPFaktor, EPZuschlag FROM BKBNetDetail WHERE KoID <> 5210 AND Nr = '1'"))
        Assert.Equal({10D, 2D, 20D}, {CDec(pos("EP")), CDec(pos("EPFAKTOR")), CDec(pos("EPZUSCHLAG"))})
    End Sub

    ''' <summary>
    ''' sirAdos (MDI): the file's elements with their positions become an estimate after elements of
    ''' the current project, priced with the middle price; headings only group them.
    ''' </summary>
    <Fact>
    Public Sub MdiFileBecomesElementEstimate()
        Strukturen()
        NeuesProjekt(530, "M-53", 5300)
        Dim file As String = Datei("rohbau.mdi", String.Join(vbCrLf,
            "[FORMAT]a;ASCII;Format[END]", "#BEGIN[OBJECT]0", "[EINTRAG]01;UEBERSCHRIFT[END]", "[KURZTEXT]a;Rohbau[END]",
            "#BEGIN[OBJECT]1", "[EINTRAG]E100;ELEMENT[END]", "[KURZTEXT]a;Außenwand[END]", "[ELEMENTTYP]a;FEINELEMENT[END]", "[EINHEIT]a;m2[END]", "[MITTELPREIS]a;125[END]",
            "#BEGIN[OBJECT]2", "[EINTRAG]012.0010;POSITION[END]", "[KURZTEXT]a;Mauerwerk[END]", "[EINHEIT]a;m2[END]", "[MITTELPREIS]a;80[END]",
            "#END[OBJECT]2", "#END[OBJECT]1", "#END[OBJECT]0", "[EMDIE]", ""), System.Text.Encoding.Default)
        Deutsch(
            Sub()
                MitSchaetzung(530, 5300,
                    Sub(form, grid)
                        MitDatei(file, Sub() Klick(form, "RibbonButtonSIRADOSMDIImportExtSchnitt"))
                        Assert.EndsWith("MDI", TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text)
                    End Sub)
            End Sub)
        Dim zeilen = Lies(WinPfad("BKB") & "M-53.BP3KS", "SELECT Kennung, Nr, Bezeichnung FROM BKBNetDetail WHERE KoID <> 5300 AND Kennung <> 'PRONR' ORDER BY ID")
        Assert.Equal({"ELENR E100 Außenwand", "ELENR 012.0010 Mauerwerk"}, zeilen.Select(Function(z) CStr(z("KENNUNG")) & " " & CStr(z("NR")) & " " & CStr(z("BEZEICHNUNG"))))
    End Sub

    ''' <summary>
    ''' SAP: the confirmed PSP file makes its project, which the tree then shows.
    ''' </summary>
    <Fact>
    Public Sub SapFileBecomesProject()
        Dim zeile = Function(id As String, name As String, stufe As String) id.PadRight(24) & name.PadRight(40) & "MEIER".PadRight(12) & "20261201" & "Frau Schulz".PadRight(25) & stufe.PadLeft(3) & "FREI".PadRight(40)
        Dim file As String = Datei("psp.txt", String.Join(vbCrLf, zeile("S540", "Neubau Schule", "1"), zeile("S5401", "Bauteil Nord", "2"), zeile("S5401300", "Bauwerk", "3")), System.Text.Encoding.Default)
        Bechwin_Schreiben("SAP", "PSPProtokollDatei-Import", Path.Combine(Path.GetDirectoryName(file), "AVA_PSP_Protokoll.txt"))
        TestSetup.ShowMainWindow(
            Sub(form)
                MitDialog(Of Qualevia.AldeTra.BPSAPImport.frmWhatYouWant)(
                    Sub(dialog) TestSetup.Find(Of Button)(dialog, "cmdImport").PerformClick(),
                    Sub() MitDatei(file, Sub() Klick(form, "mnuAusSAP")))
                Assert.StartsWith("S540", TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text)
            End Sub)
    End Sub

    ''' <summary>
    ''' The former estimate module: a project's old estimate (BKB, its values in &lt;ProNr&gt;.BP3KO)
    ''' becomes an estimate after the same catalogue, its cost groups with the old values.
    ''' </summary>
    <Fact>
    Public Sub OldEstimateBecomesEstimate()
        Strukturen()
        NeuesProjekt(610, "A-61", 6100)
        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        For Each statement As String In {"CREATE TABLE [BKB]", "ALTER TABLE [BKB] ADD [ID] Long", "ALTER TABLE [BKB] ADD [ProjektID] Long", "ALTER TABLE [BKB] ADD [NachLBoderDIN] Text(20)",
                                         "ALTER TABLE [BKB] ADD [bVergl] SmallInt", "ALTER TABLE [BKB] ADD [bBrutto] YesNo", "ALTER TABLE [BKB] ADD [Projektpreis] Currency",
                                         "ALTER TABLE [BKB] ADD [sBKBWaehrung] Text(6)", "ALTER TABLE [BKB] ADD [dMwstSatz] Double"}
            Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(projekt, statement)
        Next
        TestSetup.Execute(projekt, "INSERT INTO BKB (ID, ProjektID, NachLBoderDIN, bVergl, bBrutto, Projektpreis, sBKBWaehrung, dMwstSatz) VALUES (1, 610, 'DIN06', 0, False, 900, 'EUR', 19)")
        Dim alt As String = WinPfad("BKB") & "A-61.BP3KO"
        File.WriteAllBytes(alt, New Byte() {})
        For Each statement As String In {"CREATE TABLE [NachDIN06]", "ALTER TABLE [NachDIN06] ADD [DinNummer] Text(20)", "ALTER TABLE [NachDIN06] ADD [Bezeichnung] Text(100)",
                                         "ALTER TABLE [NachDIN06] ADD [BezugsMenge] Double", "ALTER TABLE [NachDIN06] ADD [BezugsEinheit] Text(10)", "ALTER TABLE [NachDIN06] ADD [BezugsWert] Currency",
                                         "ALTER TABLE [NachDIN06] ADD [PreisWahl] Currency", "ALTER TABLE [NachDIN06] ADD [Mwst] Double", "ALTER TABLE [NachDIN06] ADD [Bemerkung] Text(255)"}
            Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(alt, statement)
        Next
        TestSetup.Execute(alt, "INSERT INTO NachDIN06 (DinNummer, Bezeichnung, BezugsMenge, BezugsEinheit, BezugsWert, PreisWahl, Mwst, Bemerkung) VALUES ('300', 'Bauwerk', 3, 'm3', 300, 900, 19, 'alt')")

        MitSchaetzung(610, 6100,
            Sub(form, grid)
                MitDialog(Of frmAuswahl)(
                    Sub(auswahl)
                        TestSetup.Find(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(auswahl, "FlexAuswahl").Row = 1
                        Klick(auswahl, "TSBOk")
                    End Sub,
                    Sub() MitDialog(Of frmImportBKBAlt)(
                        Sub(dialog)
                            TestSetup.Find(Of CheckBox)(dialog, "chkAlle").Checked = True
                            TestSetup.Find(Of TextBox)(dialog, "txtPrefix").Text = "Altbestand"
                            TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                        End Sub,
                        Sub() Klick(form, "RibbonButtonKostenschaetzungAltImportIntSchnitt")))
            End Sub)
        Dim werte = Lies(WinPfad("BKB") & "A-61.BP3KS", "SELECT Nr, Menge, Dimension, GPSchaetz, Bemerkung FROM BKBNetDetail WHERE KoID <> 6100 AND Kennung = 'DINNR'")
        Dim kg = Assert.Single(werte, Function(w) CStr(w("NR")) = "300")
        Assert.Equal({"300", "3", "m3", "900", "alt"}, {CStr(kg("NR")), CStr(kg("MENGE")), CStr(kg("DIMENSION")), CDec(kg("GPSCHAETZ")).ToString(CultureInfo.InvariantCulture), CStr(kg("BEMERKUNG"))})
    End Sub

    ''' <summary>
    ''' The element calculation of version 4.x: the chosen calculation of the chosen project (its
    ''' elements in KALKULATION\&lt;ProNr&gt;.BP3EK) becomes an estimate after elements.
    ''' </summary>
    <Fact>
    Public Sub OldElementCalculationBecomesElementEstimate()
        Strukturen()
        NeuesProjekt(620, "K-62", 6200)
        Dim kalkulation As New Qualevia.Allgemein.Base.cBaseKalkulation With {.ProjektId = 620, .KalkNummer = "K1", .Bezeichnung = "Vorentwurf", .Mwst = 19}
        kalkulation.Speichern()
        Dim datei As String = WinPfad("KALKULATION") & "K-62.BP3EK"
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        File.WriteAllBytes(datei, New Byte() {})
        Call New cBaseKalk_Ele With {.FullDatabaseName = datei, .KalkulationsID = kalkulation.Id, .HierKey = "E1", .HierParentKey = "PRJK-62", .Sortnumber = 1,
                                    .BechKZ = "E", .ElementTyp = "FEINELEMENT", .Nummer = "E1", .Kurztext = "Bodenplatte", .Einheit = "m2", .Preis = 50D,
                                    .Bereich = "DBD", .Stammkennung = "A 012/34 B 56", .StlbBauIdent = "ID1"}.Speichern()
        Call New cBaseKalk_Ele With {.FullDatabaseName = datei, .KalkulationsID = kalkulation.Id, .HierKey = "E2", .HierParentKey = "PRJK-62", .Sortnumber = 2,
                                    .BechKZ = "E", .ElementTyp = "FEINELEMENT", .Nummer = "E2", .Kurztext = "Außenwand", .Einheit = "m2", .Preis = 80D}.Speichern()

        Dim neu As String = ""
        MitSchaetzung(620, 6200,
            Sub(form, grid)
                Dim waehle = Sub(auswahl As frmAuswahl)
                                 TestSetup.Find(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(auswahl, "FlexAuswahl").Row = 1
                                 Klick(auswahl, "TSBOk")
                             End Sub
                MitDialog(Of frmAuswahl)(waehle, Sub() MitDialog(Of frmAuswahl)(waehle, Sub() Klick(form, "RibbonButtonKalkulationAltImportIntSchnitt")))
                neu = TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Text
            End Sub)
        Assert.Equal("K1", neu)
        Dim zeilen = Lies(WinPfad("BKB") & "K-62.BP3KS", "SELECT Kennung, Nr, Bezeichnung FROM BKBNetDetail WHERE KoID <> 6200 AND Kennung <> 'PRONR' ORDER BY LfdNr")
        Assert.Equal({"ELENR E1 Bodenplatte", "ELENR E2 Außenwand"}, zeilen.Select(Function(z) CStr(z("KENNUNG")) & " " & CStr(z("NR")) & " " & CStr(z("BEZEICHNUNG"))))
        ' The DBD element keeps its STLB-Bau text source: the third part of its Stammkennung and its ident.
        Assert.Contains("STLB-Bau  56" & Chr(158) & "ID1", CStr(Lies(WinPfad("BKB") & "K-62.BP3KS", "SELECT TextQuelleHistory FROM BKBNetDetail WHERE Nr = 'E1'").Single()("TEXTQUELLEHISTORY")))
    End Sub

    ''' <summary>Writes the rows into the sheet "Schätzung" of a new workbook, rows 3 and 4 grouped below row 2.</summary>
    Private Shared Sub GruppierteMappe(file As String, rows As String()())
        Using book As New NPOI.XSSF.UserModel.XSSFWorkbook()
            Dim sheet = book.CreateSheet("Schätzung")
            For r As Integer = 0 To rows.Length - 1
                Dim row = sheet.CreateRow(r)
                For c As Integer = 0 To rows(r).Length - 1
                    row.CreateCell(c).SetCellValue(rows(r)(c))
                Next
            Next
            sheet.GroupRow(2, 3)
            sheet.GroupRow(3, 3)
            Using stream As New FileStream(file, FileMode.Create)
                book.Write(stream)
            End Using
        End Using
    End Sub
End Class
