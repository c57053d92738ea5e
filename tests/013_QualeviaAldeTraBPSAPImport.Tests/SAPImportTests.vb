Imports System.IO
Imports System.Text
Imports Qualevia.Allgemein.DB
Imports Xunit

''' <summary>
''' The SAP import reads a fixed-width PSP file (ID, name, author, date, project lead, level,
''' status) into a project, its PSP head and elements and the cost-group catalogue GEWO_276, and
''' logs the run in the log that [SAP] of AldeTra.INI names.
''' </summary>
Public Class SAPImportTests

    Private ReadOnly log As String

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test starts with an empty log in
    ''' Windows-1252 and the [SAP] entry pointing at it. The assertions on the log then see only
    ''' that test's runs. IniFolder is checked first so that a missing test setup fails here and not
    ''' inside the import.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
        log = NewFile("AVA_PSP_Protokoll.txt")
        File.WriteAllText(log, "", Encoding.GetEncoding(1252))
        Bechwin_Schreiben("SAP", "PSPProtokollDatei-Import", log)
    End Sub

    ''' <summary>
    ''' Builds one fixed-width record: ID 24, name 40, author 12, date 8, project lead 25, level
    ''' right-aligned in 3 and status 40, which is 152 characters in all. Line("P100", "x", "1")
    ''' gives "P100" plus 20 blanks, then the padded fields, then "  1" and "FREI" padded to 40.
    ''' PadRight never cuts, so a value longer than its width would shift every later field.
    ''' </summary>
    Private Shared Function Line(id As String, name As String, level As String, Optional status As String = "FREI") As String
        Return id.PadRight(24) & name.PadRight(40) & "MEIER".PadRight(12) & "20261201" & "Frau Schulz".PadRight(25) & level.PadLeft(3) & status.PadRight(40)
    End Function

    ''' <summary>
    ''' Writes in code page 1252, so "ä" in "Schulgebäude" is stored as one byte. The fixed name
    ''' P_PSP.txt is what the log assertion expects as "P_PSP".
    ''' </summary>
    Private Shared Function PspFile(ParamArray lines() As String) As String
        Dim file As String = NewFile("P_PSP.txt")
        IO.File.WriteAllLines(file, lines, Encoding.GetEncoding(1252))
        Return file
    End Function

    ''' <summary>Runs the import as the user does, confirming the project it names.</summary>
    Private Shared Function Import(file As String) As Integer
        Dim projektID As Integer
        Dim user As New Dialogs
        ' Start_Import runs inside Run while the handler clicks cmdImport on frmWhatYouWant when
        ' that form appears. The lambda captures the project ID that Start_Import returns.
        user.OnForm(Of frmWhatYouWant)(Sub(f) Dialogs.ClickNamed(f, "cmdImport")) _
            .Run(Sub() projektID = New clsSAPTextImport With {.SAP_Textdatei_PfadName = file}.Start_Import())
        Return projektID
    End Function

    ''' <summary>
    ''' Loads the project's PSP header, then its details by header ID, sorted by PSPD_Nr. Tests can
    ''' therefore compare sequences in number order, with "P1001300" before "P1001330".
    ''' </summary>
    Private Shared Function PspElements(projektID As Integer) As List(Of cBasePSPDetail)
        Dim header As New cBasePSPHeader With {.PSPH_ProjektID = projektID}
        header.Laden()
        Return BPDBEngine.GetObjectResultColl(header.FullDatabaseName, GetType(cBasePSPDetail), "PSPD_HeaderID = " & header.PSPH_ID, "PSPD_Nr").Cast(Of cBasePSPDetail)().ToList()
    End Function

    ''' <summary>
    ''' Looks the catalogue up by the name GEWO_276, not by project, and keys it by DINNummer.
    ''' ToDictionary throws on a repeated DIN number, so a group stored twice fails any test that
    ''' calls this.
    ''' </summary>
    Private Shared Function CostGroups() As Dictionary(Of String, cBaseKostenGrpDetail)
        Dim head As New cBaseKostenGrpHead With {.Name = "GEWO_276"}
        head.Laden()
        Return BPDBEngine.GetObjectResultColl(head.FullDatabaseName, GetType(cBaseKostenGrpDetail), "HeadID = " & head.ID, "DINNummer").Cast(Of cBaseKostenGrpDetail)().ToDictionary(Function(d) d.DINNummer)
    End Function

    <Fact>
    Public Sub APspFileBecomesProjectElementsAndCostGroupsAndIsLogged()
        Dim file As String = PspFile(
            Line("P100", "Neubau Schulgebäude", "1"),
            Line("P1001", "Bauteil Nord", "2"),
            "",
            Line("P1001300", "Bauwerk Baukonstruktion", "3"),
            Line("P1001330", "Aussenwaende", "4", "TECO"),
            Line("P1001H01-340", "Innenwaende", "4"))

        ' The blank third line yields no element: six lines give the five numbers checked below.
        Dim projektID As Integer = Import(file)

        Dim projekt As New cBaseProjekt With {.ProNr = "P100"}
        projekt.Laden()
        Assert.Equal(projekt.ID, projektID)
        Assert.Equal("Neubau Schulgebäude", projekt.ProBez)
        Assert.Equal("GEWO_276", projekt.KGFrei_Name1)
        Dim header As New cBasePSPHeader With {.PSPH_ProjektID = projektID}
        header.Laden()
        Assert.Equal("GEWO_276", header.PSPH_KostenName)
        Assert.Equal("Frau Schulz", header.PSPH_Projektleiter)
        ' One building part only: the elements are marked as imported without building parts.
        Assert.Equal("OK;OHNE_BT", header.PSPH_ImportStatus)

        Dim elements As List(Of cBasePSPDetail) = PspElements(projektID)
        Assert.Equal({"P100", "P1001", "P1001300", "P1001330", "P1001H01-340"}, elements.Select(Function(e) e.PSPD_Nr))
        Assert.All(elements, Sub(e) Assert.Equal("OK", e.PSPD_ImportStatus))
        ' Cost groups follow the ID after the project and building part: "P1001330" gives "330",
        ' and "P1001H01-340" still gives "340" with building part "1". Levels 1 and 2 carry none
        ' (Nothing, shown as "").
        Assert.Equal({"", "", "300", "330", "340"}, elements.Select(Function(e) If(e.PSPD_KG, "")))
        ' In PSPD_Nr order, index 3 is P1001330, the line with status TECO.
        Assert.Equal("TECO", elements(3).PSPD_Status)
        Assert.Equal(CShort(4), elements(3).PSPD_Stufe)
        Assert.Equal("1", elements(4).PSPD_BT)

        ' The catalogue is one for all projects.
        Dim groups = CostGroups()
        ' Subset, not Equal, because other tests add groups to the same shared catalogue.
        Assert.Subset(groups.Keys.ToHashSet(), {"300", "330", "340"}.ToHashSet())
        ' The catalogue's own level and parent come from the DIN number: 330 sits under 300 at
        ' level 2, although its line has level 4.
        Assert.Equal(CShort(2), groups("330").Stufe)
        Assert.Equal("300", groups("330").ParentDINNummer)
        Assert.Equal("Innenwaende", groups("340").Bezeichnung)

        ' A successful import removes the source file; after the failed import below it stays.
        Assert.False(IO.File.Exists(file))
        Dim logged As String = IO.File.ReadAllText(log, Encoding.GetEncoding(1252))
        Assert.Contains(vbTab & "Import PSP" & vbTab & "P_PSP" & vbTab, logged)
        ' A successful run leaves "k.Fehler" as the last field; the failed run below ends with
        ' "Fehler" alone.
        Assert.EndsWith(vbTab & "k.Fehler", logged)
    End Sub

    <Fact>
    Public Sub AReimportUpdatesTheProjectAndDropsElementsThatAreGone()
        Dim projektID As Integer = Import(PspFile(
            Line("P200", "Sporthalle", "1"),
            Line("P2001", "Halle", "2"),
            Line("P2001300", "Baukonstruktion", "3"),
            Line("P2001400", "Technik", "3")))

        ' The same project number returns the same ID, so the project is updated rather than
        ' created again.
        Assert.Equal(projektID, Import(PspFile(
            Line("P200", "Sporthalle mit Mensa", "1"),
            Line("P2001", "Halle", "2"),
            Line("P2001300", "Baukonstruktion neu", "3", "ABGS"))))

        Dim projekt As New cBaseProjekt With {.ProNr = "P200"}
        projekt.Laden()
        Assert.Equal("Sporthalle mit Mensa", projekt.ProBez)
        Dim elements As List(Of cBasePSPDetail) = PspElements(projektID)
        ' P2001400 is missing from the second file, so its element is deleted.
        Assert.Equal({"P200", "P2001", "P2001300"}, elements.Select(Function(e) e.PSPD_Nr))
        Assert.Equal("Baukonstruktion neu", elements(2).PSPD_Kt)
        Assert.Equal("ABGS", elements(2).PSPD_Status)
        ' The shared catalogue keeps the latest name, which changes group 300 for every project
        ' that uses it.
        Assert.Equal("Baukonstruktion neu", CostGroups()("300").Bezeichnung)
    End Sub

    <Fact>
    Public Sub ATwoDigitBuildingPartIsCutOffWholeBeforeTheCostGroup()
        ' After "P400", "P40001500" leaves "01500": the building part is "01" and the cost group
        ' "500".
        Dim projektID As Integer = Import(PspFile(
            Line("P400", "Rathaus", "1"),
            Line("P40001", "Altbau", "2"),
            Line("P40001500", "Aussenanlagen", "3")))

        Dim element As cBasePSPDetail = PspElements(projektID).Last()
        Assert.Equal({"01", "500"}, {element.PSPD_BT, element.PSPD_KG})
        Assert.True(CostGroups().ContainsKey("500"))
    End Sub

    <Fact>
    Public Sub AMissingFileAndATooDeepLineAreReported()
        ' Starts at -1, so a result of 0 shows that Start_Import returned.
        Dim projektID As Integer = -1
        Dim user As New Dialogs
        ' Answers OK to the message that contains "nicht gefunden". The file named here is never
        ' written.
        user.Answer("OK", "nicht gefunden").Run(Sub() projektID = New clsSAPTextImport With {.SAP_Textdatei_PfadName = NewFile("fehlt.txt")}.Start_Import())
        Assert.Equal(0, projektID)
        Assert.EndsWith(vbTab & "Fehler", IO.File.ReadAllText(log, Encoding.GetEncoding(1252)))

        ' A level deeper than the import keeps parents for.
        Dim file As String = PspFile(Line("P300", "Kita", "1"), Line("P3001", "Haus", "2"), Line("P3001300", "Bau", "3"), Line("P3001311", "Tief", "6"))
        Try
            Assert.Throws(Of IndexOutOfRangeException)(Sub() Import(file))
        Finally
            ' Closes the forms left open by the aborted import, so that later lookups in OpenForms
            ' do not find them.
            Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Close())
        End Try
        Assert.True(IO.File.Exists(file))
    End Sub
End Class
