' A COM-visible facade whose public members other than Dispose forward to a TBIMProxyFriend that
' is built lazily from the stored user and password. The friend is created on the first access to
' ProxyFriend. Credentials given to the constructor therefore apply only if they are present at
' that first access. A successful EndSession discards the friend, so the next call builds a fresh
' one from the same stored fields. All session state lives in the friend, not in this class.
Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports System.Runtime.Remoting.RemotingException
Imports System.Runtime.Remoting
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Windows.Forms
Imports System.ServiceModel
Imports Microsoft.VisualBasic.CallType
Imports bp_DBDBimClientLibraryV2.TBPBIMGetData

<ComClass(TBIMProxy.ClassId, TBIMProxy.InterfaceId, TBIMProxy.EventsId)>
Public Class TBIMProxy : Implements IDisposable

    ''' <summary>
    ''' These three GUIDs fix the COM class, interface and event identities that registered clients
    ''' bind to, so they must stay stable across builds.
    ''' </summary>
    Public Const ClassId As String = "6D0CD076-148E-43F5-8C5A-D0D6FBF4248A"
    Public Const InterfaceId As String = "E947F529-F7C8-4963-A7D9-44690CBA7756"
    Public Const EventsId As String = "A91A4179-639F-4E61-8D66-92912CE420E6"

    Private _ProxyFriend As TBIMProxyFriend
    ''' <summary>
    ''' Lazy creation: the friend takes whatever User and Password hold at first access. With the
    ''' parameterless constructor both are Nothing, and SetLoginData is then the only way to supply
    ''' credentials.
    ''' </summary>
    Private ReadOnly Property ProxyFriend As TBIMProxyFriend
        Get
            If IsNothing(_ProxyFriend) Then
                _ProxyFriend = New TBIMProxyFriend(User, Password)
            End If
            Return _ProxyFriend
        End Get
    End Property
    Private _User As String
    Private Property User As String
        Get
            Return _User
        End Get
        Set(value As String)
            _User = value
        End Set
    End Property
    Private _Password As String
    Private Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the backing fields are filled here; the friend is not built until a member first reads
    ''' ProxyFriend.
    ''' </summary>
    Public Sub New(AUser As String, APassword As String)
        _User = AUser
        _Password = APassword
    End Sub

    Public ReadOnly Property CallBackUrl As String
        Get
            Return ProxyFriend.CallBackUrl
        End Get
    End Property
    Public Property GuiUrl As String
        Get
            Return ProxyFriend.GuiUrl
        End Get
        Set(value As String)
            ProxyFriend.GuiUrl = value
        End Set
    End Property
    Public ReadOnly Property SessionID As String
        Get
            Return ProxyFriend.SessionID.ToString
        End Get
    End Property

    Public ReadOnly Property Service As BIMServiceDienst.BIMServiceSoapClient
        Get
            Return ProxyFriend.Service
        End Get
    End Property

    Public Sub SetServiceUrl(AUrl As String)
        ProxyFriend.SetServiceUrl(AUrl)
    End Sub

    ''' <summary>
    ''' Forwards to the friend, creating it first if needed, and does not update _User or _Password.
    ''' After a successful EndSession the rebuilt friend starts again from the constructor's
    ''' credentials.
    ''' </summary>
    Public Sub SetLoginData(AUser As String, APassword As String)
        ProxyFriend.SetLoginData(AUser, APassword)
    End Sub

    Public Function BeginSession(ALanguage As Integer) As Boolean
        Return ProxyFriend.BeginSession(ALanguage)
    End Function

    Public Function EndSession() As Boolean
        Dim LResult = ProxyFriend.EndSession
        ' The friend is dropped only on success; after a failed EndSession the same friend and its
        ' session state remain for a retry.
        If LResult Then _ProxyFriend = Nothing
        Return LResult
    End Function

    Public Function SetCurrentRegion(ARegionID As String) As Boolean

        SetCurrentRegion = ProxyFriend.SetCurrentRegion(ARegionID)

    End Function

    Public Function GetCurrentRegion() As String

        Return ProxyFriend.GetCurrentRegion
    End Function

    Public Function SetBIMKeyAndShowGUI(ABIMKey As String) As Boolean
        Return ProxyFriend.SetBIMKeyAndShowGUI(ABIMKey)
    End Function

    Public Function OpenGUI(AData As TBPBIMSetData) As Boolean
        Return ProxyFriend.OpenGUI(AData)
    End Function

    Public Function GetData(ByRef AData As TBPBIMGetData) As Boolean
        Return ProxyFriend.GetData(AData)
    End Function

    ''' <summary>
    ''' Uses the GetData overload that takes an explicit key, rather than the one used by GetData
    ''' above.
    ''' </summary>
    Public Function GetDataByBimKey(ABimKey As String, ByRef AData As TBPBIMGetData) As Boolean

        GetDataByBimKey = ProxyFriend.GetData(ABimKey, AData)

    End Function

    Public Function IsBIMKeyUpdateAvailable(ABIMKey As String) As Boolean
        Return ProxyFriend.IsBIMKeyUpdateAvailable(ABIMKey)
    End Function
    Public Function UpdateBIMKey(ABIMKey As String, AData As TBPBIMUpdateBIMKeyData) As Boolean
        Return ProxyFriend.UpdateBIMKey(ABIMKey, AData)
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call; no other member reads it, so forwarding calls keep working
    ''' after disposal.
    ''' </summary>
    Private disposedValue As Boolean ' Dient zum Erkennen redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(disposing As Boolean) (weiter oben) ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
