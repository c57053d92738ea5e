' Dialog for a chosen import file. Cancel and Import both only close the form. The text button
' opens the file whose path the caller put in sPfadDateiName with the program the shell associates
' with it.
Imports System.Windows.Forms

Public Class frmWhatYouWant
    ''' <summary>
    ''' Must be set before cmdText is clicked. It is used as the shell target as given.
    ''' </summary>
    Public sPfadDateiName As String

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same as Cancel and only closes the form.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Me.Close()
    End Sub

    Private Sub cmdText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdText.Click
        Dim p As New Process()
        Try
            ' Öffnet die Importdatei mit der zugeordneten Anwendung.
            p.StartInfo.UseShellExecute = True
            p.StartInfo.FileName = sPfadDateiName
            p.Start()

        Catch ex As Exception
            ' Fehlermeldung wenn Datei nicht angezeigt werden kann.
            MsgBox("Datei kann nicht angezeigt werden! Fehler: " & ex.Message)
        End Try

    End Sub
End Class
