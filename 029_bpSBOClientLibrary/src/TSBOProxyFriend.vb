Imports System.ServiceModel
Imports bp_SBOClientLibrary.SBOServiceDienst

''' <summary>
''' The service logic behind TSBOProxy: one STLB-Bau SBO session, the GUI address and the callback
''' address that the GUI navigates to when the user takes texts over, the data calls and the last
''' message the service sent. Without an offline server address it talks to the online service that
''' the setting SBOServiceUrl names.
''' </summary>
Friend Class TSBOProxyFriend

    ''' <summary>
    ''' The most important message of the last call: an error before a warning before an
    ''' information.
    ''' </summary>
    Friend Class TSBOLastError
        Friend Enum TSBOMessageType
            TError
            TWarning
            TInformation
        End Enum

        Public Property MessageTyp As TSBOMessageType
        Public Property MessageText As String
    End Class

    Private _User As String
    Private _Password As String
    Private _ServiceUrl As String = ""
    Private _Service As SBOServiceSoapClient
    Private _SessionID As Guid = Guid.Empty

    Public Sub New(AUser As String, APassword As String)
        _User = AUser
        _Password = APassword
    End Sub

    ''' <summary>
    ''' The address the GUI navigates to on a takeover. The window catches the navigation, so the
    ''' address is never loaded.
    ''' </summary>
    Public ReadOnly Property CallBackUrl As String = "http://localhost/bp_SBOClientLibrary/callback"

    Public Property GuiUrl As String = ""

    Public Property LastError As TSBOLastError

    Public ReadOnly Property SessionID As Guid
        Get
            Return _SessionID
        End Get
    End Property

    Public ReadOnly Property Service As SBOServiceSoapClient
        Get
            If _Service Is Nothing Then
                Dim LAddress As String = If(IsOnlineService(), My.Settings.SBOServiceUrl, _ServiceUrl)
                Dim LBinding As New BasicHttpBinding(If(LAddress.StartsWith("https", StringComparison.OrdinalIgnoreCase), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))
                LBinding.MaxReceivedMessageSize = Integer.MaxValue
                _Service = New SBOServiceSoapClient(LBinding, New EndpointAddress(LAddress))
            End If
            Return _Service
        End Get
    End Property

    Public Function IsOnlineService() As Boolean
        Return String.IsNullOrEmpty(_ServiceUrl)
    End Function

    Public Sub SetServiceUrl(AUrl As String)
        _ServiceUrl = If(AUrl, "")
        _Service = Nothing
    End Sub

    Public Sub SetLoginData(AUser As String, APassword As String)
        _User = AUser
        _Password = APassword
    End Sub

    ''' <summary>
    ''' Runs a service call on a pool thread: the WCF client must not wait on the UI thread that
    ''' its own I/O completions are posted to (the GUI calls the service from its events).
    ''' </summary>
    Private Shared Function Run(Of T)(ACall As Func(Of T)) As T
        Return Task.Run(ACall).GetAwaiter().GetResult()
    End Function

    ''' <summary>
    ''' Keeps the most important message in LastError and tells whether there was no error.
    ''' </summary>
    Private Function Check(AMessages As SBOAPIMessage()) As Boolean
        LastError = Nothing
        If AMessages Is Nothing OrElse AMessages.Length = 0 Then Return True
        Dim LMessage As SBOAPIMessage = If(AMessages.FirstOrDefault(Function(m) TypeOf m Is SBOAPIError),
                                           If(AMessages.FirstOrDefault(Function(m) TypeOf m Is SBOAPIWarning), AMessages(0)))
        LastError = New TSBOLastError With {.MessageText = LMessage.Message,
            .MessageTyp = If(TypeOf LMessage Is SBOAPIError, TSBOLastError.TSBOMessageType.TError,
                          If(TypeOf LMessage Is SBOAPIWarning, TSBOLastError.TSBOMessageType.TWarning, TSBOLastError.TSBOMessageType.TInformation))}
        Return LastError.MessageTyp <> TSBOLastError.TSBOMessageType.TError
    End Function

    ''' <summary>
    ''' Starts a session in the data language ALanguage (1 German, 2 English). On failure SessionID
    ''' stays empty and LastError tells why.
    ''' </summary>
    Public Function BeginSession(ALanguage As Integer) As Boolean
        _SessionID = Guid.Empty
        Try
            Dim LResult = Run(Function() Service.BeginSession(_User, _Password, New Guid(My.Settings.SBOApplicationId), CType(ALanguage - 1, SBOLanguage)))
            If Check(LResult.Messages) AndAlso LResult.Session IsNot Nothing Then _SessionID = LResult.Session.Id
        Catch ex As Exception
            _Service = Nothing
            LastError = New TSBOLastError With {.MessageTyp = TSBOLastError.TSBOMessageType.TError, .MessageText = ex.Message}
        End Try
        Return _SessionID <> Guid.Empty
    End Function

    Public Function EndSession() As Boolean
        Try
            If Not Check(Run(Function() Service.EndSession(_SessionID)).Messages) Then Return False
            _SessionID = Guid.Empty
            Return True
        Catch ex As Exception
            _Service = Nothing
            Return False
        End Try
    End Function

    Public Function SetCurrentRegion(ARegionID As String) As Boolean
        Return Check(Run(Function() Service.SetCurrentRegion(_SessionID, ARegionID)).Messages)
    End Function

    ''' <summary>
    ''' Prepares the GUI: the group that AData describes, or the start page for an empty
    ''' description. Sets GuiUrl.
    ''' </summary>
    Public Function SetDataGui(AData As TSetDataGuiData) As Boolean
        If Not Check(Run(Function() Service.InitializeGui(_SessionID, CallBackUrl, True)).Messages) Then Return False
        If AData.GroupDescription.ID = 0 Then
            Dim LHome = Run(Function() Service.HomeGui(_SessionID))
            If Not Check(LHome.Messages) Then Return False
            GuiUrl = LHome.GuiUrl
        Else
            Dim LDescription = AData.GroupDescription.ToSBOGroupDescription()
            Dim LResult = Run(Function() Service.SetDataGui(_SessionID, LDescription))
            If Not Check(LResult.Messages) Then Return False
            GuiUrl = LResult.GuiUrl
        End If
        Return Not String.IsNullOrEmpty(GuiUrl)
    End Function

    ''' <summary>
    ''' Shows the GUI modally. True when it closed with OK (a takeover in edit mode).
    ''' </summary>
    Public Function SetDataAndShowGUI(AData As TSetDataGuiData) As Boolean
        Using LForm As New TfrmGUI(Me, AData)
            Return LForm.ShowDialog() = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' The groups the user took over in the GUI.
    ''' </summary>
    Public Function GetData(ByRef AData As TGetDataData) As Boolean
        Dim LResult = Run(Function() Service.GetData(_SessionID))
        If Not Check(LResult.Messages) OrElse LResult.Groups Is Nothing Then Return False
        AData = New TGetDataData(LResult)
        Return True
    End Function

    ''' <summary>
    ''' Computes the groups that AInput describes (with completion, if asked): texts, prices and
    ''' flags of each.
    ''' </summary>
    Public Function BatchCompute(AInput As TBatchComputeInputData, ByRef AOutput As TBatchComputeOutputData) As Boolean
        Dim LDescriptions = AInput.GroupDescriptionsToSBOGroupDescriptions()
        Dim LResult = Run(Function() Service.BatchCompute(_SessionID, LDescriptions, AInput.WithCompletion))
        If Not Check(LResult.Messages) OrElse LResult.Groups Is Nothing Then Return False
        AOutput = New TBatchComputeOutputData(LResult)
        Return True
    End Function

End Class
