' Defines the XML data shapes read from and written to a remote service. These are unit prices
' broken into typed price parts, a group description, and several result objects that carry a
' message list plus catalog details, groups or a GUI address. Each class keeps its data in private
' backing fields and exposes it through properties whose setters store the value and then raise
' PropertyChanged with the property's name, so bound views refresh on every assignment, including
' those XmlSerializer makes while reading a response. The price part types form a small hierarchy:
' an abstract base registers its four subclasses so a single array can carry a mix of them. No
' property validates, converts or cross-checks its value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace SBOServiceDienst
    
    ''' <summary>
    ''' Pairs a total decimal Value with an itemised PriceParts breakdown. Nothing here computes
    ''' Value from the parts or checks that the parts add up to it, so callers must not assume the
    ''' two agree.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOUnitPrice
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Decimal keeps exact base-10 amounts. It reads as 0 when the Value element is absent, so
        ''' after deserialization a missing price and a zero price cannot be told apart.
        ''' </summary>
        Private valueField As Decimal
        
        ''' <summary>
        ''' Stays Nothing until assigned. The serializer leaves it Nothing when the PriceParts
        ''' wrapper element is missing and gives an empty array for an empty wrapper, so readers
        ''' should test for Nothing before looping.
        ''' </summary>
        Private pricePartsField() As SBOPricePart
        
        ''' <summary>
        ''' Order values fix the element sequence within the type. XmlSerializer requires every
        ''' serialized member of a type to carry an Order once any member does, so a new property
        ''' here needs the next number, 2.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The notification comes after the assignment so handlers that read Value see the
                ' new amount. It fires even when the new value equals the old one, because the
                ' setter does no comparison.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray wraps all items in one PriceParts element, and each item is written under the
        ''' base type's name with an xsi:type marking its subclass. The setter keeps the caller's
        ''' array reference, so later changes to that array's items raise no notification.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property PriceParts() As SBOPricePart()
            Get
                Return Me.pricePartsField
            End Get
            Set
                Me.pricePartsField = value
                Me.RaisePropertyChanged("PriceParts")
            End Set
        End Property
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so these objects work the same
        ''' whether or not anything is bound to them.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can report their own members. The name passed must match
        ''' the property name exactly, because binding matches notifications by that string.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Abstract base for one line of a price breakdown. MustInherit means only the four subclasses
    ''' can be created. Each XmlInclude registers a subclass so the serializer accepts it inside an
    ''' SBOPricePart array and picks the class from xsi:type when reading. A new subclass also needs
    ''' its own XmlInclude here; otherwise the serializer rejects it as an unexpected type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOPricePartWage)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOPricePartMaterial)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOPricePartEquipment)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOPricePartOther)),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public MustInherit Class SBOPricePart
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Amount of this single part. It is 0 when the element is absent.
        ''' </summary>
        Private valueField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared once on the base; all four subclasses share it and report their instance as
        ''' sender.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Inherited by every subclass, so a Value change on, say, an SBOPricePartMaterial is
        ''' reported with that instance as sender and "Value" as the name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds no members. Its type alone, carried in XML as xsi:type, marks the part's category, so
    ''' code reading a breakdown tells categories apart by type, for example TypeOf part Is
    ''' SBOPricePartWage.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOPricePartWage
        Inherits SBOPricePart
    End Class
    
    ''' <summary>
    ''' Same shape as the other parts; only its type name and xsi:type value differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOPricePartMaterial
        Inherits SBOPricePart
    End Class
    
    ''' <summary>
    ''' Same shape as the other parts. A mixed array such as one wage part of 40 and one equipment
    ''' part of 15 keeps each part's class through a serialize and deserialize round trip.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOPricePartEquipment
        Inherits SBOPricePart
    End Class
    
    ''' <summary>
    ''' Fourth registered subclass. Like the others, it inherits Value and change notification
    ''' unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOPricePartOther
        Inherits SBOPricePart
    End Class
    
    ''' <summary>
    ''' Bundles messages, catalog identity and per-group results. Its first four elements match
    ''' SBOGetDataResult, but its groups are SBOGroupResult items. The two classes are distinct XML
    ''' types and cannot be read in place of each other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOBatchComputeResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Messages sit at Order 0 in every result class in this file. The array is Nothing when
        ''' the response omits the element.
        ''' </summary>
        Private messagesField() As SBOAPIMessage
        
        ''' <summary>
        ''' A plain string passed through as received. It is Nothing when the element is absent.
        ''' </summary>
        Private catalogNameField As String
        
        ''' <summary>
        ''' A plain Integer with no range check. It reads as 0 when absent, so 0 may mean the year
        ''' was not sent.
        ''' </summary>
        Private catalogVersionYearField As Integer
        
        ''' <summary>
        ''' Not limited to 1 through 12; any integer the response carries is stored. Like the year,
        ''' it is 0 when the element is missing.
        ''' </summary>
        Private catalogVersionMonthField As Integer
        
        ''' <summary>
        ''' Holds SBOGroupResult items under one Groups wrapper element. It is Nothing when the
        ''' wrapper is missing, and an empty array when the wrapper has no items.
        ''' </summary>
        Private groupsField() As SBOGroupResult
        
        ''' <summary>
        ''' Reading an array property gives back the stored reference itself. Editing its items in
        ''' place changes this object without firing PropertyChanged.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places the catalog name directly after the message list. Reordering these
        ''' numbers changes the expected element sequence and breaks reading of responses built in
        ''' the old order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CatalogName() As String
            Get
                Return Me.catalogNameField
            End Get
            Set
                Me.catalogNameField = value
                Me.RaisePropertyChanged("CatalogName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property CatalogVersionYear() As Integer
            Get
                Return Me.catalogVersionYearField
            End Get
            Set
                Me.catalogVersionYearField = value
                Me.RaisePropertyChanged("CatalogVersionYear")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CatalogVersionMonth() As Integer
            Get
                Return Me.catalogVersionMonthField
            End Get
            Set
                Me.catalogVersionMonthField = value
                Me.RaisePropertyChanged("CatalogVersionMonth")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=4)>  _
        Public Property Groups() As SBOGroupResult()
            Get
                Return Me.groupsField
            End Get
            Set
                Me.groupsField = value
                Me.RaisePropertyChanged("Groups")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries messages and one GuiUrl string. It has the same members as SBOHomeGuiResult but is a
    ''' separate XML type, so an instance of one cannot be deserialized as the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOSetDataGuiResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As SBOAPIMessage
        
        ''' <summary>
        ''' Stored exactly as received, with no check that it is a well-formed address. It is
        ''' Nothing when the element is absent.
        ''' </summary>
        Private guiUrlField As String
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property GuiUrl() As String
            Get
                Return Me.guiUrlField
            End Get
            Set
                Me.guiUrlField = value
                Me.RaisePropertyChanged("GuiUrl")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes a group by an integer Id, a string ExternalId and an array of SBOProperty items.
    ''' Id reads as 0 when absent, so a group without an Id element looks like a group with Id 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOGroupDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idField As Integer
        
        ''' <summary>
        ''' Kept as free text, separate from the numeric Id. Nothing ties the two values together or
        ''' checks that either is unique.
        ''' </summary>
        Private externalIdField As String
        
        ''' <summary>
        ''' An XmlArray wrapper at Order 2. It is Nothing if missing and empty if the wrapper has no
        ''' items, and the setter stores the given array without copying it.
        ''' </summary>
        Private propertiesField() As SBOProperty
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ExternalId() As String
            Get
                Return Me.externalIdField
            End Get
            Set
                Me.externalIdField = value
                Me.RaisePropertyChanged("ExternalId")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Properties() As SBOProperty()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same two members as SBOSetDataGuiResult, in the same order, under a different XML type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOHomeGuiResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As SBOAPIMessage
        
        ''' <summary>
        ''' Like the other GuiUrl fields, it is passed through unvalidated and is Nothing when not
        ''' sent.
        ''' </summary>
        Private guiUrlField As String
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property GuiUrl() As String
            Get
                Return Me.guiUrlField
            End Get
            Set
                Me.guiUrlField = value
                Me.RaisePropertyChanged("GuiUrl")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Mirrors SBOBatchComputeResult element for element except that Groups holds SBOGroup items.
    ''' Code that handles both results can share logic for Messages and the catalog fields but not
    ''' for the groups.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOGetDataResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As SBOAPIMessage
        
        Private catalogNameField As String
        
        ''' <summary>
        ''' The year is 0 when absent, and no combination of year and month is checked against a
        ''' real date.
        ''' </summary>
        Private catalogVersionYearField As Integer
        
        Private catalogVersionMonthField As Integer
        
        ''' <summary>
        ''' SBOGroup, not SBOGroupResult. Assigning the batch result's groups here would not
        ''' compile, because VB does not convert between unrelated array element types.
        ''' </summary>
        Private groupsField() As SBOGroup
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CatalogName() As String
            Get
                Return Me.catalogNameField
            End Get
            Set
                Me.catalogNameField = value
                Me.RaisePropertyChanged("CatalogName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property CatalogVersionYear() As Integer
            Get
                Return Me.catalogVersionYearField
            End Get
            Set
                Me.catalogVersionYearField = value
                Me.RaisePropertyChanged("CatalogVersionYear")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CatalogVersionMonth() As Integer
            Get
                Return Me.catalogVersionMonthField
            End Get
            Set
                Me.catalogVersionMonthField = value
                Me.RaisePropertyChanged("CatalogVersionMonth")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=4)>  _
        Public Property Groups() As SBOGroup()
            Get
                Return Me.groupsField
            End Get
            Set
                Me.groupsField = value
                Me.RaisePropertyChanged("Groups")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries only a message list. Any outcome information has to be read from those messages,
    ''' since there is no other member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOInitializeGuiResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nothing when the response has no Messages element. An empty wrapper gives a zero-length
        ''' array instead.
        ''' </summary>
        Private messagesField() As SBOAPIMessage
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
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
    
    ''' <summary>
    ''' Same single Messages member as SBOInitializeGuiResult, under its own XML type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisibleAttribute(False)>  _
    Public Class SBOEndSessionResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Absent, empty and populated message lists reach the caller as Nothing, a zero-length
        ''' array and a filled array respectively.
        ''' </summary>
        Private messagesField() As SBOAPIMessage
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As SBOAPIMessage()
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
    
End Namespace
