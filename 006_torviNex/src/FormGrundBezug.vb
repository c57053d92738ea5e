''' <summary>
''' Asks for the base reference date ("quarter/year") of the catalogue prices: the date that the
''' price changes take for every price without a price date of its own.
''' </summary>
Public Class FormGrundBezug

    Private Sub FormGrundBezug_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
    End Sub
End Class
