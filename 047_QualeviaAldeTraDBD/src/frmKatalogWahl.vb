''' <summary>
''' Dialog that closes on either button and records in OkPressed whether the OK button closed it.
''' </summary>
Public Class frmKatalogWahl

  Friend OkPressed As Boolean = False

  Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
    OkPressed = True
    Me.Close()
  End Sub

  Private Sub ButtonAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAbbruch.Click
    Me.Close()
  End Sub

End Class
