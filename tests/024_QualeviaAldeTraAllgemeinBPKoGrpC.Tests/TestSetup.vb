Imports System.IO

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the AldeTra.INI beside them, in a folder of their own that
''' ALDETRA_INI_DIR names, whose SYSTEM and PROJEKT folders are new: there lie an empty DPOOL.BP3DB
''' (the cost-group catalogues) and a PROJEKT.BP3DB made from the shipped schema. The table classes
''' add the tables and columns they miss as they go.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = PrepareIni()

    Private Function PrepareIni() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim ini As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"))
        ini = ini.Replace(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/AldeTra/", folder & "/")
        File.WriteAllText(Path.Combine(folder, "AldeTra.INI"), ini)
        Directory.CreateDirectory(Path.Combine(folder, "System"))
        Directory.CreateDirectory(Path.Combine(folder, "Projekt"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)

        File.WriteAllBytes(WinPfad("SYSTEM") & "DPOOL.BP3DB", New Byte() {})
        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        File.WriteAllBytes(projekt, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROJEKT.TabSplit.sql"))
            If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(projekt, statement)
        Next
        Return folder
    End Function

    ''' <summary>A new file in the test folder.</summary>
    Friend Function NewFile(name As String) As String
        Return Path.Combine(Directory.CreateDirectory(Path.Combine(IniFolder, Path.GetRandomFileName())).FullName, name)
    End Function
End Module
