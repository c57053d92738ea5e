''' <summary>
''' Clicking cmdEnde only raises Abbruch; any closing or cleanup is left to subscribers.
''' </summary>
Public Class frmAllgMeter

    Public Event Abbruch()

    Private Sub cmdEnde_Click(sender As System.Object, e As System.EventArgs) Handles cmdEnde.Click
        RaiseEvent Abbruch()
    End Sub

End Class
