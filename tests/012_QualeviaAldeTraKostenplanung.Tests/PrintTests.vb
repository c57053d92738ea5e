Imports System.IO
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' Print and reports of the estimate, run from frmStart's menus.
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' Grafische Darstellung: the positions of the estimate are handed to the chart program
    ''' (bp_Chart, outside: its stand-in opens a window with the chart's title and footer).
    ''' </summary>
    <Fact>
    Public Sub ChartShowsThePositionsOfTheEstimate()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(330, "G-33", 3300)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim diagramm As Form = Nothing
        MitSchaetzung(330, 3300,
            Sub(form, grid)
                MitDialog(Of frmDiagramme)(
                    Sub(dialog)
                        TestSetup.Find(Of RadioButton)(dialog, "rabPosEle").Checked = True
                        TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                        diagramm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text.StartsWith("Projekt: G-33"))
                    End Sub,
                    Sub() Klick(form, "mnuGrafischeDarstellung"))
            End Sub)
        Assert.NotNull(diagramm)
        Assert.Contains("Schätzung G-33", diagramm.Text)
        Assert.Contains(diagramm.Controls.Cast(Of Control), Function(c) c.Text.Contains("4.200,00"))
    End Sub

    ''' <summary>
    ''' The chart of positions limited to a cost group of the second level (310 under 300) shows the
    ''' positions of that group.
    ''' </summary>
    <Fact>
    Public Sub ChartShowsThePositionsOfTheCostGroupChosen()
        Using projekt = KplTestData.StandardProject(191, "2091-01")
            Dim fusszeile As String = Nothing
            Dim user As New MainWindowUser
            user.OnForm(Of frmDiagramme)(
                Sub(dialog)
                    MainWindowUser.Named(Of RadioButton)(dialog, "rabPosEle").Checked = True
                    MainWindowUser.Named(Of ComboBox)(dialog, "cboKGLB").SelectedIndex = 1
                    MainWindowUser.Named(Of Button)(dialog, "btnKGLB").PerformClick()
                    MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                    Dim diagramm As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.Text.StartsWith("Projekt: 2091-01"))
                    fusszeile = diagramm.Controls.Cast(Of Control).Last().Text
                    diagramm.Close()
                End Sub)
            user.OnForm(Of frmAuswahl)(
                Sub(auswahl)
                    Dim list = MainWindowUser.Named(Of C1FlexGridClassic)(auswahl, "FlexAuswahl")
                    list.Row = MainWindowUser.RowWith(list, "310")
                    list.IsSelected(list.Row) = True
                    MainWindowUser.ClickTool(auswahl, "TSBOk")
                End Sub)
            user.Run(Sub(form)
                         MainWindowUser.OpenEstimate(form, 191, "DIN06", 1911)
                         MainWindowUser.Click(form, "mnuGrafischeDarstellung")
                     End Sub)
            Assert.Contains("KGs/LBs: 310", fusszeile)
            Assert.Contains("10.000,00", fusszeile)
        End Using
    End Sub

    ''' <summary>Kosten DIN 276 (KostenDIN276.exe, outside) reports from an element calculation: a project without one is told so.</summary>
    <Fact>
    Public Sub KostenDin276NeedsAnElementCalculation()
        NeuesProjekt(370, "G-37", 3700)
        Dim messages = MitSchaetzung(370, 3700, Sub(form, grid) Klick(form, "RibbonButtonKostenDIN276StartReports"))
        Assert.Contains(messages, Function(m) m.Contains("keine Elementkalkulation"))
    End Sub

    ''' <summary>
    ''' Kosten DIN 276 (KostenDIN276.exe, outside: its call is shown) is started from the program
    ''' folder with the project of the element calculation.
    ''' </summary>
    <Fact>
    Public Sub KostenDin276IsStartedWithTheProject()
        NeuesProjekt(2204, "H2-04", 22040)
        TestSetup.Execute(WinPfad("PROJEKT") & "PROJEKT.BP3DB", "INSERT INTO BKBNet (ID, ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung) VALUES (?, ?, ?, ?, ?, ?)",
                          22041, 2204, Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead.NachElemente, 0, 2, "Elementkalkulation H2-04")
        Dim befehl As String = Aufruf("KostenDIN276.exe", Sub() MitSchaetzung(2204, 22040, Sub(form, grid) Klick(form, "RibbonButtonKostenDIN276StartReports")))
        Assert.EndsWith("/KostenDIN276.exe ELE2204", befehl)
    End Sub

    ''' <summary>
    ''' Kostenfortschreibung: the cost state of the current project is asked of the AVA program's
    ''' cost-state engine (bp_AVA_ProKos, outside: its stand-in notes the call) by the project number.
    ''' </summary>
    <Fact>
    Public Sub CostProgressIsAskedForTheCurrentProject()
        NeuesProjekt(2205, "H2-05", 22050)
        bp_AVA_ProKos.cls_AVA_ProKos.Calls.Clear()
        MitSchaetzung(2205, 22050, Sub(form, grid) Klick(form, "RibbonButtonKostenfortStartReports"))
        Assert.Equal({"Make_ProKos_Kostenstand H2-05"}, bp_AVA_ProKos.cls_AVA_ProKos.Calls)
    End Sub

    ''' <summary>The rows that the quick print (bp_Schnelldruck, outside) shows in its preview, and the preview's title.</summary>
    Private Shared Function Schnelldruck(proID As Integer, bkbnetID As Integer, knopf As String, ByRef titel As String, ByRef text As String) As List(Of String)
        Dim zeilen As New List(Of String)
        Dim t As String = "", v As String = ""
        MitSchaetzung(proID, bkbnetID,
            Sub(form, grid) MitDialog(Of bp_Schnelldruck.frmSchnelldruckVorschau)(
                Sub(vorschau)
                    t = vorschau.Text
                    v = TestSetup.Find(Of Label)(vorschau, "lblTextVorFlex").Text & "|" & TestSetup.Find(Of Label)(vorschau, "lblFusszeile").Text
                    For Each item As ListViewItem In TestSetup.Find(Of ListView)(vorschau, "lvwSchnelldruck").Items
                        zeilen.Add(String.Join(";", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
                    Next
                    vorschau.Close()
                End Sub,
                Sub() Klick(form, knopf)))
        titel = t
        text = v
        Return zeilen
    End Function

    ''' <summary>Schnelldruck prints the estimate's grid as it is shown, under a heading that names the estimate.</summary>
    <Fact>
    Public Sub QuickPrintShowsTheEstimateAsItIsPrinted()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2201, "H2-01", 22010)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim titel As String = "", text As String = ""
        Dim zeilen = Schnelldruck(2201, 22010, "RibbonButtonSchnelldruckGridStartReports", titel, text)
        Assert.StartsWith("Schätzung: 'Schätzung H2-01' nach", titel)
        Assert.Contains(zeilen, Function(z) z.Contains("Fenster") AndAlso z.Contains("4.200,00"))
    End Sub

    ''' <summary>
    ''' Investitionsgenehmigung prints the estimate's cost groups with their sums, the project in
    ''' the text before them, and the total.
    ''' </summary>
    <Fact>
    Public Sub InvestmentApprovalPrintsTheCostGroupsAndTheTotal()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2202, "H2-02", 22020)
        Position(kg, "0010", "Dach", 10, 150D)
        kg.GPSchaetz = 1500D
        kg.Speichern()
        Dim titel As String = "", text As String = ""
        Dim zeilen = Schnelldruck(2202, 22020, "RibbonButtonSchnelldruckInvestStartReports", titel, text)
        Assert.Equal("Kostenschätzung zur Investitionsgenehmigung", titel)
        Assert.Contains("Projekt-Nr.: H2-02", text)
        Assert.Contains(zeilen, Function(z) z.Contains("300") AndAlso z.Contains("1.500,00"))
        Assert.Contains(zeilen, Function(z) z.Contains("Gesamtkosten"))
    End Sub

    ''' <summary>
    ''' The texts of every cell of a view's grid, read once the view has filled it; the view is closed
    ''' then. The views fill their grid after they are shown and let messages through meanwhile: the
    ''' grid is read when the view is visible and the grid holds rows and is drawn again (or after a
    ''' minute).
    ''' </summary>
    Private Shared Sub GefuellteAnsicht(ansicht As Form, flex As C1.Win.C1FlexGrid.C1FlexGrid, texte As List(Of String))
        Dim versuche As Integer = 0
        Dim warten As New Timer With {.Interval = 100}
        AddHandler warten.Tick,
            Sub()
                versuche += 1
                If (Not ansicht.Visible OrElse Not flex.Redraw OrElse flex.Rows.Count <= flex.Rows.Fixed) AndAlso versuche < 600 Then Return
                warten.Dispose()
                For r As Integer = 0 To flex.Rows.Count - 1
                    For c As Integer = 0 To flex.Cols.Count - 1
                        texte.Add(flex.GetDataDisplay(r, c))
                    Next
                Next
                ansicht.Close()
            End Sub
        warten.Start()
    End Sub

    ''' <summary>
    ''' Schnelldruck Schätzungsvergleich: the estimates chosen in frmAuswahl (it opens on the current
    ''' one) are compared side by side by their cost groups and sums.
    ''' </summary>
    <Fact>
    Public Sub EstimateComparisonShowsTheCostGroupsOfTheEstimate()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2102, "H1-03", 21021)
        Position(kg, "0010", "Fenster", 6, 700D)
        ' The cost group holds the sum of its positions, as the program saves it.
        kg.GPSchaetz = 4200D
        kg.Speichern()
        ' A project that the program saved is no student's (Gesichert False): the choice offers its estimates.
        TestSetup.Execute(WinPfad("PROJEKT") & "PROJEKT.BP3DB", "UPDATE Projekt SET Gesichert = ? WHERE ID = ?", False, 2102)
        Dim texte As New List(Of String)
        MitSchaetzung(2102, 21021,
            Sub(form, grid)
                MitDialog(Of frmAnsichtSchaetzVgl)(
                    Sub(dialog) GefuellteAnsicht(dialog, TestSetup.Find(Of C1FlexGridClassic)(dialog, "C1FlexGridClassicUebersicht"), texte),
                    Sub() MitDialog(Of frmAuswahl)(
                        Sub(auswahl)
                            ' Windows raises a form's Shown once; Mono raises it again when the view's
                            ' Shown shows the view again after the choice.
                            For Each vergleich As frmAnsichtSchaetzVgl In Application.OpenForms.OfType(Of frmAnsichtSchaetzVgl)()
                                GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(vergleich, True)
                            Next
                            Klick(auswahl, "TSBOk")
                        End Sub,
                        Sub() Klick(form, "RibbonButtonSchnelldruckSchaetzungsVergleich")))
            End Sub)
        ' The cost group's row (positions are left out of the comparison) with its sum.
        Dim zeile As Integer = texte.IndexOf("Bauwerk - Baukonstruktionen")
        Assert.True(zeile > 0)
        Assert.Contains(texte.Skip(zeile).Take(3), Function(t) t = "4.200,00")
    End Sub

    ''' <summary>
    ''' Drucken: the estimate is written into a print job file made from the template (its rows in
    ''' BKBNetDruck, the job in Druckbeschreibung) that Druck.Net (032) reads.
    ''' </summary>
    <Fact>
    Public Sub PrintWritesTheJobFileOfTheEstimate()
        Strukturen()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2100, "H1-01", 21001)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim job As Hashtable = Nothing
        Dim zeilen = Gedruckt(2100, 21001, job)
        Assert.Equal("Kostenschaetzung", job("LISTTYP"))
        Assert.StartsWith("Schätzung H1-01 nach DIN 276:2008", CStr(job("UEBERSCHRIFT")))
        Assert.Contains(zeilen, Function(z) CStr(z("DETAILBEZ")) = "Fenster" AndAlso CDec(z("DETAILGPSCHAETZ")) = 4200D AndAlso CStr(z("PROJEKTPRONR")) = "H1-01")
        Assert.DoesNotContain(zeilen, Function(z) CStr(z("DETAILKENNUNG")) = "PRONR")
    End Sub

    ''' <summary>
    ''' A cost group in a lot without building parts is numbered by its lot alone, also after a lot
    ''' with a building part.
    ''' </summary>
    <Fact>
    Public Sub PrintNumbersTheCostGroupsByTheirOwnLot()
        Strukturen()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2101, "H1-02", 21011)
        Dim los1 As cKoBKBNetDetail = Zeile(kg.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 21011, .Kennung = "LOSNR", .ParentID = kg.ParentID, .Nr = "1", .Bezeichnung = "Los 1", .LfdNr = 2, .HierStufe = 1, .GPSchaetz = 4200D})
        Dim bauteil As cKoBKBNetDetail = Zeile(kg.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 21011, .Kennung = "BAUNR", .ParentID = los1.ID, .Nr = "A", .Bezeichnung = "Haus A", .LfdNr = 3, .HierStufe = 2, .GPSchaetz = 4200D})
        TestSetup.Execute(kg.FullDatabaseName, "UPDATE BKBNetDetail SET ParentID = ? WHERE ID = ?", bauteil.ID, kg.ID)
        Dim los2 As cKoBKBNetDetail = Zeile(kg.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 21011, .Kennung = "LOSNR", .ParentID = kg.ParentID, .Nr = "2", .Bezeichnung = "Los 2", .LfdNr = 4, .HierStufe = 1, .GPSchaetz = 100D})
        Zeile(kg.FullDatabaseName, New cKoBKBNetDetail With {.KoID = 21011, .Kennung = "DINNR", .ParentID = los2.ID, .Nr = "400", .Bezeichnung = "Bauwerk - Technische Anlagen", .LfdNr = 5, .HierStufe = 2, .MWSt = 19, .GPSchaetz = 100D})
        Dim zeilen = Gedruckt(2101, 21011, Nothing)
        Assert.Equal("2.400", zeilen.Where(Function(z) Equals(z("DETAILNR"), "400")).Select(Function(z) CStr(z("DETAILNRFORM")).Trim()).Single())
    End Sub

    ''' <summary>
    ''' Drucken in the main window on the estimate: gives the rows of the print job file and its job.
    ''' </summary>
    Private Shared Function Gedruckt(proID As Integer, bkbnetID As Integer, ByRef job As Hashtable) As List(Of Hashtable)
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "kpl_druck_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Dim tmp As String = Environment.GetEnvironmentVariable("tmp")
        Environment.SetEnvironmentVariable("tmp", ordner)
        Try
            MitSchaetzung(proID, bkbnetID,
                Sub(form, grid)
                    MitDialog(Of frmDruck)(
                        Sub(dialog)
                            TestSetup.Find(Of Button)(dialog, "btnDrucken").PerformClick()
                            dialog.Close()
                        End Sub,
                        Sub() Klick(form, "mnuDrucken"))
                End Sub)
        Finally
            Environment.SetEnvironmentVariable("tmp", tmp)
        End Try
        Dim auftrag As String = Directory.GetFiles(ordner).Single()
        job = Lies(auftrag, "SELECT * FROM Druckbeschreibung").Single()
        Dim zeilen = Lies(auftrag, CStr(job("SQLSTRING")))
        Directory.Delete(ordner, True)
        Return zeilen
    End Function

    ''' <summary>
    ''' Ansicht nach LB / DIN: the view chosen in frmLB_DIN_Auswahl (DIN 276:2008) shows the estimate's
    ''' positions under their cost groups, with the sums.
    ''' </summary>
    <Fact>
    Public Sub ViewByDinShowsThePositionsUnderTheirCostGroups()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2150, "H1-50", 21500)
        ' The position carries the cost group it is sorted under in the DIN 276:2008 view.
        Dim fenster As cKoBKBNetDetail = Position(kg, "0010", "Fenster", 6, 700D)
        fenster.DIN06Nr = "300"
        fenster.Speichern()
        Dim texte As New List(Of String)
        MitSchaetzung(2150, 21500,
            Sub(form, grid)
                MitDialog(Of frmLB_DIN_Auswahl)(
                    Sub(auswahl)
                        For Each ansicht As CheckBox In {"chkLB", "chkAKS", "chkFreieKG", "chkDIN81", "chkDIN93", "chkDIN18"}.Select(Function(n) TestSetup.Find(Of CheckBox)(auswahl, n))
                            ansicht.Checked = False
                        Next
                        TestSetup.Find(Of CheckBox)(auswahl, "chkDIN06").Checked = True
                        TestSetup.Find(Of Button)(auswahl, "btnOk").PerformClick()
                    End Sub,
                    Sub() MitDialog(Of frmAnsichtLB_DIN)(
                        Sub(ansicht) GefuellteAnsicht(ansicht, TestSetup.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(ansicht, "C1FlexGridDIN06"), texte),
                        Sub() Klick(form, "mnuSchnelldruckNachLBDIN")))
            End Sub)
        Assert.Contains("300", texte)
        Assert.Contains("Fenster", texte)
        Assert.Contains(texte, Function(t) t.Replace(".", "").Replace(",", "").StartsWith("420000"))
    End Sub
End Class
