' Progress form whose cancel menu item sets a flag that callers poll through Aborted; a mouse-down
' on the logo opens that context menu at the click point.
Imports System.Windows.Forms

Public Class frmProgress
    Private mvarAborted As Boolean = False
    ReadOnly Property Aborted As Boolean
        Get
            Aborted = mvarAborted
        End Get
    End Property

    Private Sub AktionAbbrechenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AktionAbbrechenToolStripMenuItem.Click
        mvarAborted = True
    End Sub

    Private Sub pboxQualeviaLogo_MouseDown1(sender As Object, e As MouseEventArgs) Handles pboxQualeviaLogo.MouseDown
        ContextMenuStrip1.Show(Me, e.X, e.Y)
    End Sub
End Class
