Imports System.ServiceModel
Imports bp_BELNOROBimClientLibraryV2
Imports bp_DBDBimClientLibraryV2.BIMServiceDienst

''' <summary>
''' The service logic behind TBIMProxy: one DBD-BIM session, the GUI address and the callback
''' address that the GUI navigates to when the user takes an element over, and the loaders that
''' fill TBPBIMGetData. Without an offline server address it talks to the online service that the
''' setting BIMServiceUrl names.
''' </summary>
Friend Class TBIMProxyFriend

    Private _User As String
    Private _Password As String
    Private _ServiceUrl As String = ""
    Private _Service As BIMServiceSoapClient
    Private _SessionID As Guid = Guid.Empty

    Public Sub New(AUser As String, APassword As String)
        _User = AUser
        _Password = APassword
    End Sub

    ''' <summary>
    ''' The address the GUI navigates to on a takeover. The window catches the navigation, so the
    ''' address is never loaded.
    ''' </summary>
    Public ReadOnly Property CallBackUrl As String = "http://localhost/bp_DBDBIMClientLibrary/callback"

    Public Property GuiUrl As String = ""

    Public ReadOnly Property SessionID As Guid
        Get
            Return _SessionID
        End Get
    End Property

    ''' <summary>
    ''' True while the online service is used, False with an offline server address.
    ''' </summary>
    Public ReadOnly Property Online As Boolean
        Get
            Return String.IsNullOrEmpty(_ServiceUrl)
        End Get
    End Property

    Public ReadOnly Property Service As BIMServiceSoapClient
        Get
            If _Service Is Nothing Then
                Dim LAddress As String = If(Online, My.Settings.BIMServiceUrl, _ServiceUrl)
                Dim LBinding As New BasicHttpBinding(If(LAddress.StartsWith("https", StringComparison.OrdinalIgnoreCase), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))
                LBinding.MaxReceivedMessageSize = Integer.MaxValue
                _Service = New BIMServiceSoapClient(LBinding, New EndpointAddress(LAddress))
            End If
            Return _Service
        End Get
    End Property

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
    ''' True when none of the messages is an error.
    ''' </summary>
    Private Shared Function NoError(AMessages As BIMAPIMessage()) As Boolean
        Return AMessages Is Nothing OrElse Not AMessages.Any(Function(m) TypeOf m Is BIMAPIError)
    End Function

    ''' <summary>
    ''' Starts a session in the data language ALanguage (1-based position in the service's list of
    ''' data languages). On failure SessionID stays empty.
    ''' </summary>
    Public Function BeginSession(ALanguage As Integer) As Boolean
        _SessionID = Guid.Empty
        Try
            Dim LApplicationId As New Guid(My.Settings.BIMApplicationId)
            Dim LLanguages = Run(Function() Service.GetDataLanguages(LApplicationId)).LanguageInfos
            Dim LLanguage As String = ""
            If LLanguages IsNot Nothing AndAlso ALanguage >= 1 AndAlso ALanguage <= LLanguages.Length Then LLanguage = LLanguages(ALanguage - 1).LanguageCode
            Dim LResult = Run(Function() Service.BeginSession(_User, _Password, LApplicationId, LLanguage))
            If NoError(LResult.Messages) Then _SessionID = LResult.SessionId
        Catch ex As Exception
            _Service = Nothing
        End Try
        Return _SessionID <> Guid.Empty
    End Function

    Public Function EndSession() As Boolean
        Try
            Dim LResult = Run(Function() Service.EndSession(_SessionID))
            If Not NoError(LResult.Messages) Then Return False
            _SessionID = Guid.Empty
            Return True
        Catch ex As Exception
            _Service = Nothing
            Return False
        End Try
    End Function

    Public Function SetCurrentRegion(ARegionID As String) As Boolean
        Return NoError(Run(Function() Service.SetCurrentRegion(_SessionID, ARegionID)).Messages)
    End Function

    Public Function GetCurrentRegion() As String
        Dim LResult = Run(Function() Service.GetCurrentRegion(_SessionID))
        Return If(NoError(LResult.Messages), LResult.RegionId, String.Empty)
    End Function

    ''' <summary>
    ''' Prepares the GUI for the session: the start page, or the element ABIMKey. Sets GuiUrl.
    ''' </summary>
    Public Function SetBimKeyGui(ABIMKey As String) As Boolean
        If Not NoError(Run(Function() Service.InitializeGui(_SessionID, CallBackUrl, True)).Messages) Then Return False
        Dim LMessages As BIMAPIMessage()
        If String.IsNullOrEmpty(ABIMKey) Then
            Dim LResult = Run(Function() Service.PresetGuiHome(_SessionID))
            LMessages = LResult.Messages
            GuiUrl = LResult.GuiUrl
        Else
            Dim LResult = Run(Function() Service.PresetGuiBIMKey(_SessionID, ABIMKey))
            LMessages = LResult.Messages
            GuiUrl = LResult.GuiUrl
        End If
        Return NoError(LMessages) AndAlso Not String.IsNullOrEmpty(GuiUrl)
    End Function

    Public Function SetBIMKeyAndShowGUI(ABIMKey As String) As Boolean
        Dim LData As New TBPBIMSetData
        LData.BIMKey = ABIMKey
        LData.Edit = True
        Return OpenGUI(LData)
    End Function

    ''' <summary>
    ''' Shows the GUI modally. True when it closed with OK (a takeover in edit mode).
    ''' </summary>
    Public Function OpenGUI(AData As TBPBIMSetData) As Boolean
        Using LForm As New TfrmGUI(Me, AData)
            Return LForm.ShowDialog() = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' The data of the element that the user took over last in the GUI.
    ''' </summary>
    Public Function GetData(ByRef AData As TBPBIMGetData) As Boolean
        Dim LResult = Run(Function() Service.GetCurrentBIMKey(_SessionID))
        If Not NoError(LResult.Messages) OrElse String.IsNullOrEmpty(LResult.BIMKey) Then Return False
        Return GetData(LResult.BIMKey, AData)
    End Function

    ''' <summary>
    ''' A TBPBIMGetData for ABimKey whose parts load from the service when first read.
    ''' </summary>
    Public Function GetData(ABimKey As String, ByRef AData As TBPBIMGetData) As Boolean
        If String.IsNullOrEmpty(ABimKey) Then Return False
        AData = New TBPBIMGetData
        AData.BIMKey = ABimKey
        AData.OnGetTaxonomies = AddressOf LoadTaxonomies
        AData.OnGetElementDescription = AddressOf LoadElementDescription
        AData.OnGetElementDetailPricing = AddressOf LoadElementDetailPricing
        AData.OnGetDINSpecFeatureSet = AddressOf LoadDINSpecFeatureSet
        AData.OnGetRegionID = AddressOf LoadRegionID
        Return True
    End Function

    Private Function LoadTaxonomies(ABimKey As String, ByRef ATaxonomies As List(Of IBPBIMTaxonomy)) As Boolean
        Dim LResult = Run(Function() Service.GetBIMElementTaxonomies(_SessionID, ABimKey))
        If Not NoError(LResult.Messages) Then Return False
        ATaxonomies = New List(Of IBPBIMTaxonomy)
        For Each LItem In If(LResult.Taxonomies, {})
            ATaxonomies.Add(New TBPBIMTaxonomy(LItem))
        Next
        Return True
    End Function

    Private Function LoadElementDescription(ABimKey As String, ByRef AElementDescription As IBPBIMElementDescription) As Boolean
        Dim LResult = Run(Function() Service.GetBIMElementDescription(_SessionID, ABimKey))
        If Not NoError(LResult.Messages) OrElse LResult.ElementDescription Is Nothing Then Return False
        AElementDescription = New TBPBIMElementDescription(LResult.ElementDescription)
        Return True
    End Function

    ''' <summary>
    ''' An error message means the prices are not licensed, a warning that they are not of the
    ''' current catalogue version.
    ''' </summary>
    Private Function LoadElementDetailPricing(ABimKey As String, ByRef AIsLicenced As Boolean, ByRef AValidVersion As Boolean, ByRef AElementDetailPricing As IBPBIMElementDetailPricing) As Boolean
        Dim LResult = Run(Function() Service.GetBIMElementWorkItemsPricing(_SessionID, ABimKey))
        AIsLicenced = NoError(LResult.Messages)
        AValidVersion = LResult.Messages Is Nothing OrElse Not LResult.Messages.Any(Function(m) TypeOf m Is BIMAPIWarning)
        If Not AIsLicenced OrElse LResult.ElementDetail Is Nothing Then Return False
        AElementDetailPricing = New TBPBIMElementDetailPricing(LResult.ElementDetail)
        Return True
    End Function

    Private Function LoadDINSpecFeatureSet(ABimKey As String, ByRef AFeatureSet As IBPDINSPECFeatureSet) As Boolean
        Dim LResult = Run(Function() Service.GetDINSPECFeatures(_SessionID, ABimKey))
        If Not NoError(LResult.Messages) OrElse LResult.FeatureSet Is Nothing Then Return False
        AFeatureSet = New TBPDINSPECFeatureSet(LResult.FeatureSet)
        Return True
    End Function

    Private Function LoadRegionID(ByRef ARegionID As String) As Boolean
        ARegionID = GetCurrentRegion()
        Return Not String.IsNullOrEmpty(ARegionID)
    End Function

    Public Function IsBIMKeyUpdateAvailable(ABIMKey As String) As Boolean
        Dim LResult = Run(Function() Service.IsBIMKeyUpdateAvailable(_SessionID, ABIMKey))
        Return NoError(LResult.Messages) AndAlso LResult.IsUpdateAvailable
    End Function

    ''' <summary>
    ''' Updates ABIMKey to the current catalogue. The service's warnings go to AData.Warnings; with
    ''' DoAsk they are shown first, and Abbruch there keeps the old key (Break).
    ''' </summary>
    Public Function UpdateBIMKey(ABIMKey As String, AData As TBPBIMUpdateBIMKeyData) As Boolean
        Dim LResult = Run(Function() Service.UpdateBIMKey(_SessionID, ABIMKey))
        AData.ListofWarnings.Clear()
        For Each LMessage In If(LResult.Messages, {})
            If TypeOf LMessage Is BIMAPIWarning Then AData.ListofWarnings.Add(LMessage.Message)
        Next
        If Not NoError(LResult.Messages) Then Return False
        If AData.DoAsk AndAlso AData.ListofWarnings.Count > 0 Then
            Using LForm As New frmUpdateWarnings
                LForm.ListBox1.Items.AddRange(AData.Warnings)
                AData.Break = LForm.ShowDialog() <> DialogResult.OK
                AData.DoAsk = Not LForm.CheckBox2.Checked
            End Using
            If AData.Break Then Return False
        End If
        AData.UpdatedBIMKey = LResult.BIMKey
        AData.BIMKeyUpdated = LResult.BIMKeyUpdated
        Return True
    End Function

End Class
