Imports System.IO
Imports Qualevia.Allgemein.DB

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The sample databases of the quantity example (Beispieldaten.sql), made anew for each test: the LV
''' and estimate files in a folder of their own, PROJEKT.BP3DB in the PROJEKT folder of the AldeTra.INI
''' beside the tests.
''' </summary>
Friend Class SampleData
    Friend ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Friend ReadOnly Projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"

    Friend Sub New()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim database As String = ""
        For Each line As String In File.ReadAllLines(Path.Combine(bin, "Beispieldaten.sql"))
            Dim words As String() = line.Split(" "c)
            If line.StartsWith("-- ") AndAlso words.Length > 2 AndAlso words(2).EndsWith(".sql") Then
                database = If(words(1) = "PROJEKT.BP3DB", Projekt, Path.Combine(Folder, words(1)))
                File.WriteAllBytes(database, New Byte() {})
                For Each schema As String In words.Skip(2)
                    For Each statement As String In File.ReadAllLines(Path.Combine(bin, schema))
                        If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
                    Next
                Next
            ElseIf line <> "" AndAlso Not line.StartsWith("--") Then
                BPDBEngine.SetUpNonSELECT(database, line)
            End If
        Next
    End Sub

    ''' <summary>Beispiel.BP3LV: LV item 1 (four lines, addresses 1 to 4) and item 3 (address 9).</summary>
    Friend ReadOnly Property LV As String
        Get
            Return Path.Combine(Folder, "Beispiel.BP3LV")
        End Get
    End Property

    ''' <summary>Beispiel.BP3KS: estimate 7 with item 1 and parameter 4 measured, item 2 not; item 3 of estimate 8.</summary>
    Friend ReadOnly Property KS As String
        Get
            Return Path.Combine(Folder, "Beispiel.BP3KS")
        End Get
    End Property

    ''' <summary>Ziel.BP3LV: project 2's LV, item 5 with one line of 0.04, rounded to one place.</summary>
    Friend ReadOnly Property Ziel As String
        Get
            Return Path.Combine(Folder, "Ziel.BP3LV")
        End Get
    End Property

    Friend Shared Function Rows(database As String, sql As String) As List(Of Hashtable)
        Return BPDBEngine.SetUpSELECT(database, sql)
    End Function
End Class
