Namespace SBOServiceDienst

    ''' <summary>
    ''' One group of a BatchCompute or BatchCheck result, with the messages that concern it.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOGroupResult
        ''' <summary>
        ''' Order fixes the sequence of child elements, with Messages first in each of these result
        ''' types; once one member carries Order, XmlSerializer requires it on every serialized
        ''' member, so a new property needs one too.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Group As SBOGroup
    End Class

    ''' <summary>
    ''' Messages here sit on the result itself, apart from the messages each SBOGroupResult carries
    ''' for its group.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOBatchCheckResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
        ''' <summary>
        ''' XmlArray wraps the groups in one Groups element with a child per SBOGroupResult.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>
        Public Property Groups As SBOGroupResult()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOCheckFavoritesResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOGetRegionsResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
        ''' <summary>
        ''' Regions is a wrapped array of strings, whereas RegionId in the current-region result is
        ''' a single element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>
        Public Property Regions As String()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOGetCurrentRegionResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property RegionId As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOSetCurrentRegionResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Public Class SBOShopGuiResult
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages As SBOAPIMessage()
        ''' <summary>
        ''' GuiUrl is one plain element, not a wrapped array, so it maps to a single string.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property GuiUrl As String
    End Class

End Namespace
