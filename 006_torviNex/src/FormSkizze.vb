''' <summary>
''' Shows the sketch of an element (its Datei1) in a window of its own.
''' </summary>
Public Class FormSkizze

    ''' <summary>
    ''' A bare file name is looked up in the ELESKIZZEN folder, as PictureBoxSkizze does.
    ''' </summary>
    Public Sub LoadSkizze(ByVal datei As String)
        Text = datei
        PictureBoxSkizze1.SkizzenDatei = datei
    End Sub

    Private Sub FormSkizze_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
    End Sub
End Class
