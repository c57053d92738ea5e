' Example host of 037_QualeviaAldeTraSplitImport: imports a cost-group catalogue from a worksheet and
' builds the split hierarchy of a project from it (databases in the folders of the AldeTra.INI beside
' the program), then lists the project's splits.
' Usage: SplitImport.Example.exe <workbook> <sheet> <catalogue name> <project number>
Imports System.IO
Imports Qualevia.Allgemein.DB

Module Program
    Function Main(args As String()) As Integer
        ' The installation's part: the databases, the project file from its schema.
        If Not File.Exists(WinPfad("SYSTEM") & "DPOOL.BP3DB") Then File.WriteAllBytes(WinPfad("SYSTEM") & "DPOOL.BP3DB", New Byte() {})
        Dim projektDB As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        If Not File.Exists(projektDB) Then
            File.WriteAllBytes(projektDB, New Byte() {})
            For Each statement In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROJEKT.TabSplit.sql"))
                If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(projektDB, statement)
            Next
        End If
        ' The host's project.
        Dim projekt As New cBaseProjekt With {.ProNr = args(3)}
        If projekt.Exist() = 0 Then
            projekt.ProBez = "Projekt " & args(3)
            projekt.Speichern()
        End If
        projekt.Laden()

        Dim import As New Qualevia.AldeTra.SplitImport.clsSplitImport With {
            .ExcelDatei = Path.GetFullPath(args(0)), .ArbeitsblattName = args(1), .KoName = args(2), .ProNr = args(3), .SplitKZ = "1"}
        import.StartImport()

        For Each split As cBaseTabSplit In BPDBEngine.GetObjectResultColl(projektDB, GetType(cBaseTabSplit), "ProjektId = " & projekt.ID, "Id")
            Console.WriteLine(split.HierNrGes.PadRight(10) & split.KatSchl.PadRight(8) & split.Bezeichnung)
        Next
        Return 0
    End Function
End Module
