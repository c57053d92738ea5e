''' <summary>
''' Progress window that lets the user ask for a cancel from a logo context menu. The running action
''' polls Aborted, and the flag stays true once it has been set.
''' </summary>
Public Class frmProgress

    Private mvarAborted As Boolean = False

    ''' <summary>
    ''' True, wenn Aktion gestoppt werden soll
    ''' </summary>
    ReadOnly Property Aborted() As Boolean
        Get
            Aborted = mvarAborted
        End Get
    End Property


    Private Sub AktionAbbrechenToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles AktionAbbrechenToolStripMenuItem.Click
        mvarAborted = True
    End Sub

    Private Sub pboxQualeviaLogo_MouseDown1(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pboxQualeviaLogo.MouseDown
        ' Any mouse button on the logo opens the menu.
        ContextMenuStrip1.Show(Me, e.X, e.Y)

    End Sub
End Class
