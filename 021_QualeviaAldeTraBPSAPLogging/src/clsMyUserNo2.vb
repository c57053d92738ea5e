' Returns the current Windows account name with any prefix up to the first backslash removed.
Imports System.Security.Principal

Public Class clsMyUserNo2
    Public Function GetUserName() As String
        Dim sUser As String = New WindowsPrincipal(WindowsIdentity.GetCurrent()).Identity.Name
        Dim sUserName As String = sUser.Substring(sUser.IndexOf("\") + 1)
        Return sUserName
    End Function
End Class
