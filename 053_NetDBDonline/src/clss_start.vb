''' <summary>
''' Entry class of the online text dialog for the host: it carries the login and the GAEB text in
''' and out, and shows FormDBDBrowser. Start returns True when the user confirmed the editor; then
''' DBD_OutTextString holds the GAEB text, otherwise ReturnString tells why not.
''' </summary>
<ComClass()>
Public Class clss_start

    Public Property DBD_UserName As String = ""
    Public Property DBD_UserPassWD As String = ""
    Public Property DBD_ApplID As String = ""
    Public Property DBD_ForceLogin As String = "No"
    Public Property DBD_InTextString As String = ""
    Public Property DBD_OutTextString As String = ""
    Public Property sOKExitUrl As String = ""
    Public Property sCancelExitUrl As String = ""
    Public Property ReturnString As String = ""

    Public Function Start() As Boolean
        Using frm As New FormDBDBrowser(Me)
            Dim result As DialogResult = frm.ShowDialog()
            ReturnString = frm.ReturnString
            Return result = DialogResult.OK
        End Using
    End Function

End Class
