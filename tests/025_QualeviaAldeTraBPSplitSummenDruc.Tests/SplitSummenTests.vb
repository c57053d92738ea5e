Imports C1.Win.C1FlexGrid.Classic
Imports Xunit

''' <summary>
''' The split totals viewer shows the TabSplitSummen rows of a project, under one heading per LV,
''' each value in the column whose heading names it.
''' </summary>
Public Class SplitSummenTests

    ''' <summary>
    ''' Must stay declared above projektID: shared fields initialize in textual order, so NewProject
    ''' adds to this list while it is being built. Index 0 is the LV "01" and index 1 is the LV
    ''' "02".
    ''' </summary>
    Private Shared ReadOnly lvIDs As New List(Of Integer)
    ''' <summary>
    ''' Built once, on the class's first use, so both tests read the same project and the same three
    ''' totals.
    ''' </summary>
    Private Shared ReadOnly projektID As Integer = NewProject()

    ''' <summary>A project with two LVs and the split totals that the cost planning wrote for them.</summary>
    Private Shared Function NewProject() As Integer
        ' Saving needs the test ini folder to be set; otherwise the type initializer fails here.
        Assert.NotNull(TestSetup.IniFolder)
        Dim projekt As New cBaseProjekt With {.ProNr = "P-500", .ProBez = "Rathaus"}
        projekt.Speichern()
        For Each lv In {"01 Rohbau", "02 Dach"}
            ' "01 Rohbau" splits into LVNr "01" and LVBezeichnung "Rohbau"; Substring(3) skips the
            ' space.
            Dim header As New cBaseLVHeader With {.ProjektID = projekt.ID, .LVNr = lv.Substring(0, 2), .LVBezeichnung = lv.Substring(3)}
            header.Speichern()
            lvIDs.Add(header.ID)
        Next
        ' Arguments go in the order LV, RP, LA, while the grid shows LV, LA, RP. So 1000, 1100,
        ' 1200 is expected as 1000|1200|1100.
        Summe(projekt.ID, lvIDs(0), 1, "1", "Bauteil A", 1, 1000, 1100, 1200)
        Summe(projekt.ID, lvIDs(0), 2, "1.1", "Keller", 2, 400, 410, 420)
        Summe(projekt.ID, lvIDs(1), 3, "2", "Bauteil B", 1, 70, 80, 90)
        Return projekt.ID
    End Function

    Private Shared Sub Summe(projektID As Integer, lvID As Integer, splitID As Integer, nr As String, bez As String, stufe As Short, lv As Double, rp As Double, la As Double)
        Dim row As New cBaseTabSplitSummen With {.ProjektID = projektID, .LVHeaderID = lvID, .TabSplitID = splitID, .SplitNrGes = nr, .SplitBez = bez,
                                                 .Stufe = stufe, .WertLV = lv, .WertRP = rp, .WertLA = la, .Aktualisierung = Now}
        row.Speichern()
    End Sub

    ''' <summary>The rows of the grid, each as its cells from column 1 to 5.</summary>
    Private Shared Function Shown(lvHeaderIDs As String, ByRef title As String) As List(Of String)
        ' Nothing for sLVHeaderID shows every LV of the project.
        Dim viewer As New frmSplitSummen With {.ProjektID = projektID, .sLVHeaderID = lvHeaderIDs}
        Try
            viewer.Show()
            title = viewer.Text
            Dim grid As C1FlexGridClassic = Dialogs.Named(Of C1FlexGridClassic)(viewer, "C1Flex")
            Dim rows As New List(Of String)
            ' Row 0 holds the column headings.
            For r As Integer = 0 To grid.Rows - 1
                ' Column 0 is left out; empty cells leave adjacent separators, as in
                ' "01|Rohbau|||".
                rows.Add(String.Join("|", Enumerable.Range(1, 5).Select(Function(c) grid.TextMatrix(r, c))))
            Next
            Return rows
        Finally
            ' Closing in Finally closes the form even when the grid lookup or a read fails.
            viewer.Close()
        End Try
    End Function

    <Fact>
    Public Sub EachValueStandsUnderItsHeading()
        Dim title As String = ""
        Dim rows As List(Of String) = Shown(Nothing, title)
        Assert.Equal("Massensplit Summen für Projekt: P-500  Rathaus", title)
        ' Each LV heading row carries only its number and name, and its values stay empty.
        Assert.Equal({"Split-Nummer|Bezeichnung|Wert LV|Wert LA|Wert RP",
                      "01|Rohbau|||",
                      "1|Bauteil A|" & Format(1000, "###,###,###,##0.00") & "|" & Format(1200, "###,###,###,##0.00") & "|" & Format(1100, "###,###,###,##0.00"),
                      "1.1|Keller|" & Format(400, "###,###,###,##0.00") & "|" & Format(420, "###,###,###,##0.00") & "|" & Format(410, "###,###,###,##0.00"),
                      "02|Dach|||",
                      "2|Bauteil B|" & Format(70, "###,###,###,##0.00") & "|" & Format(90, "###,###,###,##0.00") & "|" & Format(80, "###,###,###,##0.00")}, rows)
    End Sub

    <Fact>
    Public Sub OnlyTheLVsAskedForAreShown()
        Dim title As String = ""
        ' Entries that are no numbers are passed over.
        Dim rows As List(Of String) = Shown(" x, " & lvIDs(1), title)
        ' One heading row, the heading of LV "02" and its single total; " x" is skipped.
        Assert.Equal(3, rows.Count)
        Assert.Equal("02|Dach|||", rows(1))
    End Sub
End Class
