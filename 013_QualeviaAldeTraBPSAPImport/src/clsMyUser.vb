''' <summary>
''' Stellt alle relevanten Informationen über ein NT-Netz-System-Benutzer zur Verfügung. Implementiert kein LogOn.
''' </summary>
''' <remarks></remarks>
Public Class clsMyUser

    ''' <summary>
    ''' Ein eingeloggter VAX-user (ohne Domäne)
    ''' </summary>
    Public Function UserName() As String
        ' Strips the "DOMAIN\" prefix. Without a backslash, IndexOf gives -1, so the whole
        ' name is returned.
        Dim sName As String = My.User.Name
        Return sName.Substring(sName.IndexOf("\") + 1)
    End Function

End Class
