''' <summary>
''' Shows the form, waits ShowForMilliseconds on the UI thread, then closes it.
''' </summary>
Public Class frmSleepDUMMY
    Public Property ShowForMilliseconds As Integer

    Private Sub frmSleepDUMMY_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TextBox1.Focus()
        ' Zero closes at once; -1 would block forever.
        Threading.Thread.Sleep(ShowForMilliseconds)
        Me.Close()
    End Sub
End Class
