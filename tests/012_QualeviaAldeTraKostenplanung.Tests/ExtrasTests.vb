Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The services and extras of the Daten tab and the Dienste menu: DB repair, cost-group editing,
''' dimensions, permissions, names, help, info, web links, modules, and the calls from the start menu.
''' </summary>
Public Class ExtrasTests

    ''' <summary>
    ''' The estimate file of the current project is compacted through a working copy (the DAO stand-in
    ''' of bp_Databasewrapper), with bp_Meter showing progress; its data stay.
    ''' </summary>
    <Fact>
    Public Sub EstimateDatabaseIsRepaired()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(910, "R-91", 9100)
        Position(kg, "0010", "Dach", 120, 80D)
        Dim messages = MitSchaetzung(910, 9100, Sub(form, grid) Klick(form, "RibbonButtonSchaetzungReparierenDatenbank"))
        Assert.Contains(messages, Function(m) m.Contains("Reparatur erfolgreich abgeschlossen!"))
        Assert.Single(Lies(kg.FullDatabaseName, "SELECT ID FROM BKBNetDetail WHERE Bezeichnung = 'Dach'"))
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(kg.FullDatabaseName), "R-91_Kopie*"))
    End Sub

    ''' <summary>KG/LB anlegen bzw. bearbeiten opens the cost-group wizard of 024.</summary>
    <Fact>
    Public Sub CostGroupEditingOpensTheWizard()
        Dim gezeigt As Boolean = False
        TestSetup.ShowMainWindow(
            Sub(form) MitDialog(Of Qualevia.AldeTra.Allgemein.BPKoGrpCrea.frmMain)(
                Sub(wizard)
                    gezeigt = True
                    wizard.Close()
                End Sub,
                Sub() Klick(form, "RibbonButtonKGAnlegenSchaetzungBearbeiten")))
        Assert.True(gezeigt)
    End Sub

    ''' <summary>Dimensionen bearbeiten lists the dimensions of the installation for editing.</summary>
    <Fact>
    Public Sub DimensionsAreListedForEditing()
        NeuesProjekt(920, "D-92", 9200)
        Call New cKoDimensionen With {.Dimension = "m2"}.Speichern()
        Dim liste As New List(Of String)
        MitSchaetzung(920, 9200,
            Sub(form, grid)
                MitDialog(Of frmAuswahl)(
                    Sub(auswahl)
                        Dim flex = TestSetup.Find(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(auswahl, "FlexAuswahl")
                        For r As Integer = flex.FixedRows To flex.Rows - 1
                            For c As Integer = 0 To flex.Cols - 1
                                liste.Add(flex.TextMatrix(r, c))
                            Next
                        Next
                        auswahl.Close()
                    End Sub,
                    Sub() Klick(form, "RibbonButtonDimBearbDatenDienste"))
            End Sub)
        Assert.Contains("m2", liste)
    End Sub

    ''' <summary>The permissions dialog needs the user-administration licence, which the licence server refuses.</summary>
    <Fact>
    Public Sub PermissionsNeedTheUserAdministrationLicence()
        NeuesProjekt(930, "B-93", 9300)
        Dim messages = MitSchaetzung(930, 9300, Sub(form, grid) Klick(form, "RibbonButtonBerechtvergabeDatenDienste"))
        Assert.Contains(messages, Function(m) m.Contains("keine Lizenz für die Benutzerverwaltung"))
    End Sub

    ''' <summary>The names of the estimate's cost groups are set again from their catalogue.</summary>
    <Fact>
    Public Sub CostGroupNamesAreTakenFromTheCatalogue()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(940, "N-94", 9400)
        kg.Bezeichnung = "alter Name"
        kg.Speichern()
        MitSchaetzung(940, 9400, Sub(form, grid) Klick(form, "RibbonButtonDINBezReorgDatenDienste"))
        Assert.Equal("Bauwerk - Baukonstruktionen", CStr(Assert.Single(Lies(kg.FullDatabaseName, "SELECT Bezeichnung FROM BKBNetDetail WHERE Nr = '300'"))("BEZEICHNUNG")))
    End Sub

    ''' <summary>Info zur Kostenplanung names the program with its versions.</summary>
    <Fact>
    Public Sub InfoShowsTheVersions()
        Dim messages = TestSetup.ShowMainWindow(Sub(form) Klick(form, "RibbonButtonInfoKostenplanung"))
        Assert.Contains(messages, Function(m) m.StartsWith("Kostenplanung.exe") AndAlso m.Contains("Assemblyversion"))
    End Sub

    ''' <summary>The help (a .chm, outside) is asked for with its file beside the program.</summary>
    <Fact>
    Public Sub HelpAsksForTheHelpFile()
        Dim messages = TestSetup.ShowMainWindow(Sub(form) Klick(form, "RibbonButtonHelpContents"))
        Assert.DoesNotContain(messages, Function(m) m.Contains("Exception"))
    End Sub

    ''' <summary>A web link goes through the runtime's web helper (its stand-in opens nothing).</summary>
    <Fact>
    Public Sub WebLinkGoesThroughTheRuntime()
        TestSetup.ShowMainWindow(Sub(form) Klick(form, "RibbonButtonQualeviaHomepageHelp"))
    End Sub

    ''' <summary>A module is started with the current project (outside program: its call is shown).</summary>
    <Fact>
    Public Sub ModuleIsStartedWithTheProject()
        NeuesProjekt(950, "M-95", 9500)
        Dim messages = MitSchaetzung(950, 9500, Sub(form, grid) Klick(form, "RibbonButtonAVAModuleModulstart"))
        Assert.Contains(messages, Function(m) m.EndsWith("ava.exe PRJ:M-95"))
    End Sub

    ''' <summary>
    ''' The address manager started from the module menu is the installation's (where the program
    ''' looks for it, below PROGRAMM) and opens the installation's address database, which it keeps
    ''' open (the databases it makes for it, missing here, go again afterwards).
    ''' </summary>
    <Fact>
    Public Sub AddressManagerOpensTheInstallationsAddresses()
        Dim programm As String = Installiert("AdressManager.exe")
        Dim adressen As String = Path.GetFullPath((WinPfad("ADRESSEN") & "ADRESSEN.BP3DB").Replace("\"c, "/"c))
        Dim gemacht As String() = {adressen, WinPfad("SYSTEM") & "AdrVorgabe.BP3DB", WinPfad("LB") & "LBINHALT.BP3DB"}.Where(Function(f) Not File.Exists(f)).ToArray()
        Dim offen As Boolean = False
        Try
            TestSetup.ShowMainWindow(
                Sub(form)
                    Klick(form, "RibbonButtonAdressenModuleExtras")
                    Dim bis As Date = Now.AddSeconds(60)
                    While Not offen AndAlso Now < bis
                        Application.DoEvents()
                        Threading.Thread.Sleep(200)
                        For Each manager As Process In Laufend(programm)
                            Dim find As Process = Process.Start(New ProcessStartInfo("find", "/proc/" & manager.Id & "/fd -lname """ & adressen & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                            offen = offen OrElse find.StandardOutput.ReadToEnd() <> ""
                            find.WaitForExit()
                        Next
                    End While
                End Sub)
        Finally
            Deinstalliert(programm)
            For Each f As String In gemacht
                File.Delete(f)
            Next
        End Try
        Assert.True(offen)
    End Sub

    ''' <summary>
    ''' A call from the start menu to open an estimate (1400): the window opens on the estimate it
    ''' names, with its rows in the grid.
    ''' </summary>
    <Fact>
    Public Sub StartMenuCallOpensTheEstimate()
        Dim zeileFassade As cKoBKBNetDetail = Position(NeuesProjekt(960, "A-96", 9600), "0010", "Fassade", 40, 90D)
        Dim gewaehlt As String = ""
        Dim zeile As Integer = -1
        MitAufruf(1400, 960, 9600,
            Sub(form)
                gewaehlt = TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Name
                zeile = GridZeile(TestSetup.Find(Of C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)(form, "C1FlexGridClassicDetail"), zeileFassade)
            End Sub)
        Assert.Equal("K9600", gewaehlt)
        Assert.True(zeile > 0)
    End Sub

    ''' <summary>A call from the start menu for a new estimate after DIN 276 (1200) asks for it on the project it names.</summary>
    <Fact>
    Public Sub StartMenuCallAsksForANewEstimateOfTheProject()
        NeuesProjekt(961, "A-97", 9610)
        Dim projekt As String = ""
        MitDialog(Of frmNeuSchaetzung)(
            Sub(dialog)
                projekt = dialog.InProNr
                dialog.Close()
            End Sub,
            Sub() MitAufruf(1200, 961, 0, Sub(form) Return))
        Assert.Equal("A-97", projekt)
    End Sub

    ''' <summary>Calls from the start menu to print an estimate (1500) and to make an LV of it (1600) open their dialogs on it.</summary>
    <Fact>
    Public Sub StartMenuCallsPrintAndMakeAnLvOfTheEstimate()
        Strukturen()
        NeuesProjekt(962, "A-98", 9620)
        Dim druck As String = ""
        MitDialog(Of frmDruck)(
            Sub(dialog)
                druck = dialog.Ueberschrift
                dialog.Close()
            End Sub,
            Sub() MitAufruf(1500, 962, 9620, Sub(form) Return))
        Assert.StartsWith("Schätzung A-98", druck)

        Dim lv As Boolean = False
        MitDialog(Of frmBKBNet2LV)(
            Sub(dialog)
                lv = True
                dialog.Close()
            End Sub,
            Sub() MitAufruf(1600, 962, 9620, Sub(form) Return))
        Assert.True(lv)
    End Sub

    ''' <summary>
    ''' Startmenü: no start menu answers the post, so the start menu program is started from the
    ''' program folder (outside: a script in its place notes the call) and the main window closes.
    ''' </summary>
    <Fact>
    Public Sub StartMenuIsStartedAndTheWindowCloses()
        Dim geschlossen As Boolean = False
        Dim befehl As String = Aufruf("Startmenue.exe",
            Sub() TestSetup.ShowMainWindow(
                Sub(form)
                    AddHandler form.FormClosed, Sub() geschlossen = True
                    ' Clicked as Klick does but without its DoEvents: under Mono that would take the
                    ' quit message which the closing main window leaves for Application.Run.
                    Dim knopf As Object = Feld(form, "RibbonButtonStartmenueModuleHome")
                    knopf.GetType().GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(knopf, {EventArgs.Empty})
                    Assert.True(geschlossen)
                End Sub))
        Assert.EndsWith("/Startmenue.exe", befehl)
    End Sub
End Class
