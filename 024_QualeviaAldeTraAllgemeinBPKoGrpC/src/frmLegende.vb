''' <summary>
''' Legend of the colours in the wizard's detail grid: the fixed column shows a row's edit mark (new,
''' changed, marked for deletion), the lock colour marks cells that cannot be edited. frmMain shows
''' it beside itself and disposes of it when it closes.
''' </summary>
Public Class frmLegende
    Inherits Form

    Public Sub New()
        Text = "Legende"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        ClientSize = New Size(220, 104)
        AddEntry(0, Color.Green, "Neu eingefügt")
        AddEntry(1, Color.Yellow, "Geändert")
        AddEntry(2, Color.Red, "Zum Löschen markiert")
        AddEntry(3, sperrFarbeFlex, "Nicht änderbar")
    End Sub

    Private Sub AddEntry(parIndex As Integer, parFarbe As Color, parText As String)
        Controls.Add(New Label With {.BackColor = parFarbe, .BorderStyle = BorderStyle.FixedSingle, .Bounds = New Rectangle(8, 8 + parIndex * 24, 25, 18)})
        Controls.Add(New Label With {.Name = "lblLegende" & parIndex, .Text = parText, .Bounds = New Rectangle(40, 8 + parIndex * 24, 172, 18)})
    End Sub

    Private Sub frmLegende_Load(sender As Object, e As EventArgs) Handles Me.Load
        TransForm(Me, Nothing)
    End Sub
End Class
