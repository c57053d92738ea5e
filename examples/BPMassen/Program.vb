' Example host of the quantity library BPMassen (023), doing the cost planning program's part: makes
' two LV files, a cost estimate and the project constants anew from their schemas with the sample rows
' of Beispieldaten.sql (LV folder and PROJEKT folder of the AldeTra.INI beside it), then reads the
' quantities of an LV item and of an estimate's items and parameters, draws the next addresses, copies
' an item's quantities within its file and into another project's LV, deletes the copy, and evaluates
' a few formulas of quantity lines.
' Usage: BPMassen.Example.exe
Imports System.IO
Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.Allgemein.DB

Module Program
    Function Main() As Integer
        Dim lv As String = WinPfad("LV") & "Beispiel.BP3LV"
        Dim ks As String = WinPfad("LV") & "Beispiel.BP3KS"
        Dim ziel As String = WinPfad("LV") & "Ziel.BP3LV"
        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        MakeSampleDatabases()

        Console.WriteLine("LV item 1:")
        Show(clsMassen.GetMassen(lv, 1, "LV", "1,"))
        Console.WriteLine("Estimate 7, items with quantities:")
        Show(clsMassen.GetMassen(ks, 7, "KSDETAIL", ""))
        Console.WriteLine("Estimate 7, parameters with quantities:")
        Show(clsMassen.GetMassen(ks, 7, "KSPARAM", ""))

        Console.WriteLine("Next address: " & clsMassen.GetNextAdrNr(lv))
        Console.WriteLine("Next REB addresses: " & clsMassen.GetNextREBAdrNrGlobal(lv) & ", " & clsMassen.GetNextREBAdrNrGlobal(lv))

        Dim summe As Double = 0
        clsMassen.CopyMassen(lv, lv, "LV", "LV", 1, 2, 1, 1, 1, 1, summe)
        Console.WriteLine("Copied to LV item 2 in the same file, sum " & summe & ":")
        Show(clsMassen.GetMassen(lv, 1, "LV", "2"))
        summe = 0
        clsMassen.CopyMassen(lv, ziel, "LV", "LV", 1, 5, 1, 2, 1, 2, summe)
        Console.WriteLine("Copied to item 5 of project 2's LV, sum " & summe & ":")
        Show(clsMassen.GetMassen(ziel, 2, "LV", "5"))
        For Each row As Hashtable In BPDBEngine.SetUpSELECT(projekt, "SELECT Konstante, ProjektId, KonstWert FROM TabKons ORDER BY ProjektId")
            Console.WriteLine("  constant " & row("KONSTANTE").ToString & " of project " & row("PROJEKTID").ToString & " = " & row("KONSTWERT").ToString)
        Next
        For Each row As Hashtable In BPDBEngine.SetUpSELECT(projekt, "SELECT Konstante, ProjektId, UsedInIdMas FROM TabKonsUsed")
            Console.WriteLine("  constant " & row("KONSTANTE").ToString & " used in project " & row("PROJEKTID").ToString & " by line " & row("USEDINIDMAS").ToString)
        Next

        clsMassen.DeleteMassen(lv, "LV", 2, 1, 1)
        Console.WriteLine("After deleting LV item 2: " & clsMassen.GetMassen(lv, 1, "LV", "2").Count & " heads")

        For Each formula As String In {"2,5*4", "(1+2)*3-4/2", "SQR(16)+ABS(-3)", "2*PI", "10 MOD 3+2^3"}
            Dim text As String = formula
            Console.WriteLine("  " & formula & " = " & EVALUATE(text))
        Next
        Return 0
    End Function

    Private Sub Show(quantities As List(Of clsMassenansatz))
        For Each item As clsMassenansatz In quantities
            Console.WriteLine("  " & item.BPMassenTabMasHead.KennVon & " " & item.BPMassenTabMasHead.IdVon & ": sum " & item.BPMassenTabMasHead.MasSumme)
            For Each line As cBaseTabMassen In item.CollOfBPMassenTabMassen
                Console.WriteLine("    " & line.MasZl & ". #A" & line.MasAdr & "  " & line.RechenText & " = " & line.ZlSum)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The installation's part: each database of Beispieldaten.sql is made anew, empty, from the
    ''' schemas named on its "-- FILE schema ..." line, and gets the rows below that line.
    ''' </summary>
    Private Sub MakeSampleDatabases()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim database As String = ""
        For Each line As String In File.ReadAllLines(Path.Combine(folder, "Beispieldaten.sql"))
            Dim words As String() = line.Split(" "c)
            If line.StartsWith("-- ") AndAlso words.Length > 2 AndAlso words(2).EndsWith(".sql") Then
                database = WinPfad(If(words(1) = "PROJEKT.BP3DB", "PROJEKT", "LV")) & words(1)
                File.WriteAllBytes(database, New Byte() {})
                For Each schema As String In words.Skip(2)
                    For Each statement As String In File.ReadAllLines(Path.Combine(folder, schema))
                        If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
                    Next
                Next
            ElseIf line <> "" AndAlso Not line.StartsWith("--") Then
                BPDBEngine.SetUpNonSELECT(database, line)
            End If
        Next
    End Sub
End Module
