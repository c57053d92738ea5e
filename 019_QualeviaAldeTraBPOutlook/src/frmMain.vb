' Dialog that lists folder paths with checkboxes. OK joins the checked paths into ResultStr and
' Cancel clears it, and the caller reads ResultStr after ShowDialog returns.
Imports System.Windows.Forms
Public Class frmMain

    Private mvarResultStr As String = ""

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim liItem As ListViewItem
        Dim strCheck As String = ""

        For Each liItem In LiView.CheckedItems
            ' Each path is followed by "|", so checking "A" and "B" gives "A|B|" with a trailing
            ' separator.
            strCheck = strCheck & liItem.SubItems.Item(0).Text.ToString & "|"
        Next

        mvarResultStr = strCheck

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Closing through the title bar skips this, and ResultStr keeps its initial empty string.
        mvarResultStr = ""
        Me.Close()

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Translates the form's captions when it loads.
        ModAllgTranNet.TransForm(Me, Nothing)

    End Sub

    Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' TopMost keeps the dialog in front of other windows while the user picks.
        Me.TopMost = True
        Me.LiView.Focus()

    End Sub


    Private Sub LiView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LiView.Click

    End Sub


    Private Sub LiView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LiView.ColumnClick

    End Sub

    Public ReadOnly Property ResultStr() As String
        Get
            ResultStr = mvarResultStr
        End Get
    End Property
End Class
