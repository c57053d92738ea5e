' Dialog asking whether to create estimates by DIN and by LB; OK copies both checkbox states into
' the Out_ fields, while cancelling leaves them False.
Option Explicit On
Option Strict On

Public Class frmSirADosOptions
    Public OKPressed As Boolean = False

    Public Out_bNachDIN As Boolean = False
    Public Out_bNachLB As Boolean = False


    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        OKPressed = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Both outputs mirror the checkboxes exactly, whether checked or unchecked.
        Out_bNachDIN = ckbKGSchaetzungErstellen.Checked
        Out_bNachLB = ckbLBSchaetzungErstellen.Checked

        ' OKPressed starts False and only OK sets it True.
        OKPressed = True

        Me.Close()
    End Sub

    Private Sub frmSirADosOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call TransForm(Me, Nothing)
    End Sub
End Class
