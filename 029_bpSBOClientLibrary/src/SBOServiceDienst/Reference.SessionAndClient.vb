' Holds the SOAP contract and client proxy for the remote SBO service, together with a few of its
' XML-serialized types. SBOServiceSoapClient inherits WCF's ClientBase over the SBOServiceSoap
' contract. Each of its operations passes its arguments unchanged to the channel and returns the
' reply object, so every call is one synchronous request and response sent as
' XmlSerializer-formatted SOAP. Most operations take a session Guid. BeginSession instead takes a
' login, password, application id and language, and GetRegions and CheckFavorites take other
' Guids. The data types carry the service's XML namespace, which replies must match in order to
' deserialize, and the types are hidden from COM.
Namespace SBOServiceDienst
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Class SBOSession
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for Id. XmlSerializer fills it through the public Id setter, so reading a
        ''' session from XML also runs RaisePropertyChanged for Id.
        ''' </summary>
        Private idField As System.Guid
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                ' The field is stored before the notification, so a handler that reads Id during
                ' the event sees the new value.
                Me.idField = value
                ' There is no equality check, so every assignment raises the event, including one
                ' that repeats the current value.
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with the hidden PropertyChangedEvent delegate field, which
        ''' RaisePropertyChanged reads directly instead of going through the event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so derived classes can raise notifications for their own properties through
        ''' the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local means that a handler removed on another thread
            ' between the test and the call cannot leave a Nothing delegate to be invoked.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscriber the delegate is Nothing and the method does nothing.
            If (Not (propertyChangedHandler) Is Nothing) Then
                ' Passes the name supplied by the setter, "Id" here, so a listener attached to
                ' several objects can tell which property changed.
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Class SBOAPIInformation
        Inherits SBOAPIMessage
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Class SBOAPIWarning
        Inherits SBOAPIMessage
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Class SBOAPIError
        Inherits SBOAPIMessage
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Enum SBOLanguage
        
        '''<remarks/>
        deu
        
        '''<remarks/>
        eng
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Enum SBOComplementPropertyType
        
        '''<remarks/>
        bidder
        
        '''<remarks/>
        planner
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
    Public Enum SBORegionType
        
        '''<remarks/>
        Country
        
        '''<remarks/>
        State
        
        '''<remarks/>
        Region
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.ServiceContractAttribute([Namespace]:="http://fdata.de/SBOService/V2", ConfigurationName:="SBOServiceDienst.SBOServiceSoap")>  _
    Friend Interface SBOServiceSoap
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/BeginSession", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function BeginSession(ByVal login As String, ByVal password As String, ByVal applicationId As System.Guid, ByVal dataLanguage As SBOLanguage) As SBOBeginSessionResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/EndSession", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function EndSession(ByVal sessionId As System.Guid) As SBOEndSessionResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/InitializeGui", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InitializeGui(ByVal sessionId As System.Guid, ByVal callbackUrl As String, ByVal navigateCallback As Boolean) As SBOInitializeGuiResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/GetData", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetData(ByVal sessionId As System.Guid) As SBOGetDataResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/HomeGui", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function HomeGui(ByVal sessionId As System.Guid) As SBOHomeGuiResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/SetDataGui", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SetDataGui(ByVal sessionId As System.Guid, ByVal groupDescription As SBOGroupDescription) As SBOSetDataGuiResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/BatchCompute", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function BatchCompute(ByVal sessionId As System.Guid, ByVal groupDescriptions As SBOGroupDescription(), ByVal withCompletion As Boolean) As SBOBatchComputeResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/BatchCheck", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function BatchCheck(ByVal sessionId As System.Guid, ByVal groupDescriptions As SBOGroupDescription()) As SBOBatchCheckResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/ShopGui", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ShopGui(ByVal sessionId As System.Guid) As SBOShopGuiResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/GetRegions", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetRegions(ByVal applicationId As System.Guid) As SBOGetRegionsResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/GetCurrentRegion", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetCurrentRegion(ByVal sessionId As System.Guid) As SBOGetCurrentRegionResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/SetCurrentRegion", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SetCurrentRegion(ByVal sessionId As System.Guid, ByVal regionId As String) As SBOSetCurrentRegionResult
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/SBOService/V2/CheckFavorites", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CheckFavorites(ByVal userId As System.Guid, ByVal securityId As System.Guid) As SBOCheckFavoritesResult
    End Interface
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class SBOServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of SBOServiceDienst.SBOServiceSoap)
        Implements SBOServiceDienst.SBOServiceSoap
        
        ''' <summary>
        ''' Takes the binding and address from the application configuration, looking up the
        ''' endpoint by the contract name SBOServiceDienst.SBOServiceSoap. Without such an entry,
        ''' construction fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks one endpoint element by name, which is needed when the configuration holds several
        ''' endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the configured binding and behaviours but replaces the address with the given URI
        ''' string, for example to reach another server with the same settings.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Works like the string overload, but an EndpointAddress can carry an identity and headers
        ''' as well as the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code with no configuration file. The binding must speak
        ''' SOAP, because every contract operation is mapped to a SOAP action.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Sends the login and password together with the application id and data language. The
        ''' channel opens on first use, the call blocks until the reply arrives, and a SOAP fault
        ''' arrives as a FaultException rather than as a result object.
        ''' </summary>
        Public Function BeginSession(ByVal login As String, ByVal password As String, ByVal applicationId As System.Guid, ByVal dataLanguage As SBOServiceDienst.SBOLanguage) As SBOServiceDienst.SBOBeginSessionResult Implements SBOServiceDienst.SBOServiceSoap.BeginSession
            Return MyBase.Channel.BeginSession(login, password, applicationId, dataLanguage)
        End Function
        
        ''' <summary>
        ''' Sends only the session id. Closing this client object is a separate step through
        ''' ClientBase's Close, which this call does not perform.
        ''' </summary>
        Public Function EndSession(ByVal sessionId As System.Guid) As SBOServiceDienst.SBOEndSessionResult Implements SBOServiceDienst.SBOServiceSoap.EndSession
            Return MyBase.Channel.EndSession(sessionId)
        End Function
        
        ''' <summary>
        ''' Passes the session id, the callback URL string and the navigateCallback flag through
        ''' unchanged. Nothing on this side checks the URL.
        ''' </summary>
        Public Function InitializeGui(ByVal sessionId As System.Guid, ByVal callbackUrl As String, ByVal navigateCallback As Boolean) As SBOServiceDienst.SBOInitializeGuiResult Implements SBOServiceDienst.SBOServiceSoap.InitializeGui
            Return MyBase.Channel.InitializeGui(sessionId, callbackUrl, navigateCallback)
        End Function
        
        ''' <summary>
        ''' Takes only the session id, so the reply depends on nothing else that this client sends.
        ''' </summary>
        Public Function GetData(ByVal sessionId As System.Guid) As SBOServiceDienst.SBOGetDataResult Implements SBOServiceDienst.SBOServiceSoap.GetData
            Return MyBase.Channel.GetData(sessionId)
        End Function
        
        ''' <summary>
        ''' Has the same shape as GetData and ShopGui: a session id goes in and one result object
        ''' comes out.
        ''' </summary>
        Public Function HomeGui(ByVal sessionId As System.Guid) As SBOServiceDienst.SBOHomeGuiResult Implements SBOServiceDienst.SBOServiceSoap.HomeGui
            Return MyBase.Channel.HomeGui(sessionId)
        End Function
        
        ''' <summary>
        ''' Sends a single group description for the session, while BatchCompute and BatchCheck take
        ''' an array of them.
        ''' </summary>
        Public Function SetDataGui(ByVal sessionId As System.Guid, ByVal groupDescription As SBOServiceDienst.SBOGroupDescription) As SBOServiceDienst.SBOSetDataGuiResult Implements SBOServiceDienst.SBOServiceSoap.SetDataGui
            Return MyBase.Channel.SetDataGui(sessionId, groupDescription)
        End Function
        
        ''' <summary>
        ''' Sends the whole array in one request together with the withCompletion flag, so the array
        ''' length sets the size of that single message.
        ''' </summary>
        Public Function BatchCompute(ByVal sessionId As System.Guid, ByVal groupDescriptions() As SBOServiceDienst.SBOGroupDescription, ByVal withCompletion As Boolean) As SBOServiceDienst.SBOBatchComputeResult Implements SBOServiceDienst.SBOServiceSoap.BatchCompute
            Return MyBase.Channel.BatchCompute(sessionId, groupDescriptions, withCompletion)
        End Function
        
        ''' <summary>
        ''' Sends the same kind of array as BatchCompute, but without the withCompletion flag.
        ''' </summary>
        Public Function BatchCheck(ByVal sessionId As System.Guid, ByVal groupDescriptions() As SBOServiceDienst.SBOGroupDescription) As SBOServiceDienst.SBOBatchCheckResult Implements SBOServiceDienst.SBOServiceSoap.BatchCheck
            Return MyBase.Channel.BatchCheck(sessionId, groupDescriptions)
        End Function
        
        ''' <summary>
        ''' Takes only the session id, like HomeGui.
        ''' </summary>
        Public Function ShopGui(ByVal sessionId As System.Guid) As SBOServiceDienst.SBOShopGuiResult Implements SBOServiceDienst.SBOServiceSoap.ShopGui
            Return MyBase.Channel.ShopGui(sessionId)
        End Function
        
        ''' <summary>
        ''' Keyed by application id rather than by a session, so it needs no session id.
        ''' </summary>
        Public Function GetRegions(ByVal applicationId As System.Guid) As SBOServiceDienst.SBOGetRegionsResult Implements SBOServiceDienst.SBOServiceSoap.GetRegions
            Return MyBase.Channel.GetRegions(applicationId)
        End Function
        
        ''' <summary>
        ''' Reads the region for the given session. SetCurrentRegion is its counterpart and takes a
        ''' region id string.
        ''' </summary>
        Public Function GetCurrentRegion(ByVal sessionId As System.Guid) As SBOServiceDienst.SBOGetCurrentRegionResult Implements SBOServiceDienst.SBOServiceSoap.GetCurrentRegion
            Return MyBase.Channel.GetCurrentRegion(sessionId)
        End Function
        
        ''' <summary>
        ''' Sends the region id string exactly as given, with no check on this side.
        ''' </summary>
        Public Function SetCurrentRegion(ByVal sessionId As System.Guid, ByVal regionId As String) As SBOServiceDienst.SBOSetCurrentRegionResult Implements SBOServiceDienst.SBOServiceSoap.SetCurrentRegion
            Return MyBase.Channel.SetCurrentRegion(sessionId, regionId)
        End Function
        
        ''' <summary>
        ''' Takes a user id and a security id, both Guids, and no session id.
        ''' </summary>
        Public Function CheckFavorites(ByVal userId As System.Guid, ByVal securityId As System.Guid) As SBOServiceDienst.SBOCheckFavoritesResult Implements SBOServiceDienst.SBOServiceSoap.CheckFavorites
            Return MyBase.Channel.CheckFavorites(userId, securityId)
        End Function
    End Class
End Namespace
