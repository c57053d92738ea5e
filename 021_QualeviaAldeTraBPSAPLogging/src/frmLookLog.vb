''' <summary>
''' Closes on cancel, and on delete passes FlexLogg and the Logdatei_PfadName property unchanged to
''' a new clsPSPLogging's Delete_Logs.
''' </summary>
Public Class frmLookLog
    Public Property Logdatei_PfadName As String

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Dim logging As New clsPSPLogging
        logging.Delete_Logs(FlexLogg, Logdatei_PfadName)
    End Sub

    Private Sub frmLookLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Switching TopMost on and straight off lifts the form above other windows once on load
        ' without pinning it on top.
        TopMost = True
        TopMost = False
    End Sub
End Class
