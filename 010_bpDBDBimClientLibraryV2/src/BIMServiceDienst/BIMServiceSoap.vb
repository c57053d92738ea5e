Namespace BIMServiceDienst

    ''' <summary>
    ''' The DBD-BIM service contract that BIMServiceSoapClient calls: document/literal SOAP with the
    ''' XmlSerializer, every operation in the namespace http://fdata.de/BIMService/V1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://fdata.de/BIMService/V1", ConfigurationName:="BIMServiceDienst.BIMServiceSoap")>
    Public Interface BIMServiceSoap

        ''' <summary>
        ''' Returns the key of the element the user took over last in this session's GUI.
        ''' TBIMProxyFriend.GetData gives up when Messages holds an error or the key is empty.
        ''' ReplyAction "*" lets WCF accept the reply whatever its action header.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetCurrentBIMKey", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetCurrentBIMKey(ByVal SessionId As System.Guid) As BIMGetCurrentBIMKeyResult

        ''' <summary>
        ''' TBIMProxyFriend.IsBIMKeyUpdateAvailable returns True only when no message is an error
        ''' and the result flag is set. Parameter names become the request's XML element names, so
        ''' the lower-case sessionId here is kept as it stands.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/IsBIMKeyUpdateAvailable", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function IsBIMKeyUpdateAvailable(ByVal sessionId As System.Guid, ByVal bimKey As String) As BIMIsBIMKeyUpdateAvailableResult

        ''' <summary>
        ''' The proxy's UpdateBIMKey copies every warning text into the caller's list before it
        ''' checks for errors. Only then does it read the new key and the BIMKeyUpdated flag from
        ''' this result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/UpdateBIMKey", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function UpdateBIMKey(ByVal sessionId As System.Guid, ByVal bimKey As String) As BIMUpdateBIMKeyResult

        ''' <summary>
        ''' Takes the application id, not a session, so it can run before BeginSession. The proxy
        ''' picks entry ALanguage - 1 of LanguageInfos: ALanguage 2 with three languages gives the
        ''' second entry's LanguageCode, and a number out of range gives an empty code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetDataLanguages", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetDataLanguages(ByVal ApplicationId As System.Guid) As BIMGetDataLanguagesResult

        ''' <summary>
        ''' The proxy returns False both on an error message and when ElementDescription is missing;
        ''' otherwise it wraps the description in a TBPBIMElementDescription.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetBIMElementDescription", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetBIMElementDescription(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementDescriptionResult

        ''' <summary>
        ''' The proxy treats a missing Taxonomies array as an empty list, not as a failure.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetBIMElementTaxonomies", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetBIMElementTaxonomies(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementTaxonomiesResult

        ''' <summary>
        ''' In the proxy an error message means the prices are not licensed and a warning means they
        ''' are outdated. Both flags are set before ElementDetail is checked.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetBIMElementWorkItemsPricing", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetBIMElementWorkItemsPricing(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetBIMElementWorkItemsPricingResult

        ''' <summary>
        ''' The proxy fails on an error message or when FeatureSet is missing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetDINSPECFeatures", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetDINSPECFeatures(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMGetDINSPECFeaturesResult

        ''' <summary>
        ''' Unlike the other key-based operations, the feature set comes before BIMKey, so arguments
        ''' passed by position must keep this order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/SetDINSPECFeatures", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function SetDINSPECFeatures(ByVal SessionId As System.Guid, ByVal DINSPECFeatureSet As DINSPECFeatureSet, ByVal BIMKey As String) As BIMSetDINSPECFeaturesResult

        ''' <summary>
        ''' Must precede each preset. SetBimKeyGui calls it with the fixed callback address and
        ''' NavigateCallback True, and presets the start page or the element only when it reports no
        ''' error.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/InitializeGui", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function InitializeGui(ByVal SessionId As System.Guid, ByVal CallbackUrl As String, ByVal NavigateCallback As Boolean) As BIMInitializeGuiResult

        ''' <summary>
        ''' The GuiUrl of the result is the address the GUI window loads; SetBimKeyGui counts an
        ''' empty GuiUrl as failure.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiHome", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiHome(ByVal SessionId As System.Guid) As BIMPresetGuiHomeResult

        ''' <summary>
        ''' Its result type inherits PresetGuiHome's result and adds no members.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiLOIHome", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiLOIHome(ByVal SessionId As System.Guid) As BIMPresetGuiLOIHomeResult

        ''' <summary>
        ''' Presets the GUI to a search for Phrase and returns the address to open.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiSearch", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiSearch(ByVal SessionId As System.Guid, ByVal Phrase As String) As BIMPresetGuiSearchResult

        ''' <summary>
        ''' Type and Value together choose the taxonomy entry the GUI starts on.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiTaxonomy", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiTaxonomy(ByVal SessionId As System.Guid, ByVal Type As String, ByVal Value As String) As BIMPresetGuiTaxonomyResult

        ''' <summary>
        ''' Same result shape as the other presets: messages, then GuiUrl.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiShop", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiShop(ByVal SessionId As System.Guid) As BIMPresetGuiShopResult

        ''' <summary>
        ''' SetBimKeyGui calls this instead of PresetGuiHome whenever a key is given.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiBIMKey", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiBIMKey(ByVal SessionId As System.Guid, ByVal BIMKey As String) As BIMPresetGuiBIMKeyResult

        ''' <summary>
        ''' Like GetDataLanguages, this is keyed by the application id rather than a session.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetRegions", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetRegions(ByVal ApplicationId As System.Guid) As BIMGetRegionsResult

        ''' <summary>
        ''' The proxy's GetCurrentRegion turns an error into an empty string, and LoadRegionID
        ''' reports False for that empty string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetCurrentRegion", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetCurrentRegion(ByVal SessionId As System.Guid) As BIMGetCurrentRegionResult

        ''' <summary>
        ''' The proxy reports only whether the messages hold no error; the result carries nothing
        ''' else.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/SetCurrentRegion", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function SetCurrentRegion(ByVal SessionId As System.Guid, ByVal RegionId As String) As BIMSetCurrentRegionResult

        ''' <summary>
        ''' The only operation that takes login data. The proxy keeps SessionId only when no message
        ''' is an error; otherwise its session stays Guid.Empty, and every later call sends that id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/BeginSession", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function BeginSession(ByVal Login As String, ByVal Password As String, ByVal ApplicationId As System.Guid, ByVal DataLanguage As String) As BIMBeginSessionResult

        ''' <summary>
        ''' The proxy clears its session id only when this call reports no error, so a failed end
        ''' leaves the id in place.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/EndSession", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function EndSession(ByVal SessionId As System.Guid) As BIMEndSessionResult

        ''' <summary>
        ''' Returns the LOI key that is current in the session, as GetCurrentBIMKey does for element
        ''' keys.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetCurrentLOIKey", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetCurrentLOIKey(ByVal sessionId As System.Guid) As BIMGetCurrentLOIKeyResult

        ''' <summary>
        ''' Presets the GUI to loiKey, as PresetGuiBIMKey does for an element key.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/PresetGuiLOIKey", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function PresetGuiLOIKey(ByVal sessionId As System.Guid, ByVal loiKey As String) As BIMPresetGuiLOIKeyResult

        ''' <summary>
        ''' Returns the details of the LOI named by loiKey.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://fdata.de/BIMService/V1/GetLOIDetails", ReplyAction:="*"), System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function GetLOIDetails(ByVal sessionId As System.Guid, ByVal loiKey As String) As BIMGetLOIDetailsResult
    End Interface

    ''' <summary>
    ''' Every result type is bound to the service namespace through XmlType, and it must match the
    ''' namespace of the reply elements.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMBeginSessionResult
        ''' <summary>
        ''' Order fixes the element sequence: Messages first, then the payload. The XmlSerializer
        ''' wants Order on all of a type's members or on none, so a new member needs an Order too.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' Stays Guid.Empty when the reply carries no id; callers check Messages for errors first.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property SessionId As System.Guid
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMGetRegionsResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' XmlArray wraps the region ids in one Regions element; when that element is absent the
        ''' property stays Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>
        Public Property Regions As String()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMGetCurrentRegionResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' The proxy returns this id only when Messages holds no error.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property RegionId As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMSetCurrentRegionResult
        ''' <summary>
        ''' The only member, so success or failure is read from the messages alone.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
    End Class

    ''' <summary>
    ''' The GUI address after presetting the page to the LOI start.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPresetGuiLOIHomeResult
        Inherits BIMPresetGuiHomeResult
    End Class

    ''' <summary>
    ''' Same shape as the other preset results: messages first, then the address.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPresetGuiSearchResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' The address the GUI window opens for the preset search.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property GuiUrl As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPresetGuiTaxonomyResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' The address of the GUI preset to the chosen taxonomy entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property GuiUrl As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPresetGuiShopResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' The address of the GUI preset to the shop page.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property GuiUrl As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPresetGuiBIMKeyResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As BIMAPIMessage()
        ''' <summary>
        ''' SetBimKeyGui stores this in GuiUrl and fails when it is empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property GuiUrl As String
    End Class

    ''' <summary>
    ''' Has no members of its own, so only the derived type tells a wage part from a material,
    ''' equipment or other part, matching the separate IBPBIMPricePart interfaces.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPricePartWage
        Inherits BIMPricePart
    End Class

    ''' <summary>
    ''' Empty, like BIMPricePartWage; the kind of price part lies in the type alone.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPricePartMaterial
        Inherits BIMPricePart
    End Class

    ''' <summary>
    ''' Empty; the kind of price part lies in the type alone.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPricePartEquipment
        Inherits BIMPricePart
    End Class

    ''' <summary>
    ''' Empty; the kind of price part lies in the type alone.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class BIMPricePartOther
        Inherits BIMPricePart
    End Class

    ''' <summary>
    ''' Has no members, so an item of this type in a text-part sequence carries no data beyond its
    ''' type.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Class STLBBreak
        Inherits STLBTextPartItem
    End Class

End Namespace
