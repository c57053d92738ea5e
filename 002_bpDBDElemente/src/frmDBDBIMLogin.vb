''' <summary>
''' Login dialog that keeps the entered user name, password and remember choice in private fields
''' and hands them to the caller read-only after it closes. Values are copied only in the OK
''' handler, trimmed, so Abbruch or closing the window leaves UserName and UserPW empty. The
''' checkbox is hidden and checked at Load, so DatenMerken is True whenever OK was used. The toggle
''' button shows the password while hovered and keeps it shown while checked.
''' </summary>
Public Class frmDBDBIMLogin

#Region "Member"
    ''' <summary>
    ''' Starts False, so closing by the title bar instead of a button counts as Abbruch.
    ''' </summary>
    Dim _Ok As Boolean = False

    Dim _UserName As String = ""
    Dim _UserPW As String = ""

    Dim _DatenMerken As Boolean = False
#End Region

#Region "Properties"
    Public ReadOnly Property Ok() As Boolean
        Get
            Return _Ok
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return _UserName
        End Get
    End Property
    Public ReadOnly Property UserPW() As String
        Get
            Return _UserPW
        End Get
    End Property

    Public ReadOnly Property DatenMerken() As Boolean
        Get
            Return _DatenMerken
        End Get
    End Property
#End Region

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        _Ok = False
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _Ok = True
        _UserName = txtBenutzername.Text.Trim
        ' Trim also strips any spaces the user typed at either end of the password.
        _UserPW = txtPasswort.Text.Trim
        _DatenMerken = chkMerken.Checked
        Me.Close()
    End Sub

    Private Sub frmDBDBIMLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        chkMerken.Visible = False
        chkMerken.Checked = True
    End Sub

    Private Sub btnTogglePWvisible_MouseHover(sender As Object, e As EventArgs) Handles btnTogglePWvisible.MouseHover
        ' Hover shows the password only while the button is unchecked; when checked,
        ' CheckedChanged has already shown it, and MouseLeave leaves it shown.
        If btnTogglePWvisible.Checked = False Then
            If txtPasswort.Text.Trim.Length > 0 Then
                btnTogglePWvisible.ImageKey = "imgHidePW"
                ' Assigning an empty string sets the null character, which makes the TextBox show
                ' plain text.
                txtPasswort.PasswordChar = ""
            End If
        End If
    End Sub
    Private Sub btnTogglePWvisible_MouseLeave(sender As Object, e As EventArgs) Handles btnTogglePWvisible.MouseLeave
        If btnTogglePWvisible.Checked = False Then
            btnTogglePWvisible.ImageKey = "imgShowPW"
            txtPasswort.PasswordChar = "*"
        End If
    End Sub
    Private Sub btnTogglePWvisible_CheckedChanged(sender As Object, e As EventArgs) Handles btnTogglePWvisible.CheckedChanged
        If btnTogglePWvisible.Checked = False Then
            btnTogglePWvisible.ImageKey = "imgShowPW"
            txtPasswort.PasswordChar = "*"
        Else
            btnTogglePWvisible.ImageKey = "imgHidePW"
            txtPasswort.PasswordChar = ""
        End If
        txtPasswort.Focus()
    End Sub
End Class
