Imports System.Runtime.Serialization

''' <summary>
''' NOCH KEIN ZUGRIFF. WIRD ERST VERWENDET, WENN IMPLEMENTIERUNG IN OEBS ASP-V3 FERTIG IST
''' </summary>
<DataContract()>
Friend Class AdeApiResultSessionData
    Inherits AdeApiResult

    ''' <summary>
    ''' The reply's "ApiSession" key fills ApiSessionId, and "RequestedIEVersion" fills
    ''' RequestedIeMode.
    ''' </summary>
    <DataMember(Name:="ApiSession")>
    Public Property ApiSessionId As String = String.Empty

    <DataMember(Name:="RequestedIEVersion")>
    Public Property RequestedIeMode As Integer()

    Public Overrides Function toString(
                               ) As String

        ' Example: "SessionId: abc, Version=...", with the base text following.
        Return String.Format(
            "SessionId: {0}, {1}",
            ApiSessionId,
            MyBase.toString())
    End Function
End Class
