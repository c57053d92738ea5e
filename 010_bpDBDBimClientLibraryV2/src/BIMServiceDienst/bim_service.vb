' Defines the XML-serializable result and message types that the BIM SOAP service returns, and a
' WCF client that calls its operations. Each result class keeps its values in private fields.
' Every property setter stores the value and then raises PropertyChanged with the property's name,
' so bound views see both deserialized and assigned data. The client derives from ClientBase(Of
' BIMServiceSoap) and passes every call unchanged to the channel, returning the service's result
' object. It holds no session of its own, so callers pass a SessionId or ApplicationId Guid on
' every call. The Order values on the XmlArray and XmlElement attributes fix the element sequence
' that XmlSerializer reads and writes.
#Region "BIMServiceDienst"
Option Strict Off
Option Explicit On

Imports bp_DBDBimClientLibraryV2
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace BIMServiceDienst
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMGetBIMElementDescriptionResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing store for Messages. It stays Nothing until a value is assigned or deserialized,
        ''' and XmlSerializer leaves it Nothing when the wrapper element is absent, so readers must
        ''' handle a null array as well as an empty one.
        ''' </summary>
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Holds the described element. It is Nothing when the response carries no
        ''' ElementDescription element.
        ''' </summary>
        Private elementDescriptionField As BIMElementDescription
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                ' Returns the stored array reference itself, so changing its elements alters this
                ' result without raising PropertyChanged.
                Return Me.messagesField
            End Get
            Set
                ' Stores the caller's array as given. No copy is taken and no null check is made.
                Me.messagesField = value
                ' Raised after the store, on every assignment, even one that repeats the same
                ' value or assigns Nothing. The string must match the property name exactly for
                ' bindings to refresh.
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ElementDescription() As BIMElementDescription
            Get
                Return Me.elementDescriptionField
            End Get
            Set
                ' Accepts Nothing, which clears the description and still raises the event.
                Me.elementDescriptionField = value
                Me.RaisePropertyChanged("ElementDescription")
            End Set
        End Property
        
        ''' <summary>
        ''' Each result class declares its own event and raiser instead of sharing a base, so a
        ''' handler attached to one result object hears only that object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that derived classes can report changes to their own properties through the
        ''' same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With no handlers attached, RaiseEvent does nothing, so setters called by
            ' XmlSerializer during deserialization run quietly.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMAPILanguageInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each of the three strings is filled from its own element, in Order 0, 1 and 2. A missing
        ''' element leaves its field Nothing rather than an empty string.
        ''' </summary>
        Private languageCodeField As String
        
        Private nameField As String
        
        Private nativeNameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property LanguageCode() As String
            Get
                Return Me.languageCodeField
            End Get
            Set
                Me.languageCodeField = value
                ' Like every setter here, it performs no validation of the language code's format.
                Me.RaisePropertyChanged("LanguageCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
                Me.RaisePropertyChanged("Name")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property NativeName() As String
            Get
                Return Me.nativeNameField
            End Get
            Set
                Me.nativeNameField = value
                Me.RaisePropertyChanged("NativeName")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMGetDataLanguagesResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0 puts the Messages wrapper before LanguageInfos in the XML.
        ''' </summary>
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Serialized as a wrapper element holding one child per BIMAPILanguageInfo, placed after
        ''' Messages (Order 1).
        ''' </summary>
        Private languageInfosField() As BIMAPILanguageInfo
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property LanguageInfos() As BIMAPILanguageInfo()
            Get
                ' Returns the live array. It is Nothing if the response had no LanguageInfos
                ' wrapper.
                Return Me.languageInfosField
            End Get
            Set
                Me.languageInfosField = value
                Me.RaisePropertyChanged("LanguageInfos")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMUpdateBIMKeyResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' The class does not tie this key to BIMKeyUpdated in any way. Each value is set on its
        ''' own from its own element.
        ''' </summary>
        Private bIMKeyField As String
        
        ''' <summary>
        ''' False both when the service reports False and when the BIMKeyUpdated element is absent,
        ''' because XmlSerializer leaves a Boolean at its default.
        ''' </summary>
        Private bIMKeyUpdatedField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property BIMKey() As String
            Get
                Return Me.bIMKeyField
            End Get
            Set
                Me.bIMKeyField = value
                Me.RaisePropertyChanged("BIMKey")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property BIMKeyUpdated() As Boolean
            Get
                Return Me.bIMKeyUpdatedField
            End Get
            Set
                Me.bIMKeyUpdatedField = value
                ' The event fires even when True is assigned over True.
                Me.RaisePropertyChanged("BIMKeyUpdated")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMIsBIMKeyUpdateAvailableResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unlike the other results, the flag comes first (Order 0) and Messages second, so the
        ''' expected XML element order differs in this type.
        ''' </summary>
        Private isUpdateAvailableField As Boolean
        
        Private messagesField() As BIMAPIMessage
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IsUpdateAvailable() As Boolean
            Get
                ' False also when the element is missing from the response.
                Return Me.isUpdateAvailableField
            End Get
            Set
                Me.isUpdateAvailableField = value
                Me.RaisePropertyChanged("IsUpdateAvailable")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMAPIInformation
        Inherits BIMAPIMessage
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMAPIWarning
        Inherits BIMAPIMessage
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMAPIError
        Inherits BIMAPIMessage
    End Class
    
    ''' <summary>
    ''' Thin WCF proxy. Each public function passes its arguments straight to MyBase.Channel and
    ''' returns the result, so transport errors and SOAP faults surface as exceptions from the call
    ''' and not as Messages entries. ClientBase opens the channel on first use. After a fault the
    ''' client is in the Faulted state and Close throws, so callers must Abort it in that case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class BIMServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of BIMServiceSoap)
        Implements BIMServiceSoap
        
        ''' <summary>
        ''' Reads the endpoint for the BIMServiceSoap contract from the application configuration.
        ''' ClientBase throws if none, or more than one, is configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the named endpoint entry from the configuration file.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration entry but replaces its address with the given string, which
        ''' must parse as a valid URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the previous constructor, but with an already-built EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code from a binding and an address, so no configuration
        ''' file is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function GetCurrentBIMKey(ByVal SessionId As System.Guid) As BIMGetCurrentBIMKeyResult Implements BIMServiceSoap.GetCurrentBIMKey
            ' The SessionId is forwarded without any check by this wrapper.
            Return MyBase.Channel.GetCurrentBIMKey(SessionId)
        End Function
        
        Public Function IsBIMKeyUpdateAvailable(ByVal sessionId As System.Guid, ByVal bimKey As String) As BIMIsBIMKeyUpdateAvailableResult Implements BIMServiceSoap.IsBIMKeyUpdateAvailable
            ' The answer is read from IsUpdateAvailable on the returned result, with any notes in
            ' Messages.
            Return MyBase.Channel.IsBIMKeyUpdateAvailable(sessionId, bimKey)
        End Function
        
        Public Function UpdateBIMKey(ByVal sessionId As System.Guid, ByVal bimKey As String) As BIMUpdateBIMKeyResult Implements BIMServiceSoap.UpdateBIMKey
            ' The result reports success in BIMKeyUpdated and carries a BIMKey of its own, which
            ' callers read separately from the key they sent.
            Return MyBase.Channel.UpdateBIMKey(sessionId, bimKey)
        End Function
        
        Public Function GetDataLanguages(ByVal ApplicationId As System.Guid) As BIMGetDataLanguagesResult Implements BIMServiceSoap.GetDataLanguages
            ' Takes an ApplicationId rather than a SessionId. The result's LanguageInfos carry
            ' LanguageCode, Name and NativeName for each language.
            Return MyBase.Channel.GetDataLanguages(ApplicationId)
        End Function
        
        Public Function GetBIMElementDescription(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementDescriptionResult Implements BIMServiceSoap.GetBIMElementDescription
            Return MyBase.Channel.GetBIMElementDescription(SessionId, BIMKey)
        End Function
        
        Public Function GetBIMElementTaxonomies(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementTaxonomiesResult Implements BIMServiceSoap.GetBIMElementTaxonomies
            ' All the key-based reads take SessionId first and BIMKey second.
            Return MyBase.Channel.GetBIMElementTaxonomies(SessionId, BIMKey)
        End Function
        
        Public Function GetBIMElementWorkItemsPricing(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementWorkItemsPricingResult Implements BIMServiceSoap.GetBIMElementWorkItemsPricing
            Return MyBase.Channel.GetBIMElementWorkItemsPricing(SessionId, BIMKey)
        End Function
        
        Public Function GetDINSPECFeatures(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetDINSPECFeaturesResult Implements BIMServiceSoap.GetDINSPECFeatures
            Return MyBase.Channel.GetDINSPECFeatures(SessionId, BIMKey)
        End Function
        
        Public Function SetDINSPECFeatures(ByVal SessionId As System.Guid, ByVal DINSPECFeatureSet As DINSPECFeatureSet, ByVal BIMKey As String) As BIMSetDINSPECFeaturesResult Implements BIMServiceSoap.SetDINSPECFeatures
            ' Mind the argument order: the feature set comes before BIMKey, unlike the other
            ' key-based calls, where BIMKey directly follows SessionId.
            Return MyBase.Channel.SetDINSPECFeatures(SessionId, DINSPECFeatureSet, BIMKey)
        End Function
        
        Public Function InitializeGui(ByVal SessionId As System.Guid, ByVal CallbackUrl As String, ByVal NavigateCallback As Boolean) As BIMInitializeGuiResult Implements BIMServiceSoap.InitializeGui
            ' CallbackUrl and NavigateCallback are passed through unchanged. The PresetGui calls
            ' below likewise forward only the session and their one or two values.
            Return MyBase.Channel.InitializeGui(SessionId, CallbackUrl, NavigateCallback)
        End Function
        
        Public Function PresetGuiHome(ByVal SessionId As System.Guid) As BIMPresetGuiHomeResult Implements BIMServiceSoap.PresetGuiHome
            Return MyBase.Channel.PresetGuiHome(SessionId)
        End Function
        
        Public Function PresetGuiLOIHome(ByVal SessionId As System.Guid) As BIMPresetGuiLOIHomeResult Implements BIMServiceSoap.PresetGuiLOIHome
            Return MyBase.Channel.PresetGuiLOIHome(SessionId)
        End Function
        
        Public Function PresetGuiSearch(ByVal SessionId As System.Guid, ByVal Phrase As String) As BIMPresetGuiSearchResult Implements BIMServiceSoap.PresetGuiSearch
            Return MyBase.Channel.PresetGuiSearch(SessionId, Phrase)
        End Function
        
        Public Function PresetGuiTaxonomy(ByVal SessionId As System.Guid, ByVal Type As String, ByVal Value As String) As BIMPresetGuiTaxonomyResult Implements BIMServiceSoap.PresetGuiTaxonomy
            ' Type and Value are sent as two separate strings, and the wrapper checks neither.
            Return MyBase.Channel.PresetGuiTaxonomy(SessionId, Type, Value)
        End Function
        
        Public Function PresetGuiShop(ByVal SessionId As System.Guid) As BIMPresetGuiShopResult Implements BIMServiceSoap.PresetGuiShop
            Return MyBase.Channel.PresetGuiShop(SessionId)
        End Function
        
        Public Function PresetGuiBIMKey(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMPresetGuiBIMKeyResult Implements BIMServiceSoap.PresetGuiBIMKey
            Return MyBase.Channel.PresetGuiBIMKey(SessionId, BIMKey)
        End Function
        
        Public Function GetRegions(ByVal ApplicationId As System.Guid) As BIMGetRegionsResult Implements BIMServiceSoap.GetRegions
            ' Like GetDataLanguages, it takes an ApplicationId, not a session.
            Return MyBase.Channel.GetRegions(ApplicationId)
        End Function
        
        Public Function GetCurrentRegion(ByVal SessionId As System.Guid) As BIMGetCurrentRegionResult Implements BIMServiceSoap.GetCurrentRegion
            Return MyBase.Channel.GetCurrentRegion(SessionId)
        End Function
        
        Public Function SetCurrentRegion(ByVal SessionId As System.Guid, ByVal RegionId As String) As BIMSetCurrentRegionResult Implements BIMServiceSoap.SetCurrentRegion
            ' RegionId is a string and is forwarded as given.
            Return MyBase.Channel.SetCurrentRegion(SessionId, RegionId)
        End Function
        
        Public Function BeginSession(ByVal Login As String, ByVal Password As String, ByVal ApplicationId As System.Guid, ByVal DataLanguage As String) As BIMBeginSessionResult Implements BIMServiceSoap.BeginSession
            ' The only call that takes login data. Login and Password travel as ordinary string
            ' parameters of the SOAP request, next to the ApplicationId and DataLanguage.
            Return MyBase.Channel.BeginSession(Login, Password, ApplicationId, DataLanguage)
        End Function
        
        Public Function EndSession(ByVal SessionId As System.Guid) As BIMEndSessionResult Implements BIMServiceSoap.EndSession
            ' Sends the session Guid to the service. It does not close this WCF client, which
            ' still needs Close or Abort.
            Return MyBase.Channel.EndSession(SessionId)
        End Function
        
        Public Function GetCurrentLOIKey(ByVal sessionId As System.Guid) As BIMGetCurrentLOIKeyResult Implements BIMServiceSoap.GetCurrentLOIKey
            Return MyBase.Channel.GetCurrentLOIKey(sessionId)
        End Function
        
        Public Function PresetGuiLOIKey(ByVal sessionId As System.Guid, ByVal loiKey As String) As BIMPresetGuiLOIKeyResult Implements BIMServiceSoap.PresetGuiLOIKey
            ' The LOI calls mirror the BIMKey ones, using a loiKey string in place of the BIM key.
            Return MyBase.Channel.PresetGuiLOIKey(sessionId, loiKey)
        End Function
        
        Public Function GetLOIDetails(ByVal sessionId As System.Guid, ByVal loiKey As String) As BIMGetLOIDetailsResult Implements BIMServiceSoap.GetLOIDetails
            Return MyBase.Channel.GetLOIDetails(sessionId, loiKey)
        End Function
    End Class
    
End Namespace
#End Region
