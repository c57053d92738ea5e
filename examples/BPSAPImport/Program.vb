' Example host of 013_QualeviaAldeTraBPSAPImport: imports an SAP PSP file into its project, the PSP
' tables and the catalogue GEWO_276 (databases in the folders of the AldeTra.INI beside the program), as
' the cost planning does; the file is deleted after the import, the run is logged in the log that [SAP]
' PSPProtokollDatei-Import of the ini names.
' Usage: BPSAPImport.Example.exe <PSP file>
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        ' The installation's part: the databases, empty at first.
        For Each database In {WinPfad("SYSTEM") & "DPOOL.BP3DB", WinPfad("PROJEKT") & "PROJEKT.BP3DB"}
            If Not File.Exists(database) Then File.WriteAllBytes(database, New Byte() {})
        Next
        Dim import As New Qualevia.AldeTra.BPSAPImport.clsSAPTextImport With {.SAP_Textdatei_PfadName = Path.GetFullPath(args(0))}
        Console.WriteLine("project id: " & import.Start_Import())
        Return 0
    End Function
End Module
