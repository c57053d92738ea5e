' Example host of the print module 032 (Druck.Net.exe), doing the AVA host's part: it puts the list
' layouts into DATDRUCK.BP3DB of the SYSTEM folder and the table-of-contents template InhDruck.bp3db
' into the STRUKTUREN folder of AldeTra.INI, writes a print job file with a bill of quantities of
' three positions, and prints the parameter line that the host starts Druck.Net.exe with.
' Usage: DruckNET.Example.exe [job file]
Module Program
    Function Main(args As String()) As Integer
        Dim job As String = IO.Path.GetFullPath(If(args.Length > 0, args(0), IO.Path.Combine(IO.Path.GetTempPath(), "Auftrag.BP3DB")))
        Druckauftrag.LayoutAnlegen()
        Druckauftrag.AuftragAnlegen(job, True)
        Console.WriteLine(job & ";V;N")
        Return 0
    End Function
End Module
