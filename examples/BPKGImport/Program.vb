' Example host of 038_QualeviaAldeTraBPKGImport: imports the cost groups of a worksheet into a catalogue
' of DPOOL.BP3DB (SYSTEM folder of the AldeTra.INI beside the program), as the cost-group wizard does;
' the import dialog shows the settings first.
' Usage: BPKGImport.Example.exe <workbook> <sheet> <catalogue name>
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        ' The installation's part: the catalogue database, empty at first.
        If Not File.Exists(WinPfad("SYSTEM") & "DPOOL.BP3DB") Then File.WriteAllBytes(WinPfad("SYSTEM") & "DPOOL.BP3DB", New Byte() {})
        Dim import As New Qualevia.AldeTra.BPKGImport.clsBPKGImport With {
            .ExcelDatei = Path.GetFullPath(args(0)), .ArbeitsblattName = args(1), .KoName = args(2), .KoBez = "Katalog " & args(2), .KoStufe = 3}
        import.StartExcelKGImport()
        Dim head As New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cKoKostenGrpHead With {.Name = args(2)}
        head.Laden()
        Console.WriteLine(head.Name & ": " & head.KoKostenGrpDetailCol.Count & " cost groups")
        Return 0
    End Function
End Module
