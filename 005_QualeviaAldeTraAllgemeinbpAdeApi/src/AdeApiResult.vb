Imports System.Runtime.Serialization

''' <summary>
''' Deserialisierung des Rückgabesdatensatzes von AdeApi.bp_Folder.AdeApi
''' </summary>
<DataContract()>
Public Class AdeApiResult
    ''' <summary>
    ''' The reply's "InterfaceVersion" key fills ApiVersion. The property can be renamed, but
    ''' changing Name breaks reading the reply.
    ''' </summary>
    <DataMember(Name:="InterfaceVersion")>
    Property ApiVersion As String

    ''' <summary>
    ''' The reply's "InterfaceBaseUrl" key fills ApiBaseUri.
    ''' </summary>
    <DataMember(Name:="InterfaceBaseUrl")>
    Property ApiBaseUri As Uri

    ''' <summary>
    ''' The DataContract serializer skips constructors and initializers, so a key missing from
    ''' the reply leaves False, Nothing or 0 here, not these defaults.
    ''' </summary>
    <DataMember()>
    Public Property IsSuccess As Boolean = False

    <DataMember()>
    Public Property ResultUri As Uri = Nothing

    ''' <summary>
    ''' The reply key is "Error".
    ''' </summary>
    <DataMember(Name:="Error")>
    Public Property ErrorText As String = String.Empty

    <DataMember()>
    Public Property ErrorCode As Integer = -1

    ''' <summary>
    ''' Displaytitle used by caller to show messages to the user.
    ''' </summary>
    <DataMember()>
    Property DisplayTitle As String

    ''' <summary>
    ''' DisplayMesage used by caller to show messages to the user.
    ''' </summary>
    <DataMember()>
    Property DisplayMessage As String

    ''' <summary>
    ''' Collection of debug messages for diagnostic reasons.
    ''' </summary>
    <DataMember()>
    Public Property DebugHints As String()

    <DataMember()>
    Public Property ServerTimeMs As Integer

    <DataMember()>
    Public Property RunTimeMs As Integer

    Public Overrides Function toString(
                               ) As String

        ' DebugHints of Nothing is written as an empty string, so this never throws on a
        ' missing hint list.
        Return String.Format("Version={0}, BaseUri={1}, IsSuccess={2}, ResultUri={3}, ErrorText={4}, ErrorCode={5}, DisplayTitle={6}, DisplayMessage={7}, DebugHints={8}, ServerTimeMs={9}, RunTimeMs={10}",
                             ApiVersion,
                             ApiBaseUri,
                             IsSuccess,
                             ResultUri,
                             ErrorText,
                             ErrorCode,
                             DisplayTitle,
                             DisplayMessage,
                             If(DebugHints Is Nothing, "", String.Join(", ", DebugHints)),
                             ServerTimeMs,
                             RunTimeMs
                             )
    End Function
End Class
