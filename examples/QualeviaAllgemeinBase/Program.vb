' Example host of 018 (Qualevia.Allgemein.Base) and 043 (the translation cache), doing the
' installation's part: it shows a folder and a value of AldeTra.INI, puts the language database
' LANGUAGE2.BP3DB made from LANGUAGE2.sql with one English text into the SYSTEM folder when it is
' not there, sets language 2 in the ini and prints a German text with its translation.
' Usage: QualeviaAllgemeinBase.Example.exe [German text]
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        Console.WriteLine("SYSTEM folder: " & WinPfad("SYSTEM"))
        Console.WriteLine("DB_Mode: " & Bechwin_Eintrag("Allg-Opts", "DB_Mode", "1"))
        Dim database As String = WinPfad("SYSTEM") & "LANGUAGE2.BP3DB"
        If Not UexistNet(database, False, True) Then
            File.WriteAllBytes(database, New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANGUAGE2.sql"))
                If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
            Next
            Dim text As New cBaseAusgaben With {.FullDatabaseName = database, .Original = "Datei", .Uebersetzt2 = "File"}
            text.Speichern()
        End If
        Calletra_Schreiben("Programm Version", "Sprache", 2)
        Dim german As String = If(args.Length > 0, args(0), "Datei")
        Console.WriteLine(german & " -> " & Qualevia.AldeTra.Allgemein.clsTranslation.ModTranslation.Trt(german))
        Return 0
    End Function
End Module
