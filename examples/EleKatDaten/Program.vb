' Example of the element catalogue (006, 007, 036, 057) doing the installation's part for bpEleStarter
' (016): it makes, in the folders that the AldeTra.INI of the given program folder names, the empty
' catalogue templates (STRUKTUREN), the grid layouts (SYSTEM\BP_CONFIG.BP3DB), and sample data to work
' on: units and cost groups (SYSTEM\DPOOL.BP3DB), a price index (SYSTEM\BKB_IDX.BP3DB), a master-text
' LB (LB\012_HOC.BP3LB), an old v3 catalogue (ELEMENTE\ELKAT.BP3DB), a Sirados MDI file and a sketch.
' Usage: EleKatDaten.exe <folder of bpEleStarter.exe>
Imports System.IO
Imports System.Text
Imports Qualevia.Allgemein.DB
Imports bpEleKatDB
Imports Qualevia.AldeTra.Allgemein.SolteVik

''' <summary>
''' Each database file is rewritten from scratch on every run. Rows are written either through the
''' cBase classes' Speichern or, for the index, through a direct OleDb command. WinPfad results are
''' joined with "&amp;", so each folder value is taken to end with a path separator, while MdiFile
''' and ConfigFolder use Path.Combine.
''' </summary>
Public Module EleKatDaten
    Function Main(args As String()) As Integer
        ' The program needs exactly one argument naming a folder that already holds an
        ' AldeTra.INI. Anything else prints the usage line and exits with code 1 before any file
        ' is touched.
        If args.Length <> 1 OrElse Not File.Exists(Path.Combine(args(0), "AldeTra.INI")) Then
            Console.WriteLine("Usage: EleKatDaten.exe <folder of bpEleStarter.exe, with its AldeTra.INI>")
            Return 1
        End If
        ' This is set before Make, so every WinPfad lookup made later in this process already sees
        ' the given program folder.
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", Path.GetFullPath(args(0)))
        Make()
        Console.WriteLine("Made in " & WinPfad("SYSTEM") & ", " & WinPfad("LB") & ", " & WinPfad("ELEMENTE") & ", " & WinPfad("STRUKTUREN"))
        Console.WriteLine("Sirados MDI file: " & MdiFile())
        Return 0
    End Function

    ''' <summary>
    ''' The folder of this example's config files (the config folder of the repository, copied).
    ''' </summary>
    Private ReadOnly Property ConfigFolder As String
        Get
            ' The folder is based on the program's own base directory rather than the working
            ' directory, so the example finds its SQL and XML files wherever it is started from.
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config")
        End Get
    End Property

    ''' <summary>
    ''' Both MakeMdiAndSketch and Main's output call this, so the file that gets written and the
    ''' path that gets printed always agree.
    ''' </summary>
    Public Function MdiFile() As String
        Return Path.Combine(WinPfad("ELEMENTE"), "MDI", "Hochbau.MDI")
    End Function

    ''' <summary>
    ''' Every step writes its own file. An existing file of the same name is truncated to zero bytes
    ''' first, so running the program again replaces earlier data instead of adding to it.
    ''' </summary>
    Public Sub Make()
        NewDatabase(WinPfad("STRUKTUREN") & "ELKAT_Net_Struktur.bp3db", "ELKAT_Net.sql")
        NewDatabase(WinPfad("STRUKTUREN") & "ELKAT_Net_Cache_Struktur.bp3db", "ELKAT_Net_Cache.sql")
        MakeBpConfig()
        MakeDpool()
        MakeIndex()
        MakeLB()
        MakeOldCatalogue()
        MakeMdiAndSketch()
    End Sub

    ''' <summary>
    ''' A new empty database file with the schema of a config SQL file (one Jet statement a line).
    ''' </summary>
    Public Sub NewDatabase(database As String, sqlFile As String)
        ' The target folder is created first. WriteAllBytes then leaves a zero-length file in
        ' place of any old database before the schema statements run against it.
        Directory.CreateDirectory(Path.GetDirectoryName(database))
        File.WriteAllBytes(database, New Byte() {})
        ' A statement split over several lines would be sent in pieces. Blank lines and lines that
        ' start with "--" in their first column are skipped.
        For Each statement As String In File.ReadAllLines(Path.Combine(ConfigFolder, sqlFile))
            If statement.Trim <> "" AndAlso Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
        Next
    End Sub

    ''' <summary>
    ''' The columns and the default layout of the catalogue's tree and detail grid.
    ''' </summary>
    Private Sub MakeBpConfig()
        Dim database As String = WinPfad("SYSTEM") & "BP_CONFIG.BP3DB"
        NewDatabase(database, "BP_CONFIG.sql")
        ' Each grid gets a FLEXCONFIG row from <grid>.xml and a "$DEFAULT" profile row from
        ' <grid>.DEFAULT.xml. If either file is missing, ReadAllBytes throws and the remaining
        ' grids are not written.
        For Each grid As String In {"ElementKatalogTreeGridNeu", "ElementKatalogDetailGrid"}
            Dim config As New cBaseFLEXCONFIG
            config.FullDatabaseName = database
            config.FLEXNAME = grid
            config.XMLDATA = File.ReadAllBytes(Path.Combine(ConfigFolder, "BP_CONFIG", grid & ".xml"))
            config.Speichern()
            Dim profile As New cBaseFLEXPROFILES
            profile.FullDatabaseName = database
            profile.FLEXNAME = grid
            profile.PROFILENAME = "$DEFAULT"
            profile.ISTALLGEMEIN = True
            profile.XMLDATA = File.ReadAllBytes(Path.Combine(ConfigFolder, "BP_CONFIG", grid & ".DEFAULT.xml"))
            profile.Speichern()
        Next
    End Sub

    Private Sub MakeDpool()
        Dim database As String = WinPfad("SYSTEM") & "DPOOL.BP3DB"
        ' Unlike the other databases, DPOOL gets no schema file here. The rows below also leave
        ' FullDatabaseName unset, so they are saved wherever those classes point by default.
        File.WriteAllBytes(database, New Byte() {})
        For Each unit As String() In {({"m", "Meter"}), ({"m2", "Quadratmeter"}), ({"m3", "Kubikmeter"}), ({"St", "Stück"}), ({"psch", "pauschal"})}
            Dim row As New cBaseDimensionen
            row.Dimension = unit(0)
            row.DimBez = unit(1)
            row.Speichern()
        Next
        ' Each cost group is saved twice, as a cD276_06 row and as a cD276_18 row, both with rate
        ' 19. Number "342" is the one MakeLB gives to every master text.
        For Each kg As String() In {({"331", "Tragende Außenwände"}), ({"342", "Nichttragende Innenwände"}), ({"352", "Deckenbeläge"})}
            Dim row06 As New cBaseD276_06
            row06.DINNummer = kg(0)
            row06.Bezeichnung = kg(1)
            row06.MWSt = 19
            row06.Speichern()
            Dim row18 As New cBaseD276_18
            row18.DINNummer = kg(0)
            row18.Bezeichnung = kg(1)
            row18.MWSt = 19
            row18.Speichern()
        Next
    End Sub

    Private Sub MakeIndex()
        Dim database As String = WinPfad("SYSTEM") & "BKB_IDX.BP3DB"
        NewDatabase(database, "BKB_IDX.sql")
        Dim vid As Integer
        ' vid is filled by getConnection and not read again. The connection is opened once here
        ' and shared by both inserts.
        Dim connection As OleDbStandIn.OleDbConnection = BPDBEngine.getConnection(database, vid)
        connection.Open()
        ' Each array holds the year as text and then four quarter values. The "?" parameters bind
        ' by position, so the array order must follow the column list JAHR, Q1–Q4.
        For Each year As Object() In {({"2023", 100.0, 101.0, 102.0, 103.0}), ({"2024", 104.0, 105.0, 106.0, 108.0})}
            Using command As New OleDbStandIn.OleDbCommand("INSERT INTO BKB_IDX (JAHR, Q1, Q2, Q3, Q4) VALUES (?, ?, ?, ?, ?)", connection)
                For Each value As Object In year
                    command.Parameters.AddWithValue("?", value)
                Next
                command.ExecuteNonQuery()
            End Using
        Next
        connection.Close()
    End Sub

    ''' <summary>
    ''' Master-text LB 012 (masonry) of text source HOC: a heading and three positions with their long
    ''' texts and prices in the columns von, mittel and bis.
    ''' </summary>
    Private Sub MakeLB()
        Dim database As String = WinPfad("LB") & "012_HOC.BP3LB"
        File.WriteAllBytes(database, New Byte() {})
        Dim info As New cBaseLBInfo
        info.FullDatabaseName = database
        info.LBBezeichnung = "Mauerarbeiten"
        info.LbWaehrung = "EUR"
        ' Price column 2 is the one named "mittel" below.
        info.PreisSpalte = 2
        info.Speichern()
        ' 1S is a Short literal, so SpaltenNummer receives a boxed Short from column(0).
        For Each column As Object() In {({1S, "von"}), ({2S, "mittel"}), ({3S, "bis"})}
            Dim name As New cBasePreisNamen
            name.FullDatabaseName = database
            name.SpaltenNummer = column(0)
            name.PreisName = column(1)
            name.Speichern()
        Next
        ' The heading has no long text, no unit and an empty price array, so AddText writes no
        ' price rows for it.
        AddText(database, "UT", "1012.1", "Mauerwerk", "", "", 1, 0, {})
        AddText(database, "N", "1012.110.10", "Kalksandsteinmauerwerk d=17,5 cm", "Kalksandsteinmauerwerk aus KS-L 12-1,4, d=17,5 cm, in Dünnbettmörtel.", "m2", 2, 0.8, {50D, 58D, 66D})
        AddText(database, "N", "1012.110.20", "Zulage Sturz KS", "Zulage für Sturz aus KS-Flachsturz über Öffnungen bis 1,01 m.", "St", 3, 0.3, {15D, 18D, 22D})
        AddText(database, "N", "1012.120.10", "Porenbetonmauerwerk d=24 cm", "Porenbetonmauerwerk PP 2-0,35, d=24 cm, in Dünnbettmörtel.", "m2", 4, 0.7, {60D, 70D, 80D})
    End Sub

    ''' <summary>
    ''' selNr orders the texts, 1 to 4 here. Prices are given in column order, so {50D, 58D, 66D}
    ''' become column 1 = 50 (von), 2 = 58 (mittel) and 3 = 66 (bis).
    ''' </summary>
    Private Sub AddText(database As String, posKZ As String, key As String, kurztext As String, langtext As String, dimension As String, selNr As Double, zeit As Double, preise As Decimal())
        Dim text As New cBaseTEXTE
        text.FullDatabaseName = database
        text.PosKZ = posKZ
        text.Key = key
        text.Kurztext = kurztext
        ' The long text is stored as bytes in Encoding.Default, so how umlauts such as "ü" come
        ' out depends on that encoding.
        text.Langtext = Encoding.Default.GetBytes(langtext)
        text.Dimension = dimension
        text.SelNr = selNr
        text.Zeit = zeit
        text.DinNrNeu08 = "342"
        text.Din18 = "342"
        text.Speichern()
        ' Laden runs after Speichern and before text.ID is read, because the price rows below are
        ' linked to the text through POSID = text.ID.
        text.Laden()
        For i As Integer = 0 To preise.Length - 1
            Dim preis As New cBasePreise
            preis.FullDatabaseName = database
            preis.POSID = text.ID
            preis.SpaltenNummer = CShort(i + 1)
            preis.Preis = preise(i)
            preis.Datum = #1/15/2023#
            preis.Speichern()
        Next
    End Sub

    ''' <summary>
    ''' A catalogue of version 3: one catalogue heading holding the coarse element 2012.100, whose fine
    ''' element 2012.110 holds a normal and an eventual position.
    ''' </summary>
    Private Sub MakeOldCatalogue()
        ' The path is whatever default FullDatabaseName a fresh cBaseEle_Hierarchie carries. The
        ' rows written below do not set FullDatabaseName either, so they all go to that same
        ' truncated file.
        Dim database As String = New cBaseEle_Hierarchie().FullDatabaseName
        File.WriteAllBytes(database, New Byte() {})
        AddHierarchie("A", "", "K3", "Katalog Version 3", "")
        AddHierarchie("", "1", "2012.100", "Außenwand Ziegel", "GROBELEMENT")
        ' The coarse element holds the fine element 2012.110 with kind "E". That fine element
        ' holds two "P" rows: the first has status "NNN" and factor 1.5, the second has "NEN" and
        ' sort 2.
        AddInhalt("2012.100", "2012.110", "E", "NNN", 1, 1, 1)
        AddInhalt("2012.110", "2012.110.10", "P", "NNN", 1.5, 1, 2)
        AddInhalt("2012.110", "2012.110.20", "P", "NEN", 1, 2, 3)
        ' The contents point at these rows by their numbers 1 to 3, given in the order of insertion.
        AddElkatElement("Hochlochziegelmauerwerk", "m2", 0, "Mauerwerk zweischalig")
        AddElkatElement("Hochlochziegel d=24 cm", "m2", 80, "")
        AddElkatElement("Zulage Ringanker", "m", 20, "")
    End Sub

    Private Sub AddHierarchie(childKZ As String, childZu As String, nummer As String, kurztext As String, elementTyp As String)
        Dim row As New cBaseEle_Hierarchie
        row.H_ChildKZ = childKZ
        row.H_ChildZu = childZu
        row.H_Nummer = nummer
        row.H_Kurztext = kurztext
        row.H_ElementTyp = elementTyp
        row.Speichern()
    End Sub

    Private Sub AddInhalt(parent As String, child As String, kz As String, posStatus As String, faktor As Double, sort As Integer, detailID As Integer)
        Dim row As New cBaseEle_Inhalte
        row.Inh_ParentEleNr = parent
        row.Inh_ChildNr = child
        row.Inh_GarlevikKZ = kz
        row.Inh_PosStatus = posStatus
        row.Inh_M_Faktor = faktor
        row.Inh_Sortnumber = sort
        row.Inh_DetailID = detailID
        row.Speichern()
    End Sub

    Private Sub AddElkatElement(kurztext As String, einheit As String, preis As Decimal, hinweis As String)
        Dim row As New cBaseElkat_Elemente
        row.Kurztext = kurztext
        row.Einheit = einheit
        row.Preis = preis
        row.GesamtPreis = preis
        ' The hint bytes are set only for a non-empty hint, so the other elements keep the field's
        ' default value.
        If hinweis <> "" Then row.HinweisText = Encoding.Default.GetBytes(hinweis)
        row.Speichern()
    End Sub

    ''' <summary>
    ''' A Sirados MDI file with the elements of LB 012 (their positions are the master texts of
    ''' 012_HOC), and the sketch that one element names.
    ''' </summary>
    Private Sub MakeMdiAndSketch()
        Directory.CreateDirectory(Path.GetDirectoryName(MdiFile()))
        ' Objects nest by level: 0 is the heading 1012.1 and 1 is the coarse element 1012.100.
        ' Level 2 holds the fine elements 1012.110 and 1012.120, and level 3 their positions. Each
        ' #END[OBJECT]n closes the innermost open block of that level. Values are written as
        ' [TAG]1;value[END], in code page 1252.
        File.WriteAllLines(MdiFile(), {
            "[STAND]SIRADOS;Hochbau;2023;01.01.2023[END]",
            "#BEGIN[OBJECT]0", "[EINTRAG]1012.1;UEBERSCHRIFT[END]", "[KURZTEXT]1;Mauerarbeiten[END]",
            "#BEGIN[OBJECT]1", "[EINTRAG]1012.100;ELEMENT[END]", "[ELEMENTTYP]1;GROBELEMENT[END]",
            "[KURZTEXT]1;Innenwand Kalksandstein[END]", "[EINHEIT]1;m2[END]", "[KG276]1;342[END]", "[KG276_2018]1;342[END]",
            "[HINWEISTEXT]1;Wand beidseitig geputzt[END]", "[DATEI1]1;KS175.png[END]",
            "#BEGIN[OBJECT]2", "[EINTRAG]1012.110;ELEMENT[END]", "[ELEMENTTYP]1;FEINELEMENT[END]",
            "[KURZTEXT]1;KS-Mauerwerk 17,5 cm[END]", "[EINHEIT]1;m2[END]", "[MENGE]1;1[END]",
            "#BEGIN[OBJECT]3", "[EINTRAG]1012.110.10;POSITION[END]", "[KURZTEXT]1;Kalksandsteinmauerwerk d=17,5 cm[END]",
            "[EINHEIT]1;m2[END]", "[VONPREIS]1;50[END]", "[MITTELPREIS]1;58[END]", "[BISPREIS]1;66[END]", "[MENGE]1;1[END]", "#END[OBJECT]3",
            "#BEGIN[OBJECT]3", "[EINTRAG]1012.110.20;POSITION[END]", "[KURZTEXT]1;Zulage Sturz KS[END]",
            "[EINHEIT]1;St[END]", "[VONPREIS]1;15[END]", "[MITTELPREIS]1;18[END]", "[BISPREIS]1;22[END]", "[MENGE]1;2[END]",
            "[POSSTATUS]1;E[END]", "#END[OBJECT]3", "#END[OBJECT]2",
            "#BEGIN[OBJECT]2", "[EINTRAG]1012.120;ELEMENT[END]", "[ELEMENTTYP]1;FEINELEMENT[END]",
            "[KURZTEXT]1;Porenbeton 24 cm[END]", "[EINHEIT]1;m2[END]", "[MENGE]1;1[END]",
            "#BEGIN[OBJECT]3", "[EINTRAG]1012.120.10;POSITION[END]", "[KURZTEXT]1;Porenbetonmauerwerk d=24 cm[END]",
            "[EINHEIT]1;m2[END]", "[VONPREIS]1;60[END]", "[MITTELPREIS]1;70[END]", "[BISPREIS]1;80[END]", "[MENGE]1;1[END]",
            "#END[OBJECT]3", "#END[OBJECT]2", "#END[OBJECT]1", "#END[OBJECT]0", "[EMDIE]"}, Encoding.GetEncoding(1252))
        ' The sketch file name must match the [DATEI1] entry of element 1012.100 in the MDI file.
        Directory.CreateDirectory(WinPfad("ELESKIZZEN"))
        ' A blank 64×48 bitmap is enough to give the element an image file. Both the bitmap and
        ' the stream are disposed when the Using block ends.
        Using sketch As New System.Drawing.Bitmap(64, 48), stream As FileStream = File.Create(WinPfad("ELESKIZZEN") & "KS175.png")
            sketch.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
        End Using
    End Sub
End Module
