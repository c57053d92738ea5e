' Example host of 015_QualeviaAllgemeinBPSearchDialogN: a window with a grid of projects and the
' search and replace dialog over it, as the project tree opens it. Each hit moves the grid's cursor
' and is printed with its replacement text; closing the window ends the example.
' Usage: QualeviaAllgemeinBPSearchDialogN.Example.exe
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Qualevia.Allgemein.BPSearchDialogNET

Module Program
    Private ReadOnly Grid As New C1FlexGrid With {.Dock = DockStyle.Fill}
    Private WithEvents Search As New clsBPSearch

    Private Sub Found(info As FoundInfo, noMsg As Boolean) Handles Search.PressedSuchen
        If info Is Nothing Then
            Console.WriteLine("no further hit")
        Else
            Grid.Row = info.FlexRowIdx
            Console.WriteLine("hit in row " & info.FlexRowIdx & ": " & info.OriginalText)
        End If
    End Sub

    Private Sub Replaced(info As FoundInfo) Handles Search.PressedErsetzen
        If info IsNot Nothing Then Grid(info.FlexRowIdx, info.FlexCol) = info.NewText
    End Sub

    Private Sub ReplacedAll(infos As FoundInfo()) Handles Search.PressedAlleErsetzen
        For Each info As FoundInfo In If(infos, {})
            Grid(info.FlexRowIdx, info.FlexCol) = info.NewText
        Next
    End Sub

    <STAThread>
    Function Main() As Integer
        Dim form As New Form With {.Text = "Projekte", .Width = 400, .Height = 300}
        Grid.Cols.Count = 1
        Grid.Cols.Fixed = 0
        Grid.Rows.Count = 1
        Grid.Rows.Fixed = 1
        Grid(0, 0) = "Bezeichnung"
        For Each project As String In {"2024-01 Neubau Schule", "2024-02 Umbau Rathaus", "2025-01 Sporthalle Schule", "2025-02 Kindergarten"}
            Grid.AddItem(project).UserData = project.Substring(0, 7)
        Next
        Grid.Col = 0
        form.Controls.Add(Grid)
        AddHandler form.Shown, Sub() Search.ShowSearchDialog(form, Grid, "", "Schule", "", False, True, True, False, EnumMatchTyp.mtTeil, 0, False)
        Application.Run(form)
        Return 0
    End Function
End Module
