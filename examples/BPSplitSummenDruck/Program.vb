' Example host of 025_QualeviaAldeTraBPSplitSummenDruc: shows the split totals of a project, as the cost
' planning does after adding up its estimates per split. The totals of a project without any are written
' first from its splits (those of the SplitImport example), with values made up for the example.
' Usage: BPSplitSummenDruck.Example.exe <project id>
Imports System.Windows.Forms
Imports Qualevia.Allgemein.DB

Module Program
    Function Main(args As String()) As Integer
        Dim projektID As Integer = CInt(args(0))
        Dim summe As New cBaseTabSplitSummen
        If BPDBEngine.GetObjectResultColl(summe.FullDatabaseName, GetType(cBaseTabSplitSummen), "ProjektID = " & projektID, "ID").Count = 0 Then
            For Each split As cBaseTabSplit In BPDBEngine.GetObjectResultColl(summe.FullDatabaseName, GetType(cBaseTabSplit), "ProjektId = " & projektID, "Id")
                Dim row As New cBaseTabSplitSummen With {.ProjektID = projektID, .TabSplitID = split.Id, .SplitNrGes = split.HierNrGes, .SplitBez = split.Bezeichnung,
                    .Stufe = CShort(split.StrukHKZ), .WertLV = 1000 * split.Id, .WertRP = 1100 * split.Id, .WertLA = 1200 * split.Id, .Aktualisierung = Now}
                row.Speichern()
            Next
        End If
        Application.Run(New Qualevia.AldeTra.BPSplitSummenDruck.frmSplitSummen With {.ProjektID = projektID})
        Return 0
    End Function
End Module
